/*
 * Parses a string into a DateTime with Convert.ToDateTime, and returns DateTime.MinValue when
 * parsing fails unless the caller asks for the exception.
 */
using System;

namespace Obtaza.CodeBase.v2
{
    public class MyDateTime
    {
        public static DateTime ConvertString(string value)
        {
            return ConvertString(value, false);
        }

        public static DateTime ConvertString(string value, bool throwError)
        {
            try
            {
                return Convert.ToDateTime(value);
            }
            catch (Exception exec)
            {
                // A caller that doesn't ask for the exception can't tell a failed parse from a
                // real MinValue.
                if (throwError)
                    throw exec;

                return DateTime.MinValue;
            }
        }
    }
}        
