/*
 * Holds a token string and the expiration time that triggers its renewal.
 */
using System;

namespace Portal2.Tokens
{
    public class TokenItem
    {
        public string Token { get; set; }
        public DateTime Expiration { get; set; }
    }
}
