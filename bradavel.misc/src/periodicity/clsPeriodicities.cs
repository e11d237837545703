/*
 * Computes the next run time of a repeating schedule from the last run time, a unit from second to
 * year, a count of units between runs (the series) and an optional signed offset in a second unit.
 * Each public GetNextSchedule overload checks the offset against the series, then calls the
 * matching private GetNext_ method twice: once with a zero offset to fill
 * return_NextScheduleWithoutOffset, and once with the real offset for its return value. When
 * input_RunMissedDates is false, those methods compare the last run with DateTime.Now. If it lies
 * more than a tolerance of periods back, they step forward by recursion until the result is near
 * the present. Day schedules can count rows of a calendar table, which the constructors load only
 * for a day frequency, and every calendar lookup rewrites the filter and sort of one shared
 * DataView.
 */
using System;
using bradavel.data;
using bradavel.misc.enums;
using bradavel.foundation.datetime;
using System.Reflection;
using System.Data;
using System.Globalization;
using System.IO;
using bradavel.foundation;

namespace bradavel.misc.periodicity
{
    /// <summary>
    /// An instance keeps state between calls: each GetNextSchedule call overwrites
    /// return_NextScheduleWithoutOffset, and each calendar lookup overwrites the view's RowFilter
    /// and Sort. A value read from the field therefore belongs to the latest call only, and one
    /// instance serves one call at a time.
    /// </summary>
    public class clsPeriodicities
    {
        /// <summary>
        /// Data access object that only the database constructor stores and uses, to fetch the
        /// calendar table. The other constructors leave it null.
        /// </summary>
        private clsData private_clsData;
        /// <summary>
        /// Calendar rows that the day lookups read through the columns DatPer, Weekday, IsWorkday,
        /// IsWorkdayPreviousDay and ID. The embedded and file sources fill this named table in
        /// place, while the database source replaces it with the table that clsData returns.
        /// </summary>
        private DataTable private_CalendarDataTable = new DataTable("Calendar");
        /// <summary>
        /// View over the calendar that every weekday, workday and non-workday lookup filters and
        /// sorts. Only constructors given Frequencies.day create it, so a day schedule that reaches
        /// a calendar lookup needs an instance built that way. The daily mode never touches it.
        /// </summary>
        private DataView private_CalendarDataView;
        /// <summary>
        /// Manifest resource name of the embedded calendar XML, resolved against the assembly that
        /// holds bradavel.resources.files rather than this one.
        /// </summary>
        private string private_CalendarResourceName = "bradavel.resources.Resources.Calendar.xml";

        /// <summary>
        /// When true, every call simply adds one period and the offset to the last schedule,
        /// however far back it lies, so a caller feeding each result back in walks through every
        /// missed date. When false, the GetNext_ methods jump ahead to a time near DateTime.Now
        /// once the last schedule is older than the matching tolerance allows.
        /// </summary>
        public bool input_RunMissedDates = true;
        /// <summary>
        /// Per-unit tolerances, counted in periods. A schedule counts as missed once the time since
        /// the last run exceeds tolerance × series, plus the offset, in that unit. With the default
        /// of 1 and an hourly series of 2, a last run 2.5 hours ago is missed, while one 1.5 hours
        /// ago is not. A larger tolerance lets more periods pass before catching up starts.
        /// </summary>
        public int input_RunMissedDatesTolerance_second = 1;
        public int input_RunMissedDatesTolerance_minute = 1;
        public int input_RunMissedDatesTolerance_hour = 1;
        public int input_RunMissedDatesTolerance_day = 1;
        public int input_RunMissedDatesTolerance_week = 1;
        public int input_RunMissedDatesTolerance_month = 1;
        public int input_RunMissedDatesTolerance_quarter = 1;
        public int input_RunMissedDatesTolerance_year = 1;

        /// <summary>
        /// Set by each public overload to the result of the same computation with a zero offset,
        /// before the offset result is computed. If the first private call throws, the field keeps
        /// its value from the previous call.
        /// </summary>
        public System.DateTime return_NextScheduleWithoutOffset;

        /// <summary>
        /// Loads no calendar and leaves input_RunMissedDates at its default of true. Only the units
        /// that need no calendar, and the daily day mode, can be used with such an instance.
        /// </summary>
        public clsPeriodicities() { }

        /// <summary>
        /// Constructor for the embedded calendar. The calendar is loaded only when _Frequency is
        /// day. For any other frequency the source argument is not examined and nothing is read.
        /// </summary>
        public clsPeriodicities(
            clsEnums.Frequencies _Frequency, 
            clsEnums.WorkdaysSources _WorkdaysSource = clsEnums.WorkdaysSources.embedded,
            Boolean _RunMissedDates = true)
        {
           // Stored before any loading, so the setting also applies to instances that need no
           // calendar.
           this.input_RunMissedDates = _RunMissedDates;

            // Calendar
            if (_Frequency == clsEnums.Frequencies.day)
            {
                // Embedded
                if (_WorkdaysSource == clsEnums.WorkdaysSources.embedded)
                {
                    // The resource is looked up in the assembly that holds
                    // bradavel.resources.files, not in this assembly.
                    var assembly = Assembly.GetAssembly(typeof(bradavel.resources.files));
                    // ReadXml reads the resource stream in one pass into the table's rows, and the
                    // stream is then disposed. The rows stay in the DataTable after the stream is
                    // gone.
                    Stream stream = assembly.GetManifestResourceStream(this.private_CalendarResourceName);
                    private_CalendarDataTable.ReadXml(stream);
                    stream.Dispose();

                    // The view is created after the table is filled, so later RowFilter and Sort
                    // settings act on the loaded rows.
                    this.private_CalendarDataView = new DataView(private_CalendarDataTable);
                }
                else
                {
                    // With a day frequency, any source other than embedded stops construction
                    // here. The file and database sources are loaded by the other constructors.
                    throw new NotImplementedException();
                }
            }
        }

        /// <summary>
        /// Constructor taking a file path, with the file source as default. The three source tests
        /// are separate if statements, so at most one of them matches a given source value. The
        /// path is used only by the file source and is ignored by the embedded one.
        /// </summary>
        public clsPeriodicities(
            clsEnums.Frequencies _Frequency,
            string _PathFile,
            clsEnums.WorkdaysSources _WorkdaysSource = clsEnums.WorkdaysSources.file,
            Boolean _RunMissedDates = true)
        {
            // Stored first, as in the embedded constructor, so it holds whatever the frequency.
            this.input_RunMissedDates = _RunMissedDates;

            // Calendar
            if (_Frequency == clsEnums.Frequencies.day)
            {
                // Embedded
                if (_WorkdaysSource == clsEnums.WorkdaysSources.embedded)
                {
                    // Same embedded load as in the first constructor: the resource is read from
                    // the assembly that holds bradavel.resources.files.
                    var assembly = Assembly.GetAssembly(typeof(bradavel.resources.files));
                    Stream stream = assembly.GetManifestResourceStream(this.private_CalendarResourceName);
                    private_CalendarDataTable.ReadXml(stream);
                    stream.Dispose();

                    this.private_CalendarDataView = new DataView(private_CalendarDataTable);
                }
                // Database
                if (_WorkdaysSource == clsEnums.WorkdaysSources.database)
                {
                    // A database calendar needs the constructor that takes clsData and the three
                    // name parts. Here that source throws whenever the frequency is day.
                    throw new NotImplementedException();
                }
                // File
                if (_WorkdaysSource == clsEnums.WorkdaysSources.file)
                {
                    // DataTable.ReadXml with a path opens and reads the file itself. The file has
                    // to supply the columns that the day lookups filter and sort on.
                    private_CalendarDataTable.ReadXml(_PathFile);
                    this.private_CalendarDataView = new DataView(private_CalendarDataTable);
                }
            }
        }

        // Constructor for DataBase
        public clsPeriodicities(
            clsEnums.Frequencies _Frequency, 
            clsData _clsData, 
            string _Database, 
            string _Schema, 
            string _Table,
            clsEnums.WorkdaysSources _WorkdaysSource = clsEnums.WorkdaysSources.database,
            Boolean _RunMissedDates = true)
        {
            // Stored before the frequency test, so the data object is kept even when no calendar
            // is loaded.
            this.private_clsData = _clsData;

            // Stored before loading, as in the other constructors.
            this.input_RunMissedDates = _RunMissedDates;

            // Calendar
            if (_Frequency == clsEnums.Frequencies.day)
            {
                // Embedded
                if (_WorkdaysSource == clsEnums.WorkdaysSources.embedded)
                {
                    var assembly = Assembly.GetAssembly(typeof(bradavel.resources.files));
                    Stream stream = assembly.GetManifestResourceStream(this.private_CalendarResourceName);
                    private_CalendarDataTable.ReadXml(stream);
                    stream.Dispose();

                    this.private_CalendarDataView = new DataView(private_CalendarDataTable);
                }
                // Database
                if (_WorkdaysSource == clsEnums.WorkdaysSources.database)
                {
                    // Builds a three-part SELECT over the whole table. Every [ and ] is removed
                    // from each name before the name is wrapped in brackets, so each part stays
                    // inside its own bracket pair: a schema given as [dbo] becomes dbo and then
                    // [dbo] again. The returned table replaces the empty named table created when
                    // the field was initialised.
                    this.private_CalendarDataTable = this.private_clsData.GetDataTable("SELECT * FROM [" + _Database.Replace("[", "").Replace("]", "") + "].[" + _Schema.Replace("[", "").Replace("]", "") + "].[" + _Table.Replace("[", "").Replace("]", "") + "]");
                    // The view is built over the table that clsData returned, not over the one
                    // created when the field was initialised.
                    this.private_CalendarDataView = new DataView(this.private_CalendarDataTable);
                }
                // File
                if (_WorkdaysSource == clsEnums.WorkdaysSources.file)
                {
                    // This constructor does not handle the file source, which throws when the
                    // frequency is day.
                    throw new NotImplementedException();
                }
            }
        }

        #region Methods

        /// <summary>
        /// Offset-free overload. Any nonzero offset is rejected, and each unit is used as its own
        /// offset unit (quarter and year: month). There is no day branch here, so daily schedules
        /// must use the overload with DayFrequency.
        /// </summary>
        public DateTime GetNextSchedule(
            DateTime _LastSchedule, 
            clsEnums.Frequencies _Frequency, 
            double _Series, 
            double _Offset)
        {
            // IF _Offset is different of zero raise exception
            if (_Offset != 0)
            {
                // Tested before CheckOffsetAndSeries, so any nonzero offset ends here, a positive
                // one included.
                throw new Exception("Enter OffsetFrequency !");
            }

            // With the offset known to be zero, this check fails only when 0 >= series, that is,
            // when the series is zero or negative for second, minute, hour or day. A series of 0
            // seconds therefore throws with the offset message.
            if (CheckOffsetAndSeries(_Frequency, _Series, _Offset) == false)
            {
                throw new Exception("Offset cannot be greater than Series !");
            }
            
            // Calculate the next schedule

            if (_Frequency == clsEnums.Frequencies.second)
            {
                // Both calls get the same arguments, because the offset is zero. The field and the
                // return value therefore match, unless DateTime.Now, which each call reads afresh,
                // crosses a missed-run boundary between them.
                this.return_NextScheduleWithoutOffset = GetNext_second(_LastSchedule, _Frequency, _Series, 0, clsEnums.Frequencies.second);
                return GetNext_second(_LastSchedule, _Frequency, _Series, _Offset, clsEnums.Frequencies.second);
            }
            else if (_Frequency == clsEnums.Frequencies.minute)
            {
                this.return_NextScheduleWithoutOffset = GetNext_minute(_LastSchedule, _Frequency, _Series, 0, clsEnums.Frequencies.minute);
                // Minute schedules use a minute offset unit here. A zero offset adds nothing
                // either way, but GetNext_minute needs a unit it handles so that it does not
                // throw.
                return GetNext_minute(_LastSchedule, _Frequency, _Series, _Offset, clsEnums.Frequencies.minute);
            }
            else if (_Frequency == clsEnums.Frequencies.hour)
            {
                // Hour schedules use the hour unit, which GetNext_hour handles in both branches.
                this.return_NextScheduleWithoutOffset = GetNext_hour(_LastSchedule, _Frequency, _Series, 0, clsEnums.Frequencies.hour);
                return GetNext_hour(_LastSchedule, _Frequency, _Series, _Offset, clsEnums.Frequencies.hour);
            }
            else if (_Frequency == clsEnums.Frequencies.week)
            {
                // Week schedules use the week unit. GetNext_week turns a week offset into 7 days,
                // which is zero here.
                this.return_NextScheduleWithoutOffset = GetNext_week(_LastSchedule, _Frequency, _Series, 0, clsEnums.Frequencies.week);
                return GetNext_week(_LastSchedule, _Frequency, _Series, _Offset, clsEnums.Frequencies.week);
            }
            else if (_Frequency == clsEnums.Frequencies.month)
            {
                // Month schedules use the month unit, which GetNext_month handles through
                // AddMonths.
                this.return_NextScheduleWithoutOffset = GetNext_month(_LastSchedule, _Frequency, _Series, 0, clsEnums.Frequencies.month);
                return GetNext_month(_LastSchedule, _Frequency, _Series, _Offset, clsEnums.Frequencies.month);
            }
            else if (_Frequency == clsEnums.Frequencies.quarter)
            {
                // Month stands in as the offset unit because GetNext_quarter and GetNext_year
                // handle only day and month offsets. A quarter or year unit would reach their
                // NotImplementedException, and with a zero offset the chosen unit changes nothing
                // else.
                this.return_NextScheduleWithoutOffset = GetNext_quarter(_LastSchedule, _Frequency, _Series, 0, clsEnums.Frequencies.month);
                return GetNext_quarter(_LastSchedule, _Frequency, _Series, _Offset, clsEnums.Frequencies.month);
            }
            else if (_Frequency == clsEnums.Frequencies.year)
            {
                this.return_NextScheduleWithoutOffset = GetNext_year(_LastSchedule, _Frequency, _Series, 0, clsEnums.Frequencies.month);
                return GetNext_year(_LastSchedule, _Frequency, _Series, _Offset, clsEnums.Frequencies.month);
            }
            else
                throw new NotImplementedException();

        }

        /// <summary>
        /// Overload with an offset unit chosen by the caller. It has no day branch, so
        /// Frequencies.day throws NotImplementedException. For the other units, the private method
        /// throws the same exception when the offset unit is not one it handles, for example an
        /// hour offset on a minute schedule.
        /// </summary>
        public DateTime GetNextSchedule(
            DateTime _LastSchedule, 
            clsEnums.Frequencies _Frequency, 
            double _Series, 
            double _Offset,
            clsEnums.Frequencies _OffsetFrequency)
        {
            // Check Offset and Series
            if (CheckOffsetAndSeries(_Frequency, _Series, _Offset, _OffsetFrequency) == false)
            {
                // Fails for a negative offset that would cancel the whole series. For example, a
                // minute series of 2 with an offset of -120 seconds throws, since 120 >= 2 × 60,
                // while -119 seconds passes. Pairs the check does not list, such as week with a
                // day offset, are never rejected.
                throw new Exception("Offset cannot be greater than Series !");
            }

            // Calculate the next schedule

            if (_Frequency == clsEnums.Frequencies.second)
            {
                // The zero-offset call runs first and stores its result, and the offset call's
                // result is returned. The two differ by the offset: with catching up off, last
                // 10:00:00, series 30 and offset 5 seconds put 10:00:30 in the field and return
                // 10:00:35.
                this.return_NextScheduleWithoutOffset = GetNext_second(_LastSchedule, _Frequency, _Series, 0, _OffsetFrequency);
                return GetNext_second(_LastSchedule, _Frequency, _Series, _Offset, _OffsetFrequency);
            }
            else if (_Frequency == clsEnums.Frequencies.minute)
            {
                // A minute schedule takes a second or minute offset. The field holds the plain
                // minute step, and the return value adds the offset in its own unit.
                this.return_NextScheduleWithoutOffset = GetNext_minute(_LastSchedule, _Frequency, _Series, 0, _OffsetFrequency);
                return GetNext_minute(_LastSchedule, _Frequency, _Series, _Offset, _OffsetFrequency);
            }
            else if (_Frequency == clsEnums.Frequencies.hour)
            {
                // An hour schedule takes a minute or hour offset. Any other unit throws during the
                // first call, before the field is written.
                this.return_NextScheduleWithoutOffset = GetNext_hour(_LastSchedule, _Frequency, _Series, 0, _OffsetFrequency);
                return GetNext_hour(_LastSchedule, _Frequency, _Series, _Offset, _OffsetFrequency);
            }
            else if (_Frequency == clsEnums.Frequencies.week)
            {
                // A week schedule takes a day or week offset. With a week offset, the difference
                // between field and return value is 7 × offset days.
                this.return_NextScheduleWithoutOffset = GetNext_week(_LastSchedule, _Frequency, _Series, 0, _OffsetFrequency);
                return GetNext_week(_LastSchedule, _Frequency, _Series, _Offset, _OffsetFrequency);
            }
            else if (_Frequency == clsEnums.Frequencies.month)
            {
                // For a month schedule with a day offset, AddMonths runs before AddDays. From 31
                // January, series 1 and offset 2 days give 28 or 29 February and then 2 March
                // either way, while the field holds the February date.
                this.return_NextScheduleWithoutOffset = GetNext_month(_LastSchedule, _Frequency, _Series, 0, _OffsetFrequency);
                return GetNext_month(_LastSchedule, _Frequency, _Series, _Offset, _OffsetFrequency);
            }
            else if (_Frequency == clsEnums.Frequencies.quarter)
            {
                // The quarter series is rounded to a whole number before tripling, so 1.5 rounds
                // to 2 and becomes 6 months for both the field and the return value.
                this.return_NextScheduleWithoutOffset = GetNext_quarter(_LastSchedule, _Frequency, _Series, 0, _OffsetFrequency);
                return GetNext_quarter(_LastSchedule, _Frequency, _Series, _Offset, _OffsetFrequency);
            }
            else if (_Frequency == clsEnums.Frequencies.year)
            {
                // A last schedule on 29 February plus one year lands on 28 February. Later years
                // stay on the 28th, because each step starts from the previous result.
                this.return_NextScheduleWithoutOffset = GetNext_year(_LastSchedule, _Frequency, _Series, 0, _OffsetFrequency);
                return GetNext_year(_LastSchedule, _Frequency, _Series, _Offset, _OffsetFrequency);
            }
            else
                throw new NotImplementedException();
        }

        // Calculate the next Schedule using specific day calculations
        public DateTime GetNextSchedule(
            DateTime _LastSchedule, 
            clsEnums.Frequencies _Frequency, 
            double _Series,       
            double _Offset,
            clsEnums.Frequencies _OffsetFrequency,
            clsEnums.DayFrequencies _DayFrequency,
            clsEnums.Weekdays _Weekdays = clsEnums.Weekdays.Monday | clsEnums.Weekdays.Tuesday | clsEnums.Weekdays.Wednesday | clsEnums.Weekdays.Thursday | clsEnums.Weekdays.Friday | clsEnums.Weekdays.Saturday | clsEnums.Weekdays.Sunday,
            Boolean _OnlyWorkdays = false, 
            Boolean _OnlyWhenPreviousDayIsWorkday = false)
        {
            // Check Offset and Series
            if (CheckOffsetAndSeries(_Frequency, _Series, _Offset, _OffsetFrequency) == false)
            {
                // Same rule as in the other offset-aware overload, and day pairs are checked too.
                // A day series of 1 with an offset of -24 hours is rejected, since 24 >= 1 × 24.
                throw new Exception("Offset cannot be greater than Series !");
            }

            // Calculate the next schedule
            
            if (_Frequency == clsEnums.Frequencies.second)
            {
                // The day-specific parameters apply only to the day branch. The second, minute,
                // hour, week, month, quarter and year branches ignore _DayFrequency, _Weekdays and
                // both workday flags.
                this.return_NextScheduleWithoutOffset = GetNext_second(_LastSchedule, _Frequency, _Series, 0, _OffsetFrequency);
                return GetNext_second(_LastSchedule, _Frequency, _Series, _Offset, _OffsetFrequency);
            }
            else if (_Frequency == clsEnums.Frequencies.minute)
            {
                this.return_NextScheduleWithoutOffset = GetNext_minute(_LastSchedule, _Frequency, _Series, 0, _OffsetFrequency);
                return GetNext_minute(_LastSchedule, _Frequency, _Series, _Offset, _OffsetFrequency);
            }
            else if (_Frequency == clsEnums.Frequencies.hour)
            {
                this.return_NextScheduleWithoutOffset = GetNext_hour(_LastSchedule, _Frequency, _Series, 0, _OffsetFrequency);
                return GetNext_hour(_LastSchedule, _Frequency, _Series, _Offset, _OffsetFrequency);
            }
            else if (_Frequency == clsEnums.Frequencies.day)
            {
                // The zero-offset call runs its own calendar lookup and leaves its filter on the
                // shared view. Each lookup starts by assigning a new RowFilter, so that leftover
                // filter does not carry into the offset call that follows. In the field, a day
                // offset adds no rows to the walk and an hour offset adds no hours.
                this.return_NextScheduleWithoutOffset = GetNext_day(_LastSchedule, _Frequency, _Series, 0, _OffsetFrequency, _DayFrequency, _Weekdays, _OnlyWorkdays, _OnlyWhenPreviousDayIsWorkday);
                return GetNext_day(_LastSchedule, _Frequency, _Series, _Offset, _OffsetFrequency, _DayFrequency, _Weekdays, _OnlyWorkdays, _OnlyWhenPreviousDayIsWorkday);
            }
            else if (_Frequency == clsEnums.Frequencies.week)
            {
                // Week and the later units behave exactly as in the overload without day
                // parameters.
                this.return_NextScheduleWithoutOffset = GetNext_week(_LastSchedule, _Frequency, _Series, 0, _OffsetFrequency);
                return GetNext_week(_LastSchedule, _Frequency, _Series, _Offset, _OffsetFrequency);
            }
            else if (_Frequency == clsEnums.Frequencies.month)
            {
                this.return_NextScheduleWithoutOffset = GetNext_month(_LastSchedule, _Frequency, _Series, 0, _OffsetFrequency);
                return GetNext_month(_LastSchedule, _Frequency, _Series, _Offset, _OffsetFrequency);
            }
            else if (_Frequency == clsEnums.Frequencies.quarter)
            {
                this.return_NextScheduleWithoutOffset = GetNext_quarter(_LastSchedule, _Frequency, _Series, 0, _OffsetFrequency);
                return GetNext_quarter(_LastSchedule, _Frequency, _Series, _Offset, _OffsetFrequency);
            }
            else if (_Frequency == clsEnums.Frequencies.year)
            {
                this.return_NextScheduleWithoutOffset = GetNext_year(_LastSchedule, _Frequency, _Series, 0, _OffsetFrequency);
                return GetNext_year(_LastSchedule, _Frequency, _Series, _Offset, _OffsetFrequency);
            }
            else
                throw new NotImplementedException();
        }

        #endregion

        #region Private methods

        /// <summary>
        /// Offset-free check, called only by the overload that has already rejected a nonzero
        /// offset. It returns false when the negated offset reaches the series. For minute, hour
        /// and day, two tests run in turn: one against the series scaled to the next smaller unit,
        /// and one against the series itself.
        /// </summary>
        private Boolean CheckOffsetAndSeries(
            clsEnums.Frequencies _Frequency,
            double _Series,
            double _Offset)
        {
            if (_Frequency == clsEnums.Frequencies.second)
            {
                // Second unit: -offset must stay below the series, so series 10 allows offsets
                // down to -9.
                if (_Offset * -1 >= _Series)
                {
                    return false;
                }
            }
            if (_Frequency == clsEnums.Frequencies.minute)
            {
                // Scaled test: with series 2 minutes, an offset of -120 or less fails here.
                if (_Offset * -1 >= _Series * 60)
                {
                    return false;
                }
            }
            // Unscaled test on the same minute schedule. Either test returning false ends the
            // check.
            if (_Frequency == clsEnums.Frequencies.minute)
            {
                if (_Offset * -1 >= _Series)
                {
                    return false;
                }
            }
            // Scaled test for hours, counted in minutes: series 1 fails at -60 or less.
            if (_Frequency == clsEnums.Frequencies.hour)
            {
                if (_Offset * -1 >= _Series * 60)
                {
                    return false;
                }
            }
            // Unscaled hour test. Since it runs after the scaled one, the tighter of the two
            // bounds decides.
            if (_Frequency == clsEnums.Frequencies.hour)
            {
                if (_Offset * -1 >= _Series)
                {
                    return false;
                }
            }
            // Scaled day test, counted in hours: series 1 fails at -24 or less.
            if (_Frequency == clsEnums.Frequencies.day)
            {
                if (_Offset * -1 >= _Series * 24)
                {
                    return false;
                }
            }
            // Unscaled day test. With the zero offset the caller guarantees, it fails only for a
            // series of zero or less.
            if (_Frequency == clsEnums.Frequencies.day)
            {
                if (_Offset * -1 >= _Series)
                {
                    return false;
                }
            }

            // Week, month, quarter and year have no test here and always pass.
            return true;
        }

        /// <summary>
        /// Rejects an offset whose negation reaches the series once both are counted in the offset
        /// unit. Only the seven listed pairs are tested. A zero or positive offset passes any of
        /// them whenever the series is positive, and for the listed pairs a passing result keeps
        /// series + offset above zero in the offset unit.
        /// </summary>
        private Boolean CheckOffsetAndSeries(
            clsEnums.Frequencies _Frequency,
            double _Series,
            double _Offset,
            clsEnums.Frequencies _OffsetFrequency)
        {   
            // Second series with a second offset: series 10 allows offsets down to -9 seconds.
            if (_Frequency == clsEnums.Frequencies.second && _OffsetFrequency == clsEnums.Frequencies.second)
            {
                if (_Offset * -1 >= _Series)
                {
                    return false;
                }
            }
            if (_Frequency == clsEnums.Frequencies.minute && _OffsetFrequency == clsEnums.Frequencies.second)
            {
                // Minute series against a second offset: the series is scaled by 60, so series 1
                // allows offsets down to -59 seconds. This keeps the step divisor in
                // GetNext_minute positive.
                if (_Offset * -1 >= _Series * 60)
                {
                    return false;
                }
            }
            // Minute series with a minute offset: series 5 allows offsets down to -4.
            if (_Frequency == clsEnums.Frequencies.minute && _OffsetFrequency == clsEnums.Frequencies.minute)
            {
                if (_Offset * -1 >= _Series)
                {
                    return false;
                }
            }
            // Hour series against a minute offset: series 3 allows offsets down to -179 minutes.
            if (_Frequency == clsEnums.Frequencies.hour && _OffsetFrequency == clsEnums.Frequencies.minute)
            {
                if (_Offset * -1 >= _Series * 60)
                {
                    return false;
                }
            }
            // Hour series with an hour offset: series 2 allows offsets down to -1.
            if (_Frequency == clsEnums.Frequencies.hour && _OffsetFrequency == clsEnums.Frequencies.hour)
            {
                if (_Offset * -1 >= _Series)
                {
                    return false;
                }
            }
            // Day series against an hour offset: series 1 allows offsets down to -23 hours.
            if (_Frequency == clsEnums.Frequencies.day && _OffsetFrequency == clsEnums.Frequencies.hour)
            {
                if (_Offset * -1 >= _Series * 24)
                {
                    return false;
                }
            }
            // Day series with a day offset: series 3 allows offsets down to -2 days, which leaves
            // at least one row in the calendar walk.
            if (_Frequency == clsEnums.Frequencies.day && _OffsetFrequency == clsEnums.Frequencies.day)
            {
                if (_Offset * -1 >= _Series)
                {
                    return false;
                }
            }

            // Every pair not tested above, such as week with a day offset or month with a month
            // offset, returns true whatever the offset.
            return true;
        }

        /// <summary>
        /// Schedule every _Series seconds
        /// </summary>
        /// <param name="_LastSchedule"></param>
        /// <param name="_Frequency"></param>
        /// <param name="_Series"></param>
        /// <param name="_Offset"></param>
        /// <param name="_OffsetFrequency"></param>
        /// <returns></returns>
        private DateTime GetNext_second(
            DateTime _LastSchedule, 
            clsEnums.Frequencies _Frequency, 
            double _Series, 
            double _Offset, 
            clsEnums.Frequencies _OffsetFrequency)
        {
            // Missed when the seconds since the last run exceed tolerance × series + offset. With
            // input_RunMissedDates true the condition is false, so the else branch runs.
            if (this.input_RunMissedDates == false && (DateTime.Now - _LastSchedule).TotalSeconds > this.input_RunMissedDatesTolerance_second * _Series + _Offset)
            {
                if (_OffsetFrequency == clsEnums.Frequencies.second)
                {
                    // Each skipped step also adds the offset, so a nonzero offset builds up once
                    // per skipped step. The steps that stay missed are skipped in one call, so a
                    // long gap does not recurse once per step.
                    double tmpSteps = Math.Max(1, Math.Floor(((DateTime.Now - _LastSchedule).TotalSeconds - this.input_RunMissedDatesTolerance_second * _Series - _Offset) / (_Series + _Offset)));
                    // Example with tolerance 1, series 10, offset 0 and a last run 105 s ago:
                    // steps = floor((105 − 10) / 10) = 9. The recursion then sees a last run 15 s
                    // ago and takes max(1, floor(5 / 10)) = 1 step. At 5 s ago the run is within
                    // 10 s, so the result lies 5 s from now. CheckOffsetAndSeries keeps series +
                    // offset positive here.
                    return GetNext_second(_LastSchedule.AddSeconds(tmpSteps * _Series).AddSeconds(tmpSteps * _Offset), _Frequency, _Series, _Offset, _OffsetFrequency);
                }
            }
            else
            {
                // This branch runs when the run is on time, or when catching up is off.
                if (_OffsetFrequency == clsEnums.Frequencies.second)
                {
                    // One period plus the offset: 12:00:00 with series 15 and offset -5 gives
                    // 12:00:10.
                    return _LastSchedule.AddSeconds(_Series).AddSeconds(_Offset);
                }
            }

            // Reached for any offset unit other than second, in either branch.
            throw new NotImplementedException();
        }

        /// <summary>
        /// Schedule every _Series minutes
        /// </summary>
        /// <param name="_LastSchedule"></param>
        /// <param name="_Frequency"></param>
        /// <param name="_Series"></param>
        /// <param name="_Offset"></param>
        /// <param name="_OffsetFrequency"></param>
        /// <returns></returns>
        private DateTime GetNext_minute(
            DateTime _LastSchedule, 
            clsEnums.Frequencies _Frequency, 
            double _Series, 
            double _Offset, 
            clsEnums.Frequencies _OffsetFrequency)
        {
            // The offset is counted in minutes here, a second offset as its part of a minute.
            double tmpOffset = (_OffsetFrequency == bradavel.misc.enums.clsEnums.Frequencies.second) ? _Offset / 60 : _Offset;
            // Threshold in minutes, with a second offset counted through tmpOffset. Series 5,
            // offset 30 seconds and tolerance 1 make the bound 5.5 minutes.
            if (this.input_RunMissedDates == false && (DateTime.Now - _LastSchedule).TotalMinutes > this.input_RunMissedDatesTolerance_minute * _Series + tmpOffset)
            {
                // The steps that stay missed are skipped in one call, as in GetNext_second.
                double tmpSteps = Math.Max(1, Math.Floor(((DateTime.Now - _LastSchedule).TotalMinutes - this.input_RunMissedDatesTolerance_minute * _Series - tmpOffset) / (_Series + tmpOffset)));
                // Both offset units share the step count. The date moves by tmpSteps × _Offset in
                // the offset's own unit, while tmpOffset serves only the threshold and the
                // divisor.
                if (_OffsetFrequency == bradavel.misc.enums.clsEnums.Frequencies.second)
                {
                    // Example with tolerance 1, series 5, offset 30 s and a last run 20 minutes
                    // ago: steps = floor((20 − 5.5) / 5.5) = 2, which moves the last run to 9
                    // minutes ago. One more step brings it to 3.5 minutes ago, within the bound,
                    // so the call returns 2 minutes from now.
                    return GetNext_minute(_LastSchedule.AddMinutes(tmpSteps * _Series).AddSeconds(tmpSteps * _Offset), _Frequency, _Series, _Offset, _OffsetFrequency);
                }
                // A minute offset moves the time in whole units of its own size, with tmpOffset
                // equal to _Offset.
                if (_OffsetFrequency == bradavel.misc.enums.clsEnums.Frequencies.minute)
                {
                    return GetNext_minute(_LastSchedule.AddMinutes(tmpSteps * _Series).AddMinutes(tmpSteps * _Offset), _Frequency, _Series, _Offset, _OffsetFrequency);
                }
            }
            else
            {
                // On-time path, with no reading of the clock beyond the test above.
                if (_OffsetFrequency == bradavel.misc.enums.clsEnums.Frequencies.second)
                {
                    // Series 2 minutes and offset 30 seconds from 08:00:00 give 08:02:30.
                    return _LastSchedule.AddMinutes(_Series).AddSeconds(_Offset);
                }
                if (_OffsetFrequency == bradavel.misc.enums.clsEnums.Frequencies.minute)
                {
                    // Series 10 minutes and offset -3 minutes from 08:00 give 08:07.
                    return _LastSchedule.AddMinutes(_Series).AddMinutes(_Offset);
                }
            }

            // Reached for offset units other than second and minute. In the missed case this
            // happens after tmpSteps has been computed.
            throw new NotImplementedException();
        }

        /// <summary>
        /// Schedule every _Series hours
        /// </summary>
        /// <param name="_LastSchedule"></param>
        /// <param name="_Frequency"></param>
        /// <param name="_Series"></param>
        /// <param name="_Offset"></param>
        /// <param name="_OffsetFrequency"></param>
        /// <returns></returns>
        private DateTime GetNext_hour(
            DateTime _LastSchedule,
            clsEnums.Frequencies _Frequency,
            double _Series,
            double _Offset,
            clsEnums.Frequencies _OffsetFrequency)
        {
            // The offset is counted in hours here, a minute offset as its part of an hour.
            double tmpOffset = (_OffsetFrequency == bradavel.misc.enums.clsEnums.Frequencies.minute) ? _Offset / 60 : _Offset;
            // Threshold in hours: series 1 with a 30-minute offset gives a bound of 1.5 hours at
            // tolerance 1.
            if (this.input_RunMissedDates == false && (DateTime.Now - _LastSchedule).TotalHours > this.input_RunMissedDatesTolerance_hour * _Series + tmpOffset)
            {
                // The steps that stay missed are skipped in one call, as in GetNext_second.
                double tmpSteps = Math.Max(1, Math.Floor(((DateTime.Now - _LastSchedule).TotalHours - this.input_RunMissedDatesTolerance_hour * _Series - tmpOffset) / (_Series + tmpOffset)));
                // A minute offset is applied in minutes, tmpSteps times, while the threshold used
                // its hour fraction.
                if (_OffsetFrequency == bradavel.misc.enums.clsEnums.Frequencies.minute)
                {
                    // Example with tolerance 1, series 1, offset 0 minutes and a last run 5.5
                    // hours ago: steps = floor((5.5 − 1) / 1) = 4, so the recursion starts 1.5
                    // hours back. It takes one more step to 0.5 hours back and then returns a time
                    // 0.5 hours ahead.
                    return GetNext_hour(_LastSchedule.AddHours(tmpSteps * _Series).AddMinutes(tmpSteps * _Offset), _Frequency, _Series, _Offset, _OffsetFrequency);
                }
                if (_OffsetFrequency == bradavel.misc.enums.clsEnums.Frequencies.hour)
                {
                    // With an hour offset, each skipped step moves series + offset hours.
                    return GetNext_hour(_LastSchedule.AddHours(tmpSteps * _Series).AddHours(tmpSteps * _Offset), _Frequency, _Series, _Offset, _OffsetFrequency); 
                }
            }
            else
            {
                if (_OffsetFrequency == bradavel.misc.enums.clsEnums.Frequencies.minute)
                {
                    // The offset shifts the result off the whole-hour step: 09:00 with series 1
                    // and offset 15 minutes gives 10:15.
                    return _LastSchedule.AddHours(_Series).AddMinutes(_Offset);
                }
                if (_OffsetFrequency == bradavel.misc.enums.clsEnums.Frequencies.hour)
                {
                    // Series 4 and offset -1 hour from 06:00 give 09:00.
                    return _LastSchedule.AddHours(_Series).AddHours(_Offset);
                }
            }

            // Any offset unit other than minute or hour ends here.
            throw new NotImplementedException();
        }

        /// <summary>
        /// Schedule every _Series days
        /// </summary>
        /// <param name="_LastSchedule"></param>
        /// <param name="_Frequency"></param>
        /// <param name="_Series"></param>
        /// <param name="_Offset"></param>
        /// <param name="_OffsetFrequency"></param>
        /// <returns></returns>
        private DateTime GetNext_day(
            DateTime _LastSchedule,
            clsEnums.Frequencies _Frequency,
            double _Series,
            double _Offset,
            clsEnums.Frequencies _OffsetFrequency,
            clsEnums.DayFrequencies _DayFrequency,
            clsEnums.Weekdays _Weekdays,
            Boolean _OnlyWorkdays,
            Boolean _OnlyWhenPreviousDayIsWorkday)
        {
            // Elapsed days are compared with tolerance × series + offset, an hour offset counted as
            // its part of a day.
            if (this.input_RunMissedDates == false && (DateTime.Now - _LastSchedule).TotalDays > this.input_RunMissedDatesTolerance_day * _Series + ((_OffsetFrequency == clsEnums.Frequencies.hour) ? _Offset / 24 : _Offset))
            {
                // Every day
                if (_DayFrequency == clsEnums.DayFrequencies.daily)
                {
                    // Daily mode does not use the calendar, so it works on instances without a
                    // loaded view. In the missed case it moves one period per recursion, unlike
                    // the second, minute and hour methods, so a gap of n periods recurses about n
                    // times.
                    if (_OffsetFrequency == clsEnums.Frequencies.hour)
                    {
                        DateTime tmpDateTime = _LastSchedule.AddDays(_Series);
                        // Example with tolerance 1, series 1, offset 0 hours and a last run 3.5
                        // days ago: the calls see 3.5, 2.5 and 1.5 days, and the call that sees
                        // 0.5 days returns the last run + 1 day, half a day ahead.
                        return GetNext_day(tmpDateTime.AddHours(_Offset), _Frequency, _Series, _Offset, _OffsetFrequency, _DayFrequency, _Weekdays, _OnlyWorkdays, _OnlyWhenPreviousDayIsWorkday);
                    }

                    if (_OffsetFrequency == clsEnums.Frequencies.day)
                    {
                        DateTime tmpDateTime = _LastSchedule.AddDays(_Series);
                        // A day offset is applied on every step, so series 1 with offset 1 moves
                        // two days per recursion.
                        return GetNext_day(tmpDateTime.AddDays(_Offset), _Frequency, _Series, _Offset, _OffsetFrequency, _DayFrequency, _Weekdays, _OnlyWorkdays, _OnlyWhenPreviousDayIsWorkday);
                    }
                }

                // Specific weekdays
                if (_DayFrequency == clsEnums.DayFrequencies.weekdays)
                {
                    // Builds an OR list of Weekday tests from the flags in _Weekdays. The text of
                    // each test is the enum member's name, so the calendar's Weekday column has to
                    // hold those names. Monday and Friday alone give "Weekday = 'Monday' OR
                    // Weekday = 'Friday' ".
                    var tmpFilter = string.Empty;

                    if ((_Weekdays & clsEnums.Weekdays.Monday) == clsEnums.Weekdays.Monday)
                    {
                        // The first day that is set starts the list without OR, and each later one
                        // adds an OR term. Any non-empty set of days yields one flat chain of
                        // equality tests.
                        if (tmpFilter == "")
                        {
                            tmpFilter = "Weekday = '" + clsEnums.Weekdays.Monday.ToString() + "' ";
                        }
                        else
                        {
                            tmpFilter = tmpFilter + "OR Weekday = '" + clsEnums.Weekdays.Monday.ToString() + "' ";
                        }
                    }
                    // Each flag is tested on its own with a mask, so any mix of days works. The
                    // order of the tests fixes the order of the terms, not the result.
                    if ((_Weekdays & clsEnums.Weekdays.Tuesday) == clsEnums.Weekdays.Tuesday)
                    {
                        if (tmpFilter == "")
                        {
                            tmpFilter = "Weekday = '" + clsEnums.Weekdays.Tuesday.ToString() + "' ";
                        }
                        else
                        {
                            tmpFilter = tmpFilter + "OR Weekday = '" + clsEnums.Weekdays.Tuesday.ToString() + "' ";
                        }
                    }
                    if ((_Weekdays & clsEnums.Weekdays.Wednesday) == clsEnums.Weekdays.Wednesday)
                    {
                        if (tmpFilter == "")
                        {
                            tmpFilter = "Weekday = '" + clsEnums.Weekdays.Wednesday.ToString() + "' ";
                        }
                        else
                        {
                            tmpFilter = tmpFilter + "OR Weekday = '" + clsEnums.Weekdays.Wednesday.ToString() + "' ";
                        }
                    }
                    if ((_Weekdays & clsEnums.Weekdays.Thursday) == clsEnums.Weekdays.Thursday)
                    {
                        if (tmpFilter == "")
                        {
                            tmpFilter = "Weekday = '" + clsEnums.Weekdays.Thursday.ToString() + "' ";
                        }
                        else
                        {
                            tmpFilter = tmpFilter + "OR Weekday = '" + clsEnums.Weekdays.Thursday.ToString() + "' ";
                        }
                    }
                    if ((_Weekdays & clsEnums.Weekdays.Friday) == clsEnums.Weekdays.Friday)
                    {
                        if (tmpFilter == "")
                        {
                            tmpFilter = "Weekday = '" + clsEnums.Weekdays.Friday.ToString() + "' ";
                        }
                        else
                        {
                            tmpFilter = tmpFilter + "OR Weekday = '" + clsEnums.Weekdays.Friday.ToString() + "' ";
                        }
                    }
                    if ((_Weekdays & clsEnums.Weekdays.Saturday) == clsEnums.Weekdays.Saturday)
                    {
                        if (tmpFilter == "")
                        {
                            tmpFilter = "Weekday = '" + clsEnums.Weekdays.Saturday.ToString()  + "' ";
                        }
                        else
                        {
                            tmpFilter = tmpFilter + "OR Weekday = '" + clsEnums.Weekdays.Saturday.ToString() + "' ";
                        }
                    }
                    if ((_Weekdays & clsEnums.Weekdays.Sunday) == clsEnums.Weekdays.Sunday)
                    {
                        if (tmpFilter == "")
                        {
                            tmpFilter = "Weekday = '" + clsEnums.Weekdays.Sunday.ToString() + "' ";
                        }
                        else
                        {
                            tmpFilter = tmpFilter + "OR Weekday = '" + clsEnums.Weekdays.Sunday.ToString() + "' ";
                        }
                    }

                    // Schedule every _Series days
                    if (_OffsetFrequency == clsEnums.Frequencies.day)
                    {
                        // Limits the rows to dates on or after the last schedule's date, formatted
                        // for DatPer. Earlier rows can never be counted.
                        this.private_CalendarDataView.RowFilter = "DatPer >= '" + new clsDateTime().GetDateFormated("DatPer", _LastSchedule, 0) + "' ";

                        // The weekday list is wrapped in parentheses, so its ORs are grouped
                        // before the ANDs that follow.
                        this.private_CalendarDataView.RowFilter += "AND (" + tmpFilter + ") ";
      
                        // Apply Filters

                        if (_OnlyWorkdays == true)
                        {
                            // Optional narrowing to rows marked as workdays. The mark comes from
                            // the calendar source, not from the weekday name.
                            this.private_CalendarDataView.RowFilter += "AND IsWorkday = 1 ";
                        }

                        if (_OnlyWhenPreviousDayIsWorkday == true)
                        {
                            // Keeps only rows whose IsWorkdayPreviousDay column is 1, on top of
                            // the weekday and workday tests.
                            this.private_CalendarDataView.RowFilter += "AND IsWorkdayPreviousDay = 1 ";
                        }

                        // Apply the filter
                        this.private_CalendarDataView.Sort = "ID";

                        var tmpInitialRecordID = 0;

                        // No calendar row passes the filter, for example past the calendar's last
                        // date. The last schedule is returned unchanged, which also ends the
                        // recursion in this missed-run branch.
                        if (this.private_CalendarDataView.Count == 0)
                        {
                            return _LastSchedule;
                        }
                        else
                        {
                            tmpInitialRecordID = Convert.ToInt32(this.private_CalendarDataView[0]["ID"].ToString());
                        }

                        // In this missed-run branch, the first row is compared with today, not
                        // with the last schedule.
                        var tmpCalendarCount = 0;

                        // Check if exist one day to start
                        if (new clsDateTime().GetDateFormated("DatPer", DateTime.Now, 0) == this.private_CalendarDataView[0]["DatPer"].ToString())
                        {
                            // The first row is today's date, so it counts as step 0.
                            tmpCalendarCount = 0;
                        }
                        else
                        {
                            // DatPer is converted to Int32 for the earlier-or-later test, so the
                            // values have to be digit-only dates whose numeric order matches date
                            // order, as YYYYMMDD values do. A first row before today also starts
                            // at 0, and only a first row after today starts at 1.
                            if (Convert.ToInt32(this.private_CalendarDataView[0]["DatPer"].ToString()) < Convert.ToInt32(new clsDateTime().GetDateFormated("DatPer", DateTime.Now, 0)))
                            {
                                tmpCalendarCount = 0;
                            }
                            else
                            {
                                tmpCalendarCount = 1;
                            }
                        }

                        var tmpID = 0;
                        foreach (DataRowView _drv in private_CalendarDataView)
                        {
                            // The target step is series plus the day offset, each rounded to a
                            // whole number first. Series 2 with offset 1 picks the row three steps
                            // on, and series 3 with offset -1 picks the row two steps on.
                            if (tmpCalendarCount == Convert.ToInt32(_Series) + Convert.ToInt32(_Offset))
                            {
                                // Only the row's ID is kept. The date is read back through a
                                // second filter on that ID, so each ID has to identify a single
                                // row.
                                tmpID = Convert.ToInt32(_drv["ID"].ToString());
                                break;
                            }
                            else
                            {
                                tmpCalendarCount++;
                            }
                        }

                        // Apply the filter
                        this.private_CalendarDataView.RowFilter = "ID = " + tmpID;

                        // The chosen date is parsed from DatPer with the YYYYMMDD format of
                        // clsDateTime. The time of day comes from the last schedule, not from the
                        // calendar.
                        DateTime tmpDate = new clsDateTime().GetDateTimeFromDateFormated("YYYYMMDD", this.private_CalendarDataView[0]["DatPer"].ToString());
                        // The time of day goes through an invariant "HH:mm:ss" text and
                        // TimeSpan.Parse, which drops milliseconds. The recursion repeats the
                        // lookup until the result falls within the tolerance.
                        return GetNext_day(tmpDate.Add(TimeSpan.Parse(_LastSchedule.ToString("HH:mm:ss", CultureInfo.InvariantCulture))), _Frequency, _Series, _Offset, _OffsetFrequency, _DayFrequency, _Weekdays, _OnlyWorkdays, _OnlyWhenPreviousDayIsWorkday);
                    }

                    // Schedule every _Series days at _Offset time
                    if (_OffsetFrequency == clsEnums.Frequencies.hour)
                    {

                        // Hour-offset variant of the weekday lookup. The filter is built the same
                        // way, but the hour offset is not counted in rows.
                        this.private_CalendarDataView.RowFilter = "DatPer >= '" + new clsDateTime().GetDateFormated("DatPer", _LastSchedule, 0) + "' ";

                        this.private_CalendarDataView.RowFilter += "AND (" + tmpFilter + ")";
                        
                        // Apply Filters

                        if (_OnlyWorkdays == true)
                        {
                            this.private_CalendarDataView.RowFilter += "AND IsWorkday = 1 ";
                        }

                        if (_OnlyWhenPreviousDayIsWorkday == true)
                        {
                            this.private_CalendarDataView.RowFilter += "AND IsWorkdayPreviousDay = 1 ";
                        }

                        // Apply the filter
                        this.private_CalendarDataView.Sort = "ID";

                        var tmpInitialRecordID = 0;

                        // An empty view again returns the last schedule as it is and stops the
                        // recursion.
                        if (this.private_CalendarDataView.Count == 0)
                        {
                            return _LastSchedule;
                        }
                        else
                        {
                            tmpInitialRecordID = Convert.ToInt32(this.private_CalendarDataView[0]["ID"].ToString());
                        }

                        var tmpCalendarCount = 0;

                        // Check if exist one day to start
                        if (new clsDateTime().GetDateFormated("DatPer", DateTime.Now, 0) == this.private_CalendarDataView[0]["DatPer"].ToString())
                        {
                            tmpCalendarCount = 0;
                        }
                        else
                        {
                            if (Convert.ToInt32(this.private_CalendarDataView[0]["DatPer"].ToString()) < Convert.ToInt32(new clsDateTime().GetDateFormated("DatPer", DateTime.Now, 0)))
                            {
                                tmpCalendarCount = 0;
                            }
                            else
                            {
                                tmpCalendarCount = 1;
                            }
                        }

                        var tmpID = 0;
                        foreach (DataRowView _drv in private_CalendarDataView)
                        {
                            // The target is series alone. With series 2 and a first row dated
                            // today or earlier, the row two steps on is taken, and its date gets
                            // the last schedule's time and then the hour offset.
                            if (tmpCalendarCount == Convert.ToInt32(_Series))
                            {
                                tmpID = Convert.ToInt32(_drv["ID"].ToString());
                                break;
                            }
                            else
                            {
                                tmpCalendarCount++;
                            }
                        }

                        // Apply the filter
                        this.private_CalendarDataView.RowFilter = "ID = " + tmpID;

                        DateTime tmpDate = new clsDateTime().GetDateTimeFromDateFormated("YYYYMMDD", this.private_CalendarDataView[0]["DatPer"].ToString());
                        // Milliseconds are lost in the HH:mm:ss round trip before the offset hours
                        // are added.
                        tmpDate = tmpDate.Add(TimeSpan.Parse(_LastSchedule.ToString("HH:mm:ss", CultureInfo.InvariantCulture)));
                        // The recursion runs the lookup again from the new time. It stops once the
                        // missed-run test fails or a lookup finds no rows.
                        return GetNext_day(tmpDate.AddHours(_Offset), _Frequency, _Series, _Offset, _OffsetFrequency, _DayFrequency, _Weekdays, _OnlyWorkdays, _OnlyWhenPreviousDayIsWorkday);
                    }
                }

                // Workdays
                if (_DayFrequency == clsEnums.DayFrequencies.workdays)
                {
                    // Schedule every _Series days
                    if (_OffsetFrequency == clsEnums.Frequencies.day)
                    {
                        // Workdays mode always filters on IsWorkday = 1. With a day offset it also
                        // filters on the names in _Weekdays, and it never reads _OnlyWorkdays or
                        // _OnlyWhenPreviousDayIsWorkday.
                        this.private_CalendarDataView.RowFilter = "DatPer >= '" + new clsDateTime().GetDateFormated("DatPer", _LastSchedule, 0) + "' ";

                        this.private_CalendarDataView.RowFilter += "AND IsWorkday = 1 ";

                        // Unlike the weekdays mode, this filter is built from _Weekdays.ToString()
                        // rather than from bit tests. The tests on an empty string and on "0" skip
                        // the extra filter when the text names no day.
                        if (_Weekdays.ToString() != "" && _Weekdays.ToString() != "0")
                        {
                            var tmpFilterWeekdays = "AND (";

                            // Spaces are removed before the text is split on
                            // _Variables.static_SplitDelimiter. That delimiter has to be the
                            // separator left in the enum's text for each name to come out on its
                            // own.
                            var tmpWeekdays = _Weekdays.ToString().Replace(" ", "").Split(Convert.ToChar(bradavel.foundation._Variables.static_SplitDelimiter));
                            foreach (string _w in tmpWeekdays)
                            {
                                if (_w != "" && _w != "0")
                                {
                                    tmpFilterWeekdays = tmpFilterWeekdays + "Weekday = '" + _w + "' OR ";
                                }
                            }

                            // Drops the last four characters, the trailing " OR ", and closes the
                            // group. Monday and Friday give "AND (Weekday = 'Monday' OR Weekday =
                            // 'Friday') ".
                            tmpFilterWeekdays = tmpFilterWeekdays.Substring(0, tmpFilterWeekdays.Length - 4) + ") ";

                            this.private_CalendarDataView.RowFilter += tmpFilterWeekdays;
                        }

                        // Apply the filter
                        this.private_CalendarDataView.Sort = "ID";

                        var tmpInitialRecordID = 0;

                        // No matching workday row: the last schedule comes back unchanged, as in
                        // the weekday lookups.
                        if (this.private_CalendarDataView.Count == 0)
                        {
                            return _LastSchedule;
                        }
                        else
                        {
                            tmpInitialRecordID = Convert.ToInt32(this.private_CalendarDataView[0]["ID"].ToString());
                        }

                        var tmpCalendarCount = 0;

                        // Check if exist one day to start
                        if (new clsDateTime().GetDateFormated("DatPer", DateTime.Now, 0) == this.private_CalendarDataView[0]["DatPer"].ToString())
                        {
                            tmpCalendarCount = 0;
                        }
                        else
                        {
                            if (Convert.ToInt32(this.private_CalendarDataView[0]["DatPer"].ToString()) < Convert.ToInt32(new clsDateTime().GetDateFormated("DatPer", DateTime.Now, 0)))
                            {
                                tmpCalendarCount = 0;
                            }
                            else
                            {
                                tmpCalendarCount = 1;
                            }
                        }

                        var tmpID = 0;
                        foreach (DataRowView _drv in private_CalendarDataView)
                        {
                            // The target is series plus the day offset, counted in workday rows.
                            // With series 1, offset 0 and a first row dated today or earlier, the
                            // next workday row after it is chosen.
                            if (tmpCalendarCount == Convert.ToInt32(_Series) + Convert.ToInt32(_Offset))
                            {
                                tmpID = Convert.ToInt32(_drv["ID"].ToString());
                                break;
                            }
                            else
                            {
                                tmpCalendarCount++;
                            }
                        }

                        // Apply the filter
                        this.private_CalendarDataView.RowFilter = "ID = " + tmpID;

                        DateTime tmpDate = new clsDateTime().GetDateTimeFromDateFormated("YYYYMMDD", this.private_CalendarDataView[0]["DatPer"].ToString());
                        // Keeps the last schedule's time of day on the chosen workday and recurses
                        // until the result is within tolerance.
                        return GetNext_day(tmpDate.Add(TimeSpan.Parse(_LastSchedule.ToString("HH:mm:ss", CultureInfo.InvariantCulture))), _Frequency, _Series, _Offset, _OffsetFrequency, _DayFrequency, _Weekdays, _OnlyWorkdays, _OnlyWhenPreviousDayIsWorkday);
                    }

                    // Schedule every _Series days at _Offset time
                    if (_OffsetFrequency == clsEnums.Frequencies.hour)
                    {
                        // Hour-offset workdays lookup. Only IsWorkday = 1 is tested, and _Weekdays
                        // plays no part.
                        this.private_CalendarDataView.RowFilter = "DatPer >= '" + new clsDateTime().GetDateFormated("DatPer", _LastSchedule, 0) + "'";

                        this.private_CalendarDataView.RowFilter += "AND IsWorkday = 1"; 

                        // Apply the filter
                        this.private_CalendarDataView.Sort = "ID";

                        var tmpInitialRecordID = 0;

                        if (this.private_CalendarDataView.Count == 0)
                        {
                            return _LastSchedule;
                        }
                        else
                        {
                            tmpInitialRecordID = Convert.ToInt32(this.private_CalendarDataView[0]["ID"].ToString());
                        }

                        var tmpCalendarCount = 0;

                        // Check if exist one day to start
                        if (new clsDateTime().GetDateFormated("DatPer", DateTime.Now, 0) == this.private_CalendarDataView[0]["DatPer"].ToString())
                        {
                            tmpCalendarCount = 0;
                        }
                        else
                        {
                            if (Convert.ToInt32(this.private_CalendarDataView[0]["DatPer"].ToString()) < Convert.ToInt32(new clsDateTime().GetDateFormated("DatPer", DateTime.Now, 0)))
                            {
                                tmpCalendarCount = 0;
                            }
                            else
                            {
                                tmpCalendarCount = 1;
                            }
                        }

                        var tmpID = 0;
                        foreach (DataRowView _drv in private_CalendarDataView)
                        {
                            // Counts series workday rows. The hour offset is applied after the
                            // date is found.
                            if (tmpCalendarCount == Convert.ToInt32(_Series))
                            {
                                tmpID = Convert.ToInt32(_drv["ID"].ToString());
                                break;
                            }
                            else
                            {
                                tmpCalendarCount++;
                            }
                        }

                        // Apply the filter
                        this.private_CalendarDataView.RowFilter = "ID = " + tmpID;

                        DateTime tmpDate = new clsDateTime().GetDateTimeFromDateFormated("YYYYMMDD", this.private_CalendarDataView[0]["DatPer"].ToString());
                        tmpDate = tmpDate.Add(TimeSpan.Parse(_LastSchedule.ToString("HH:mm:ss", CultureInfo.InvariantCulture)));
                        // Adds the offset hours to the chosen workday's time and recurses.
                        return GetNext_day(tmpDate.AddHours(_Offset), _Frequency, _Series, _Offset, _OffsetFrequency, _DayFrequency, _Weekdays, _OnlyWorkdays, _OnlyWhenPreviousDayIsWorkday);
                    }
                }

                // Non workdays
                if (_DayFrequency == clsEnums.DayFrequencies.nonworkdays)
                {
                    // Every day
                    if (_OffsetFrequency == clsEnums.Frequencies.day)
                    {
                        // Non-workday mode keeps only rows with IsWorkday = 0 and ignores
                        // _Weekdays and both workday flags.
                        this.private_CalendarDataView.RowFilter = "DatPer >= '" + new clsDateTime().GetDateFormated("DatPer", _LastSchedule, 0) + "'";

                        this.private_CalendarDataView.RowFilter += "AND IsWorkday = 0";

                        // Apply the filter
                        this.private_CalendarDataView.Sort = "ID";

                        var tmpInitialRecordID = 0;

                        if (this.private_CalendarDataView.Count == 0)
                        {
                            // With no non-workday rows left, the last schedule is returned and the
                            // recursion ends.
                            return _LastSchedule;
                        }
                        else
                        {
                            tmpInitialRecordID = Convert.ToInt32(this.private_CalendarDataView[0]["ID"].ToString());
                        }

                        var tmpCalendarCount = 0;

                        // Check if exist one day to start
                        if (new clsDateTime().GetDateFormated("DatPer", DateTime.Now, 0) == this.private_CalendarDataView[0]["DatPer"].ToString())
                        {
                            tmpCalendarCount = 0;
                        }
                        else
                        {
                            if (Convert.ToInt32(this.private_CalendarDataView[0]["DatPer"].ToString()) < Convert.ToInt32(new clsDateTime().GetDateFormated("DatPer", DateTime.Now, 0)))
                            {
                                tmpCalendarCount = 0;
                            }
                            else
                            {
                                tmpCalendarCount = 1;
                            }
                        }

                        var tmpID = 0;
                        foreach (DataRowView _drv in private_CalendarDataView)
                        {
                            // Series 1 with offset 1 day counts two rows on from the starting row.
                            // If Saturday and Sunday are the only non-workdays and the first row
                            // is a Saturday, step 2 is the following Saturday.
                            if (tmpCalendarCount == Convert.ToInt32(_Series) + Convert.ToInt32(_Offset))
                            {
                                tmpID = Convert.ToInt32(_drv["ID"].ToString());
                                break;
                            }
                            else
                            {
                                tmpCalendarCount++;
                            }
                        }

                        // Apply the filter
                        this.private_CalendarDataView.RowFilter = "ID = " + tmpID;

                        DateTime tmpDate = new clsDateTime().GetDateTimeFromDateFormated("YYYYMMDD", this.private_CalendarDataView[0]["DatPer"].ToString());
                        // The non-workday date takes the last schedule's time and is checked again
                        // by the recursion.
                        return GetNext_day(tmpDate.Add(TimeSpan.Parse(_LastSchedule.ToString("HH:mm:ss", CultureInfo.InvariantCulture))), _Frequency, _Series, _Offset, _OffsetFrequency, _DayFrequency, _Weekdays, _OnlyWorkdays, _OnlyWhenPreviousDayIsWorkday);
                    }

                    // Schedule every _Series days at _Offset time
                    if (_OffsetFrequency == clsEnums.Frequencies.hour)
                    {
                        // Hour-offset non-workday lookup, using the same IsWorkday = 0 filter.
                        this.private_CalendarDataView.RowFilter = "DatPer >= '" + new clsDateTime().GetDateFormated("DatPer", _LastSchedule, 0) + "'";

                        this.private_CalendarDataView.RowFilter += "AND IsWorkday = 0";

                        // Apply the filter
                        this.private_CalendarDataView.Sort = "ID";

                        var tmpInitialRecordID = 0;

                        if (this.private_CalendarDataView.Count == 0)
                        {
                            return _LastSchedule;
                        }
                        else
                        {
                            tmpInitialRecordID = Convert.ToInt32(this.private_CalendarDataView[0]["ID"].ToString());
                        }

                        var tmpCalendarCount = 0;

                        // Check if exist one day to start
                        if (new clsDateTime().GetDateFormated("DatPer", DateTime.Now, 0) == this.private_CalendarDataView[0]["DatPer"].ToString())
                        {
                            tmpCalendarCount = 0;
                        }
                        else
                        {
                            if (Convert.ToInt32(this.private_CalendarDataView[0]["DatPer"].ToString()) < Convert.ToInt32(new clsDateTime().GetDateFormated("DatPer", DateTime.Now, 0)))
                            {
                                tmpCalendarCount = 0;
                            }
                            else
                            {
                                tmpCalendarCount = 1;
                            }
                        }

                        var tmpID = 0;
                        foreach (DataRowView _drv in private_CalendarDataView)
                        {
                            // Counts series rows only, leaving the offset to be added in hours.
                            if (tmpCalendarCount == Convert.ToInt32(_Series))
                            {
                                tmpID = Convert.ToInt32(_drv["ID"].ToString());
                                break;
                            }
                            else
                            {
                                tmpCalendarCount++;
                            }
                        }

                        // Apply the filter
                        this.private_CalendarDataView.RowFilter = "ID = " + tmpID;

                        DateTime tmpDate = new clsDateTime().GetDateTimeFromDateFormated("YYYYMMDD", this.private_CalendarDataView[0]["DatPer"].ToString());
                        tmpDate = tmpDate.Add(TimeSpan.Parse(_LastSchedule.ToString("HH:mm:ss", CultureInfo.InvariantCulture)));
                        // The offset hours are added after the time of day, and then the
                        // missed-run test runs again.
                        return GetNext_day(tmpDate.AddHours(_Offset), _Frequency, _Series, _Offset, _OffsetFrequency, _DayFrequency, _Weekdays, _OnlyWorkdays, _OnlyWhenPreviousDayIsWorkday);
                    }
                }
            }
            else
            {
                // Every day
                if (_DayFrequency == clsEnums.DayFrequencies.daily)
                {
                    // On-time daily mode uses plain date arithmetic: series days, then the offset
                    // in hours or days. 06:00 on the 10th with series 2 and offset 3 hours gives
                    // 09:00 on the 12th.
                    if (_OffsetFrequency == clsEnums.Frequencies.hour)
                    {
                        DateTime tmpDateTime = _LastSchedule.AddDays(_Series);
                        return tmpDateTime.AddHours(_Offset);
                    }

                    if (_OffsetFrequency == clsEnums.Frequencies.day)
                    {
                        // Series 3 with offset -1 day from the 10th gives the 12th.
                        // CheckOffsetAndSeries would have rejected -3 or less.
                        DateTime tmpDateTime = _LastSchedule.AddDays(_Series);
                        return tmpDateTime.AddDays(_Offset);
                    }
                }

                // Specific weekdays
                if (_DayFrequency == clsEnums.DayFrequencies.weekdays)
                {
                    // The filter is built from the flags exactly as in the missed-run branch.
                    var tmpFilter = string.Empty;

                    if ((_Weekdays & clsEnums.Weekdays.Monday) == clsEnums.Weekdays.Monday)
                    {
                        if (tmpFilter == "")
                        {
                            tmpFilter = "Weekday = '" + clsEnums.Weekdays.Monday.ToString() + "' ";
                        }
                        else
                        {
                            tmpFilter = tmpFilter + "OR Weekday = '" + clsEnums.Weekdays.Monday.ToString() + "' ";
                        }
                    }
                    if ((_Weekdays & clsEnums.Weekdays.Tuesday) == clsEnums.Weekdays.Tuesday)
                    {
                        if (tmpFilter == "")
                        {
                            tmpFilter = "Weekday = '" + clsEnums.Weekdays.Tuesday.ToString() + "' ";
                        }
                        else
                        {
                            tmpFilter = tmpFilter + "OR Weekday = '" + clsEnums.Weekdays.Tuesday.ToString() + "' ";
                        }
                    }
                    if ((_Weekdays & clsEnums.Weekdays.Wednesday) == clsEnums.Weekdays.Wednesday)
                    {
                        if (tmpFilter == "")
                        {
                            tmpFilter = "Weekday = '" + clsEnums.Weekdays.Wednesday.ToString() + "' ";
                        }
                        else
                        {
                            tmpFilter = tmpFilter + "OR Weekday = '" + clsEnums.Weekdays.Wednesday.ToString() + "' ";
                        }
                    }
                    if ((_Weekdays & clsEnums.Weekdays.Thursday) == clsEnums.Weekdays.Thursday)
                    {
                        if (tmpFilter == "")
                        {
                            tmpFilter = "Weekday = '" + clsEnums.Weekdays.Thursday.ToString() + "' ";
                        }
                        else
                        {
                            tmpFilter = tmpFilter + "OR Weekday = '" + clsEnums.Weekdays.Thursday.ToString() + "' ";
                        }
                    }
                    if ((_Weekdays & clsEnums.Weekdays.Friday) == clsEnums.Weekdays.Friday)
                    {
                        if (tmpFilter == "")
                        {
                            tmpFilter = "Weekday = '" + clsEnums.Weekdays.Friday.ToString() + "' ";
                        }
                        else
                        {
                            tmpFilter = tmpFilter + "OR Weekday = '" + clsEnums.Weekdays.Friday.ToString() + "' ";
                        }
                    }
                    if ((_Weekdays & clsEnums.Weekdays.Saturday) == clsEnums.Weekdays.Saturday)
                    {
                        if (tmpFilter == "")
                        {
                            tmpFilter = "Weekday = '" + clsEnums.Weekdays.Saturday.ToString() + "' ";
                        }
                        else
                        {
                            tmpFilter = tmpFilter + "OR Weekday = '" + clsEnums.Weekdays.Saturday.ToString() + "' ";
                        }
                    }
                    if ((_Weekdays & clsEnums.Weekdays.Sunday) == clsEnums.Weekdays.Sunday)
                    {
                        if (tmpFilter == "")
                        {
                            tmpFilter = "Weekday = '" + clsEnums.Weekdays.Sunday.ToString() + "' ";
                        }
                        else
                        {
                            tmpFilter = tmpFilter + "OR Weekday = '" + clsEnums.Weekdays.Sunday.ToString() + "' ";
                        }
                    }

                    // Schedule every _Series days
                    if (_OffsetFrequency == clsEnums.Frequencies.day)
                    {
                        // From here on, the starting step is judged against the last schedule's
                        // own date rather than against today.
                        this.private_CalendarDataView.RowFilter = "DatPer >= '" + new clsDateTime().GetDateFormated("DatPer", _LastSchedule, 0) + "' ";

                        this.private_CalendarDataView.RowFilter += "AND (" + tmpFilter + ")";

                        // Apply Filters

                        if (_OnlyWorkdays == true)
                        {
                            this.private_CalendarDataView.RowFilter += "AND IsWorkday = 1 ";
                        }

                        if (_OnlyWhenPreviousDayIsWorkday == true)
                        {
                            this.private_CalendarDataView.RowFilter += "AND IsWorkdayPreviousDay = 1 ";
                        }

                        // Apply the filter
                        this.private_CalendarDataView.Sort = "ID";

                        var tmpInitialRecordID = 0;

                        // No matching row: the last schedule is returned unchanged to the caller.
                        if (this.private_CalendarDataView.Count == 0)
                        {
                            return _LastSchedule;
                        }
                        else
                        {
                            tmpInitialRecordID = Convert.ToInt32(this.private_CalendarDataView[0]["ID"].ToString());
                        }

                        var tmpCalendarCount = 0;

                        // Check if exist one day to start
                        if (new clsDateTime().GetDateFormated("DatPer", _LastSchedule, 0) == this.private_CalendarDataView[0]["DatPer"].ToString())
                        {
                            // The first filtered row is the last schedule's date, so that row is
                            // step 0 and the target lies series + offset rows later.
                            tmpCalendarCount = 0;
                        }
                        else
                        {
                            // The last schedule's date did not pass the filter, so the first row
                            // already counts as step 1. With Monday to Friday and series 1, a
                            // Friday start passes Friday at 0 and takes Monday at 1, while a
                            // Saturday start finds Monday first, counts it as 1 and takes it at
                            // once.
                            tmpCalendarCount = 1;
                        }

                        var tmpID = 0;
                        foreach (DataRowView _drv in private_CalendarDataView)
                        {
                            // Series and day offset are rounded separately by Convert.ToInt32,
                            // which rounds halves to even: 2.5 becomes 2 and 3.5 becomes 4.
                            if (tmpCalendarCount == Convert.ToInt32(_Series) + Convert.ToInt32(_Offset))
                            {
                                tmpID = Convert.ToInt32(_drv["ID"].ToString());
                                break;
                            }
                            else
                            {
                                tmpCalendarCount++;
                            }
                        }

                        // Apply the filter
                        this.private_CalendarDataView.RowFilter = "ID = " + tmpID;

                        DateTime tmpDate = new clsDateTime().GetDateTimeFromDateFormated("YYYYMMDD", this.private_CalendarDataView[0]["DatPer"].ToString());
                        // The chosen date gets the last schedule's time of day, cut to whole
                        // seconds. It is returned directly, with no further missed-run test.
                        return tmpDate.Add(TimeSpan.Parse(_LastSchedule.ToString("HH:mm:ss", CultureInfo.InvariantCulture)));
                    }

                    // Schedule every _Series days at _Offset time
                    if (_OffsetFrequency == clsEnums.Frequencies.hour)
                    {
                        // Hour-offset variant of the on-time weekday lookup, with rows counted up
                        // to series only.
                        this.private_CalendarDataView.RowFilter = "DatPer >= '" + new clsDateTime().GetDateFormated("DatPer", _LastSchedule, 0) + "' ";

                        this.private_CalendarDataView.RowFilter += "AND (" + tmpFilter + ")";

                        // Apply Filters

                        if (_OnlyWorkdays == true)
                        {
                            this.private_CalendarDataView.RowFilter += "AND IsWorkday = 1 ";
                        }

                        if (_OnlyWhenPreviousDayIsWorkday == true)
                        {
                            this.private_CalendarDataView.RowFilter += "AND IsWorkdayPreviousDay = 1 ";
                        }

                        // Apply the filter
                        this.private_CalendarDataView.Sort = "ID";

                        var tmpInitialRecordID = 0;

                        if (this.private_CalendarDataView.Count == 0)
                        {
                            return _LastSchedule;
                        }
                        else
                        {
                            tmpInitialRecordID = Convert.ToInt32(this.private_CalendarDataView[0]["ID"].ToString());
                        }

                        var tmpCalendarCount = 0;

                        // Check if exist one day to start
                        if (new clsDateTime().GetDateFormated("DatPer", _LastSchedule, 0) == this.private_CalendarDataView[0]["DatPer"].ToString())
                        {
                            tmpCalendarCount = 0;
                        }
                        else
                        {
                            tmpCalendarCount = 1;
                        }

                        var tmpID = 0;
                        foreach (DataRowView _drv in private_CalendarDataView)
                        {
                            // Example: last schedule Wednesday 07:30, all weekdays set, series 1
                            // and offset 2 hours. Wednesday is step 0 and Thursday step 1, so the
                            // result is Thursday 09:30.
                            if (tmpCalendarCount == Convert.ToInt32(_Series))
                            {
                                tmpID = Convert.ToInt32(_drv["ID"].ToString());
                                break;
                            }
                            else
                            {
                                tmpCalendarCount++;
                            }
                        }

                        // Apply the filter
                        this.private_CalendarDataView.RowFilter = "ID = " + tmpID;

                        DateTime tmpDate = new clsDateTime().GetDateTimeFromDateFormated("YYYYMMDD", this.private_CalendarDataView[0]["DatPer"].ToString());
                        tmpDate = tmpDate.Add(TimeSpan.Parse(_LastSchedule.ToString("HH:mm:ss", CultureInfo.InvariantCulture)));
                        // The hour offset may be negative within the bound that
                        // CheckOffsetAndSeries sets: -2 hours would turn Thursday 07:30 into
                        // 05:30.
                        return tmpDate.AddHours(_Offset);
                    }
                }

                // Workdays
                if (_DayFrequency == clsEnums.DayFrequencies.workdays)
                {
                    // Schedule every _Series days
                    if (_OffsetFrequency == clsEnums.Frequencies.day)
                    {
                        // On-time workdays lookup with a day offset. Unlike the missed-run branch,
                        // this one applies no weekday filter, only IsWorkday = 1.
                        this.private_CalendarDataView.RowFilter = "DatPer >= '" + new clsDateTime().GetDateFormated("DatPer", _LastSchedule, 0) + "'";

                        this.private_CalendarDataView.RowFilter += "AND IsWorkday = 1";

                        // Apply the filter
                        this.private_CalendarDataView.Sort = "ID";

                        var tmpInitialRecordID = 0;

                        if (this.private_CalendarDataView.Count == 0)
                        {
                            return _LastSchedule;
                        }
                        else
                        {
                            tmpInitialRecordID = Convert.ToInt32(this.private_CalendarDataView[0]["ID"].ToString());
                        }

                        var tmpCalendarCount = 0;

                        // Check if exist one day to start
                        if (new clsDateTime().GetDateFormated("DatPer", _LastSchedule, 0) == this.private_CalendarDataView[0]["DatPer"].ToString())
                        {
                            tmpCalendarCount = 0;
                        }
                        else
                        {
                            tmpCalendarCount = 1;
                        }

                        var tmpID = 0;
                        foreach (DataRowView _drv in private_CalendarDataView)
                        {
                            // Example: last schedule on a Friday that is a workday, series 1 and
                            // offset 0. Friday is step 0, and the next row marked as a workday is
                            // step 1.
                            if (tmpCalendarCount == Convert.ToInt32(_Series) + Convert.ToInt32(_Offset))
                            {
                                tmpID = Convert.ToInt32(_drv["ID"].ToString());
                                break;
                            }
                            else
                            {
                                tmpCalendarCount++;
                            }
                        }

                        // Apply the filter
                        this.private_CalendarDataView.RowFilter = "ID = " + tmpID;

                        DateTime tmpDate = new clsDateTime().GetDateTimeFromDateFormated("YYYYMMDD", this.private_CalendarDataView[0]["DatPer"].ToString());
                        // The workday date with the last schedule's time is the final answer on
                        // this path.
                        return tmpDate.Add(TimeSpan.Parse(_LastSchedule.ToString("HH:mm:ss", CultureInfo.InvariantCulture)));
                    }

                    // Schedule every _Series days at _Offset time
                    if (_OffsetFrequency == clsEnums.Frequencies.hour)
                    {
                        // Hour-offset on-time workdays lookup, again filtered only on IsWorkday =
                        // 1.
                        this.private_CalendarDataView.RowFilter = "DatPer >= '" + new clsDateTime().GetDateFormated("DatPer", _LastSchedule, 0) + "'";

                        this.private_CalendarDataView.RowFilter += "AND IsWorkday = 1";

                        // Apply the filter
                        this.private_CalendarDataView.Sort = "ID";

                        var tmpInitialRecordID = 0;

                        if (this.private_CalendarDataView.Count == 0)
                        {
                            return _LastSchedule;
                        }
                        else
                        {
                            tmpInitialRecordID = Convert.ToInt32(this.private_CalendarDataView[0]["ID"].ToString());
                        }

                        var tmpCalendarCount = 0;

                        // Check if exist one day to start
                        if (new clsDateTime().GetDateFormated("DatPer", _LastSchedule, 0) == this.private_CalendarDataView[0]["DatPer"].ToString())
                        {
                            tmpCalendarCount = 0;
                        }
                        else
                        {
                            tmpCalendarCount = 1;
                        }

                        var tmpID = 0;
                        foreach (DataRowView _drv in private_CalendarDataView)
                        {
                            // Only series counts here. The offset is applied in hours to the
                            // result.
                            if (tmpCalendarCount == Convert.ToInt32(_Series))
                            {
                                tmpID = Convert.ToInt32(_drv["ID"].ToString());
                                break;
                            }
                            else
                            {
                                tmpCalendarCount++;
                            }
                        }

                        // Apply the filter
                        this.private_CalendarDataView.RowFilter = "ID = " + tmpID;

                        DateTime tmpDate = new clsDateTime().GetDateTimeFromDateFormated("YYYYMMDD", this.private_CalendarDataView[0]["DatPer"].ToString());
                        tmpDate = tmpDate.Add(TimeSpan.Parse(_LastSchedule.ToString("HH:mm:ss", CultureInfo.InvariantCulture)));
                        // The workday date, the last schedule's time and the offset hours give the
                        // returned value.
                        return tmpDate.AddHours(_Offset);
                    }
                }

                // Non workdays
                if (_DayFrequency == clsEnums.DayFrequencies.nonworkdays)
                {
                    // Every day
                    if (_OffsetFrequency == clsEnums.Frequencies.day)
                    {
                        // On-time non-workday lookup with a day offset, counting only rows with
                        // IsWorkday = 0.
                        this.private_CalendarDataView.RowFilter = "DatPer >= '" + new clsDateTime().GetDateFormated("DatPer", _LastSchedule, 0) + "'";

                        this.private_CalendarDataView.RowFilter += "AND IsWorkday = 0";

                        // Apply the filter
                        this.private_CalendarDataView.Sort = "ID";

                        var tmpInitialRecordID = 0;

                        if (this.private_CalendarDataView.Count == 0)
                        {
                            return _LastSchedule;
                        }
                        else
                        {
                            tmpInitialRecordID = Convert.ToInt32(this.private_CalendarDataView[0]["ID"].ToString());
                        }

                        var tmpCalendarCount = 0;

                        // Check if exist one day to start
                        if (new clsDateTime().GetDateFormated("DatPer", _LastSchedule, 0) == this.private_CalendarDataView[0]["DatPer"].ToString())
                        {
                            tmpCalendarCount = 0;
                        }
                        else
                        {
                            tmpCalendarCount = 1;
                        }

                        var tmpID = 0;
                        foreach (DataRowView _drv in private_CalendarDataView)
                        {
                            // The target is series plus the rounded day offset, counted in
                            // non-workday rows from the starting step.
                            if (tmpCalendarCount == Convert.ToInt32(_Series) + Convert.ToInt32(_Offset))
                            {
                                tmpID = Convert.ToInt32(_drv["ID"].ToString());
                                break;
                            }
                            else
                            {
                                tmpCalendarCount++;
                            }
                        }

                        // Apply the filter
                        this.private_CalendarDataView.RowFilter = "ID = " + tmpID;

                        DateTime tmpDate = new clsDateTime().GetDateTimeFromDateFormated("YYYYMMDD", this.private_CalendarDataView[0]["DatPer"].ToString());
                        // Returns the non-workday date at the last schedule's time, with no
                        // recursion.
                        return tmpDate.Add(TimeSpan.Parse(_LastSchedule.ToString("HH:mm:ss", CultureInfo.InvariantCulture)));
                    }

                    // Schedule every _Series days at _Offset time
                    if (_OffsetFrequency == clsEnums.Frequencies.hour)
                    {
                        // Hour-offset on-time non-workday lookup.
                        this.private_CalendarDataView.RowFilter = "DatPer >= '" + new clsDateTime().GetDateFormated("DatPer", _LastSchedule, 0) + "'";

                        this.private_CalendarDataView.RowFilter += "AND IsWorkday = 0";

                        // Apply the filter
                        this.private_CalendarDataView.Sort = "ID";

                        var tmpInitialRecordID = 0;

                        if (this.private_CalendarDataView.Count == 0)
                        {
                            return _LastSchedule;
                        }
                        else
                        {
                            tmpInitialRecordID = Convert.ToInt32(this.private_CalendarDataView[0]["ID"].ToString());
                        }

                        var tmpCalendarCount = 0;

                        // Check if exist one day to start
                        if (new clsDateTime().GetDateFormated("DatPer", _LastSchedule, 0) == this.private_CalendarDataView[0]["DatPer"].ToString())
                        {
                            tmpCalendarCount = 0;
                        }
                        else
                        {
                            tmpCalendarCount = 1;
                        }

                        var tmpID = 0;
                        foreach (DataRowView _drv in private_CalendarDataView)
                        {
                            // Counts series non-workday rows. Series 2 from a non-workday start
                            // takes the second non-workday after it.
                            if (tmpCalendarCount == Convert.ToInt32(_Series))
                            {
                                tmpID = Convert.ToInt32(_drv["ID"].ToString());
                                break;
                            }
                            else
                            {
                                tmpCalendarCount++;
                            }
                        }

                        // Apply the filter
                        this.private_CalendarDataView.RowFilter = "ID = " + tmpID;

                        DateTime tmpDate = new clsDateTime().GetDateTimeFromDateFormated("YYYYMMDD", this.private_CalendarDataView[0]["DatPer"].ToString());
                        tmpDate = tmpDate.Add(TimeSpan.Parse(_LastSchedule.ToString("HH:mm:ss", CultureInfo.InvariantCulture)));
                        // Adds the offset hours and returns.
                        return tmpDate.AddHours(_Offset);
                    }
                }

            }

            // Reached when _DayFrequency or the offset unit matches no branch, for example a
            // minute offset on a day schedule, which CheckOffsetAndSeries lets through.
            throw new NotImplementedException();
        }

        /// <summary>
        /// Schedule every _Series weeks
        /// </summary>
        /// <param name="_LastSchedule"></param>
        /// <param name="_Frequency"></param>
        /// <param name="_Series"></param>
        /// <param name="_Offset"></param>
        /// <param name="_OffsetFrequency"></param>
        /// <returns></returns>
        private DateTime GetNext_week(
            DateTime _LastSchedule, 
            clsEnums.Frequencies _Frequency, 
            double _Series, 
            double _Offset, 
            clsEnums.Frequencies _OffsetFrequency)
        {
            // A week is counted as 7 × series days in the missed-run test, and a week offset as 7
            // days.
            if (this.input_RunMissedDates == false && (DateTime.Now - _LastSchedule).TotalDays > this.input_RunMissedDatesTolerance_week * (7 * _Series) + ((_OffsetFrequency == clsEnums.Frequencies.week) ? _Offset * 7 : _Offset))
            {
                // The missed-run path moves one period per recursion, adding a day offset as days
                // each time.
                if (_OffsetFrequency == bradavel.misc.enums.clsEnums.Frequencies.day)
                {
                    return GetNext_week(_LastSchedule.AddDays(7 * _Series).AddDays(_Offset), _Frequency, _Series, _Offset, _OffsetFrequency);
                }
                if (_OffsetFrequency == bradavel.misc.enums.clsEnums.Frequencies.week)
                {
                    // A week offset is turned into days, so series 2 with offset 1 moves 21 days
                    // per step.
                    return GetNext_week(_LastSchedule.AddDays(7 * _Series).AddDays(_Offset * 7), _Frequency, _Series, _Offset, _OffsetFrequency);
                }
            }
            else
            {
                if (_OffsetFrequency == bradavel.misc.enums.clsEnums.Frequencies.day)
                {
                    // From Monday 10:00, series 1 with offset 2 days gives Wednesday 10:00 of the
                    // following week.
                    return _LastSchedule.AddDays(7 * _Series).AddDays(_Offset);
                }
                if (_OffsetFrequency == bradavel.misc.enums.clsEnums.Frequencies.week)
                {
                    // Series 1 with offset -1 week would cancel to zero days. No check bounds week
                    // offsets, so such a schedule does not advance.
                    return _LastSchedule.AddDays(7 * _Series).AddDays(_Offset * 7);
                }
            }

            // Offset units other than day and week end here.
            throw new NotImplementedException();
        }

        /// <summary>
        /// Schedule every _Series months
        /// </summary>
        /// <param name="_LastSchedule"></param>
        /// <param name="_Frequency"></param>
        /// <param name="_Series"></param>
        /// <param name="_Offset"></param>
        /// <param name="_OffsetFrequency"></param>
        /// <returns></returns>
        private DateTime GetNext_month(
            DateTime _LastSchedule,
            clsEnums.Frequencies _Frequency,
            double _Series,
            double _Offset,
            clsEnums.Frequencies _OffsetFrequency)
        {
            // The missed test counts a month as 31 days and adds _Offset as days whatever its
            // unit. At tolerance 1, a monthly series counts as missed only after more than 31
            // days.
            if (this.input_RunMissedDates == false && (DateTime.Now - _LastSchedule).TotalDays > this.input_RunMissedDatesTolerance_month * (31 * _Series) + _Offset)
            {
                if (_OffsetFrequency == bradavel.misc.enums.clsEnums.Frequencies.day)
                {
                    // The series is rounded by Convert.ToInt32 before AddMonths, so a series of
                    // 1.4 moves one month. The recursion then moves one period at a time.
                    return GetNext_month(_LastSchedule.AddMonths(Convert.ToInt32(_Series)).AddDays(_Offset), _Frequency, _Series, _Offset, _OffsetFrequency);
                }
                if (_OffsetFrequency == bradavel.misc.enums.clsEnums.Frequencies.month)
                {
                    // Series and month offset are each rounded, then applied as two AddMonths
                    // calls per step.
                    return GetNext_month(_LastSchedule.AddMonths(Convert.ToInt32(_Series)).AddMonths(Convert.ToInt32(_Offset)), _Frequency, _Series, _Offset, _OffsetFrequency);
                }
            }
            else
            {
                if (_OffsetFrequency == bradavel.misc.enums.clsEnums.Frequencies.day)
                {
                    // AddMonths keeps the day where it can and otherwise uses the month's last
                    // day. From 31 March with series 1 the result is 30 April, and the next call
                    // from there gives 30 May.
                    return _LastSchedule.AddMonths(Convert.ToInt32(_Series)).AddDays(_Offset);
                }
                if (_OffsetFrequency == bradavel.misc.enums.clsEnums.Frequencies.month)
                {
                    // Series 1 with offset 2 months from 15 January gives 15 April.
                    return _LastSchedule.AddMonths(Convert.ToInt32(_Series)).AddMonths(Convert.ToInt32(_Offset));
                }
            }

            // Offset units other than day and month end here.
            throw new NotImplementedException();
        }

        /// <summary>
        /// Schedule every _Series quarters
        /// </summary>
        /// <param name="_LastSchedule"></param>
        /// <param name="_Frequency"></param>
        /// <param name="_Series"></param>
        /// <param name="_Offset"></param>
        /// <param name="_OffsetFrequency"></param>
        /// <returns></returns>
        private DateTime GetNext_quarter(
            DateTime _LastSchedule,
            clsEnums.Frequencies _Frequency,
            double _Series,
            double _Offset,
            clsEnums.Frequencies _OffsetFrequency)
        {
            // The missed test counts a quarter as 90 days per series step and adds the offset as
            // days.
            if (this.input_RunMissedDates == false && (DateTime.Now - _LastSchedule).TotalDays > this.input_RunMissedDatesTolerance_quarter * (90 * _Series) + _Offset)
            {
                if (_OffsetFrequency == bradavel.misc.enums.clsEnums.Frequencies.day)
                {
                    // Moves 3 × the rounded series in months per recursion and adds the day offset
                    // each time.
                    return GetNext_quarter(_LastSchedule.AddMonths(3 * Convert.ToInt32(_Series)).AddDays(_Offset), _Frequency, _Series, _Offset, _OffsetFrequency);
                }
                if (_OffsetFrequency == bradavel.misc.enums.clsEnums.Frequencies.month)
                {
                    return GetNext_quarter(_LastSchedule.AddMonths(3 * Convert.ToInt32(_Series)).AddMonths(Convert.ToInt32(_Offset)), _Frequency, _Series, _Offset, _OffsetFrequency);
                }
            }
            else
            {
                if (_OffsetFrequency == bradavel.misc.enums.clsEnums.Frequencies.day)
                {
                    // Series 1 with offset 5 days from 1 January gives 6 April.
                    return _LastSchedule.AddMonths(3 * Convert.ToInt32(_Series)).AddDays(_Offset);
                }
                if (_OffsetFrequency == bradavel.misc.enums.clsEnums.Frequencies.month)
                {
                    // Series 1 with offset 1 month from 15 January gives 15 May.
                    return _LastSchedule.AddMonths(3 * Convert.ToInt32(_Series)).AddMonths(Convert.ToInt32(_Offset));
                }
            }

            // Offset units other than day and month end here.
            throw new NotImplementedException();
        }

        /// <summary>
        /// Schedule every _Series years
        /// </summary>
        /// <param name="_LastSchedule"></param>
        /// <param name="_Frequency"></param>
        /// <param name="_Series"></param>
        /// <param name="_Offset"></param>
        /// <param name="_OffsetFrequency"></param>
        /// <returns></returns>
        private DateTime GetNext_year(
            DateTime _LastSchedule, 
            clsEnums.Frequencies _Frequency, 
            double _Series, 
            double _Offset, 
            clsEnums.Frequencies _OffsetFrequency)
        {
            // The missed test uses 365 days per year. Across a leap day, a run exactly one
            // calendar year old is already past the bound at tolerance 1.
            if (this.input_RunMissedDates == false && (DateTime.Now - _LastSchedule).TotalDays > this.input_RunMissedDatesTolerance_year * (365 * _Series) + _Offset)
            {
                if (_OffsetFrequency == bradavel.misc.enums.clsEnums.Frequencies.day)
                {
                    // Each recursion adds the rounded series in years and then the day offset.
                    return GetNext_year(_LastSchedule.AddYears(Convert.ToInt32(_Series)).AddDays(_Offset), _Frequency, _Series, _Offset, _OffsetFrequency);
                }
                if (_OffsetFrequency == bradavel.misc.enums.clsEnums.Frequencies.month)
                {
                    return GetNext_year(_LastSchedule.AddYears(Convert.ToInt32(_Series)).AddMonths(Convert.ToInt32(_Offset)), _Frequency, _Series, _Offset, _OffsetFrequency);
                }
            }
            else
            {
                if (_OffsetFrequency == bradavel.misc.enums.clsEnums.Frequencies.day)
                {
                    // Series 1 with offset 10 days from 1 June gives 11 June of the next year.
                    return _LastSchedule.AddYears(Convert.ToInt32(_Series)).AddDays(_Offset);
                }
                if (_OffsetFrequency == bradavel.misc.enums.clsEnums.Frequencies.month)
                {
                    // Series 1 with an offset of -1 month from 15 May gives 15 April of the next
                    // year. No check bounds offsets for year schedules.
                    return _LastSchedule.AddYears(Convert.ToInt32(_Series)).AddMonths(Convert.ToInt32(_Offset));
                }
            }

            // Offset units other than day and month end here.
            throw new NotImplementedException();
        }

        #endregion
    }
}
