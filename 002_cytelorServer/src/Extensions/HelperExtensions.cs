/*
 * Extension methods that convert a boxed value through Convert. AsString is different: it uses an
 * as cast, so a value that is not a string gives null rather than its text.
 */
using System;

namespace cytelor.Server.Extensions
{
    public static class HelperExtensions
    {
        public static double AsDouble(this object obj)
        {
            return Convert.ToDouble(obj);
        }
        public static int AsInteger(this object obj)
        {
            return Convert.ToInt32(obj);
        }
        public static bool AsBoolean(this object obj)
        {
            return Convert.ToBoolean(obj);
        }
        public static string AsString(this object obj)
        {
            return obj as string;
        }
    }
}
