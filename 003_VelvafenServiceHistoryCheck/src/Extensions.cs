/*
 * Adds a string-to-DateTime conversion that returns DateTime.MinValue instead of throwing when the
 * text cannot be parsed.
 */
using System;

namespace VelvafenServiceHistoryCheck
{
    static class Extensions
    {
        public static DateTime ToDate(this string value)
        {
            try
            {
                return Convert.ToDateTime(value);
            }
            catch
            {
                return DateTime.MinValue;
            }
        }
    }
}
