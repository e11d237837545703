using System;

namespace bradavel.foundation
{
    /// <summary>
    /// Identifiers shared by the data layer and the SQL functions of bradavel.sql.
    /// </summary>
    public class _Generic
    {
        /// <summary>
        /// A new GUID in its 36-character form (with hyphens), as a uniqueidentifier column takes it.
        /// </summary>
        public static string GetGUID()
        {
            return Guid.NewGuid().ToString().ToUpper();
        }

        /// <summary>
        /// A session id for the current time, see GetUniqueSessionID(DateTime).
        /// </summary>
        public static string GetUniqueSessionID()
        {
            return GetUniqueSessionID(DateTime.Now);
        }

        /// <summary>
        /// A session id made of the given time (yyyyMMddHHmmssfff) and the first 8 hex digits of a
        /// new GUID, so ids sort by time and two sessions started in the same millisecond still
        /// differ. 25 characters.
        /// </summary>
        public static string GetUniqueSessionID(DateTime _DateTime)
        {
            return _DateTime.ToString("yyyyMMddHHmmssfff", System.Globalization.CultureInfo.InvariantCulture) + Guid.NewGuid().ToString("N").Substring(0, 8).ToUpper();
        }
    }
}
