/*
 * Returns the Monday on or before a given date, keeping its time of day.
 */
using System;

namespace Obtaza.PrideLia.Retail
{
    public class WeekHelper
    {
        public static DateTime GetFirstDayOfWeek(DateTime dt)
        {
            DayOfWeek dow = dt.DayOfWeek;

            switch (dow)
            {
                case DayOfWeek.Tuesday:
                    return dt.AddDays(-1);
                case DayOfWeek.Wednesday:
                    return dt.AddDays(-2);
                case DayOfWeek.Thursday:
                    return dt.AddDays(-3);
                case DayOfWeek.Friday:
                    return dt.AddDays(-4);
                case DayOfWeek.Saturday:
                    return dt.AddDays(-5);
                // Sunday is treated as the last day of the week, so it goes back six days; Monday
                // falls to the default case and comes back unchanged.
                case DayOfWeek.Sunday:
                    return dt.AddDays(-6);
                default:
                    return dt;
            }
        }
    }
}
