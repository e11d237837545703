/*
 * Defines the schedule settings a caller can name (a frequency, a source of workday data, a
 * weekday and a day filter) and turns their text forms into enum values. Each enum member carries
 * a DescriptionAttribute holding the same word. The Convert methods compare the input, lowered
 * with ToLower, against those words, so matching ignores case. A word outside the known set raises
 * a plain Exception naming the input, and a null input fails in ToLower before any comparison.
 */
using System;
using System.ComponentModel;

namespace bradavel.misc.enums
{
    public class clsEnums
    {
        /// <summary>
        /// Values run from 0 for second up to 7 for year in growing unit size, with custom as 8.
        /// </summary>
        public enum Frequencies
        {
            [DescriptionAttribute("second")]
            second = 0,

            [DescriptionAttribute("minute")]
            minute = 1,

            [DescriptionAttribute("hour")]
            hour = 2,

            [DescriptionAttribute("day")]
            day = 3,

            [DescriptionAttribute("week")]
            week = 4,

            [DescriptionAttribute("month")]
            month = 5,

            [DescriptionAttribute("quarter")]
            quarter = 6,

            [DescriptionAttribute("year")]
            year = 7,

            [DescriptionAttribute("custom")]
            custom = 8
        }

        /// <summary>
        /// Sets where workday data come from; its three values 0 to 2 match the words accepted by
        /// ToWorkdaysSource.
        /// </summary>
        public enum WorkdaysSources
        {
            [DescriptionAttribute("embedded")]
            embedded = 0,

            [DescriptionAttribute("database")]
            database = 1,

            [DescriptionAttribute("file")]
            file = 2
        }

        /// <summary>
        /// Each day is its own power of two, so days can be combined: Monday | Friday is 1 + 16 =
        /// 17, and all seven days together make 127.
        /// </summary>
        [FlagsAttribute]
        public enum Weekdays
        {
            [DescriptionAttribute("Monday")]
            Monday = 1,

            [DescriptionAttribute("Tuesday")]
            Tuesday = 2,

            [DescriptionAttribute("Wednesday")]
            Wednesday = 4,

            [DescriptionAttribute("Thursday")]
            Thursday = 8,

            [DescriptionAttribute("Friday")]
            Friday = 16,

            [DescriptionAttribute("Saturday")]
            Saturday = 32, 

            [DescriptionAttribute("Sunday")]
            Sunday = 64
        }

        /// <summary>
        /// The members hold the consecutive values 0 to 3 rather than single bits, and
        /// ToDayFrequency returns one of them at a time.
        /// </summary>
        [FlagsAttribute]
        public enum DayFrequencies
        {
            [DescriptionAttribute("daily")]
            daily = 0,

            [DescriptionAttribute("weekdays")]
            weekdays = 1,

            [DescriptionAttribute("workdays")]
            workdays = 2,

            [DescriptionAttribute("nonworkdays")]
            nonworkdays = 3
        }

        /// <summary>
        /// Inside clsEnums this nested class hides System.Convert, so code here must write
        /// System.Convert to reach the framework type.
        /// </summary>
        public class Convert
        {
            public static Frequencies ToFrequency(string _Frequency)
            {
                // An empty string falls back to day instead of throwing, while any other unknown
                // word throws.
                if (_Frequency.ToLower() == "second") { return Frequencies.second; }
                else if (_Frequency.ToLower() == "minute") { return Frequencies.minute; }
                else if (_Frequency.ToLower() == "hour") { return Frequencies.hour; }
                else if (_Frequency.ToLower() == "day") { return Frequencies.day; }
                else if (_Frequency.ToLower() == "week") { return Frequencies.week; }
                else if (_Frequency.ToLower() == "month") { return Frequencies.month; }
                else if (_Frequency.ToLower() == "quarter") { return Frequencies.quarter; }
                else if (_Frequency.ToLower() == "year") { return Frequencies.year; }
                else if (_Frequency.ToLower() == "custom") { return Frequencies.custom; }
                else if (_Frequency.ToLower() == "") { return Frequencies.day; }
                else { throw new Exception(_Frequency + " cannot be converted !"); }
            }

            public static WorkdaysSources ToWorkdaysSource(string _WorkdaysSource)
            {
                // Unlike ToFrequency, this method has no empty-string default, so "" throws.
                if (_WorkdaysSource.ToLower() == "embedded") { return WorkdaysSources.embedded; }
                else if (_WorkdaysSource.ToLower() == "database") { return WorkdaysSources.database; }
                else if (_WorkdaysSource.ToLower() == "file") { return WorkdaysSources.file; }
                else { throw new Exception(_WorkdaysSource + " cannot be converted !"); }
            }

            public static Weekdays ToWeekday(string _Weekday)
            {
                // "MONDAY" and "monday" both give Weekdays.Monday, and each call yields a single
                // day, so a list such as "Monday, Friday" throws rather than being combined.
                if (_Weekday.ToLower() == "monday") { return Weekdays.Monday; }
                else if (_Weekday.ToLower() == "tuesday") { return Weekdays.Tuesday; }
                else if (_Weekday.ToLower() == "wednesday") { return Weekdays.Wednesday; }
                else if (_Weekday.ToLower() == "thursday") { return Weekdays.Thursday; }
                else if (_Weekday.ToLower() == "friday") { return Weekdays.Friday; }
                else if (_Weekday.ToLower() == "saturday") { return Weekdays.Saturday; }
                else if (_Weekday.ToLower() == "sunday") { return Weekdays.Sunday; }
                else { throw new Exception(_Weekday + " cannot be converted !"); }
            }

            public static DayFrequencies ToDayFrequency(string _DayFrequency)
            {
                if (_DayFrequency.ToLower() == "daily") { return DayFrequencies.daily; }
                else if (_DayFrequency.ToLower() == "weekdays") { return DayFrequencies.weekdays; }
                else if (_DayFrequency.ToLower() == "workdays") { return DayFrequencies.workdays; }
                else if (_DayFrequency.ToLower() == "nonworkdays") { return DayFrequencies.nonworkdays; }
                else if (_DayFrequency.ToLower() == "") { return DayFrequencies.daily; }
                else { throw new Exception(_DayFrequency + " cannot be converted !"); }
            }
        }
    }
}
