/*
 * Stores one setting value for a setting key, with five free filter strings, an optional order and
 * an optional parent id, linked to a report.
 */
using System;

namespace bradavel.reporting.data.entities
{
    public class Settings
    {
        #region Properties

        public int ID { get; set; }

        /// <summary>
        /// Nullable, so a setting may have no parent id.
        /// </summary>
        public Nullable<int> FK_Parent { get; set; }

        public int FK_SettingKey { get; set; }

        public string Value { get; set; }

        public string Filter01 { get; set; }

        public string Filter02 { get; set; }

        public string Filter03 { get; set; }

        public string Filter04 { get; set; }

        public string Filter05 { get; set; }

        public Nullable<int> Order { get; set; }

        public string Description { get; set; }

        public  virtual Reports Reports { get; set; }

        public virtual SettingKeys SettingKeys { get; set; }

        #endregion

    }

}
