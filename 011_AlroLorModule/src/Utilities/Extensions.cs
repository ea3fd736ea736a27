using System;
using System.Globalization;
using System.Text.RegularExpressions;

namespace AlroLor.Module.Utilities
{
    /// <summary>
    /// Small helpers for building SQL text and comparing names and times loosely.
    /// </summary>
    public static class Extensions
    {
        /// <summary>string.Format on the string itself.</summary>
        public static string Fill(this string format, params object[] args)
        {
            return string.Format(format, args);
        }

        /// <summary>The string as a T-SQL literal: N'...' with quotes doubled, or NULL.</summary>
        public static string ToSql(this string value)
        {
            return value == null ? "NULL" : "N'" + value.Replace("'", "''") + "'";
        }

        /// <summary>The time as a T-SQL literal, to the second.</summary>
        public static string ToSql(this DateTime value)
        {
            return "'" + value.ToString("yyyy-MM-ddTHH:mm:ss", CultureInfo.InvariantCulture) + "'";
        }

        /// <summary>The text on one line: runs of white space (line breaks included) become one space.</summary>
        public static string ToLine(this string value)
        {
            return Regex.Replace(value ?? string.Empty, @"\s+", " ").Trim();
        }

        /// <summary>A database value as T; null and DBNull give T's default.</summary>
        public static T As<T>(this object value)
        {
            if (value == null || value is DBNull)
            {
                return default(T);
            }
            return (T)Convert.ChangeType(value, Nullable.GetUnderlyingType(typeof(T)) ?? typeof(T), CultureInfo.InvariantCulture);
        }

        public static string IfNull(this string value, string replacement)
        {
            return value ?? replacement;
        }

        /// <summary>The name as compared across systems: trimmed, inner white space as one space, and lower case unless caseSensitive.</summary>
        public static string Relax(this string value, bool caseSensitive)
        {
            var relaxed = Regex.Replace(value ?? string.Empty, @"\s+", " ").Trim();
            return caseSensitive ? relaxed : relaxed.ToLowerInvariant();
        }

        /// <summary>The time to the minute, as both calendars keep it.</summary>
        public static DateTime Relax(this DateTime value)
        {
            return new DateTime(value.Year, value.Month, value.Day, value.Hour, value.Minute, 0, value.Kind);
        }

        /// <summary>The date at the given time of day.</summary>
        public static DateTime Time(this DateTime date, TimeSpan timeOfDay)
        {
            return date.Date + timeOfDay;
        }
    }
}
