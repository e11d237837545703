/*
 * Defines a setting key: its name, data type, optional order, template and flags, with per-culture
 * texts and values and the settings that use it.
 */
using System;
using System.Collections.Generic;

namespace bradavel.reporting.data.entities
{
    public class SettingKeys
    {
        #region Constructor

        public SettingKeys()
        {
            SettingKeyTexts = new HashSet<SettingKeyTexts>();
            SettingKeyValues = new HashSet<SettingKeyValues>();
            // All three collections start empty so a new key needs no null checks.
            Settings = new HashSet<Settings>();
        }

        #endregion

        #region Properties

        public int ID { get; set; }

        public int FK_DataType { get; set; }

        public string Key { get; set; }

        /// <summary>
        /// Nullable, so a key may have no order.
        /// </summary>
        public Nullable<int> Order { get; set; }

        public string Template { get; set; }

        /// <summary>
        /// The four flags below are stored as short rather than bool.
        /// </summary>
        public short IsMandatory { get; set; }

        public short IsMultiple { get; set; }

        public short IsShown { get; set; }

        public short IsLocked { get; set; }

        public string Description { get; set; }

        public virtual DataTypes DataTypes { get; set; }

        public virtual ICollection<SettingKeyTexts> SettingKeyTexts { set; get; }

        public virtual ICollection<SettingKeyValues> SettingKeyValues { set; get; }

        public virtual ICollection<Settings> Settings { set; get; }

        #endregion

    }
}
