using System;

namespace AlneDex.Classes
{
    public static class SharedMethods
    {
        /// <summary>
        /// Simple method to check if a value is a date
        /// </summary>
        public static bool IsDate(Object value)
        {
            return DateTime.TryParse(value?.ToString(), out DateTime date);
        }

        /// <summary>
        /// Method to compare dates
        /// </summary>
        public static bool DatesAreEqual(Object date1, Object date2)
        {
            if (!(IsDate(date1) && IsDate(date2)))
            {
                return false;
            }
            return (DateTime.Compare(Convert.ToDateTime(date1), Convert.ToDateTime(date2)) == 0);
        }
    }
}
