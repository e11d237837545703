using System;
using System.Globalization;

namespace bradavel.foundation.datetime
{
    /// <summary>
    /// Dates as text in the formats the framework stores and compares.
    /// </summary>
    public class clsDateTime
    {
        public clsDateTime()
        {
        }

        /// <summary>
        /// _DateTime plus _AddDays days in the format _Format: "DatPer" (the calendar's period
        /// key) and "YYYYMMDD" are both yyyyMMdd, for example 20240131.
        /// </summary>
        public string GetDateFormated(string _Format, DateTime _DateTime, int _AddDays)
        {
            return _DateTime.AddDays(_AddDays).ToString(GetFormatPattern(_Format), CultureInfo.InvariantCulture);
        }

        /// <summary>
        /// The date of a text in the format _Format (see GetDateFormated).
        /// </summary>
        public DateTime GetDateTimeFromDateFormated(string _Format, string _DateFormated)
        {
            return DateTime.ParseExact(_DateFormated.Trim(), GetFormatPattern(_Format), CultureInfo.InvariantCulture);
        }

        /// <summary>
        /// A date and time literal that SQL Server reads the same way under every language and
        /// date format setting, and MariaDB/MySQL reads too: ISO 8601, yyyy-MM-ddTHH:mm:ss.fff.
        /// </summary>
        public string GetSQLDateTime(DateTime _DateTime)
        {
            return _DateTime.ToString("yyyy-MM-dd'T'HH:mm:ss.fff", CultureInfo.InvariantCulture);
        }

        /// <summary>
        /// Today's weekday as the German two-letter abbreviation: Mo, Di, Mi, Do, Fr, Sa, So.
        /// </summary>
        public string GetCurrentShortGermanDayOfWeek()
        {
            return new string[] { "So", "Mo", "Di", "Mi", "Do", "Fr", "Sa" }[(int)DateTime.Now.DayOfWeek];
        }

        private string GetFormatPattern(string _Format)
        {
            switch (_Format.ToUpper())
            {
                case "DATPER":
                case "YYYYMMDD":
                    return "yyyyMMdd";
                default:
                    throw new ArgumentException("Unknown date format '" + _Format + "'.", "_Format");
            }
        }
    }
}
