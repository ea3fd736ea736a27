/*
 * Records a value as an XML attribute on the given element and returns the same value, so a caller
 * can log it inline while using it. Every overload builds the attribute through newXAttribute; the
 * string overload skips null or empty values.
 */
using System;
using System.Xml.Linq;

namespace PrireRia
{
    internal static class ExtensionMethods
    {
        public static DateTime LogDF(this DateTime value, string propertyName, ref XElement ele)
        {
            // The "o" round-trip format writes the full date, time and offset or kind, so the text
            // parses back to the same value.
            ele.Add(newXAttribute(propertyName, value.ToString("o")));
            return value;
        }

        public static String LogDF(this String value, string propertyName, ref XElement ele)
        {
            // Null or empty strings add no attribute but are still returned unchanged.
            if (!String.IsNullOrEmpty(value))
            {
                ele.Add(newXAttribute(propertyName, value));
            }

            return value;
        }

        public static int LogDF(this int value, String propertyName, ref XElement ele)
        {
            ele.Add(newXAttribute(propertyName, value));
            return value;
        }

        public static double LogDF(this double value, string propertyName, ref XElement ele)
        {
            ele.Add(newXAttribute(propertyName, value));
            return value;
        }

        public static float LogDF(this float value, string propertyName, ref XElement ele)
        {
            ele.Add(newXAttribute(propertyName, value));
            return value;
        }

        public static decimal LogDF(this decimal value, string propertyName, ref XElement ele)
        {
            ele.Add(newXAttribute(propertyName, value));
            return value;
        }

        public static bool LogDF(this bool value, string propertyName, ref XElement ele)
        {
            ele.Add(newXAttribute(propertyName, value));
            return value;
        }

        private static XElement newXElement(String xname, Object value)
        {
            return new XElement(XName.Get(xname), value);
        }

        /// <summary>
        /// The name has no namespace, and adding a second attribute with the same name to one
        /// element makes XElement.Add throw.
        /// </summary>
        private static XAttribute newXAttribute(String xname, Object value)
        {
            return new XAttribute(XName.Get(xname), value);
        }


    }
}
