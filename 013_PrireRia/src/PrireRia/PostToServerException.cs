/*
 * Exception that can be created with or without a message.
 */
using System;
namespace PrireRia
{
    public class PostToServerException : Exception
    {
        public PostToServerException()
        { }
        public PostToServerException(string msg) : base(msg)
        { }
    }
}
