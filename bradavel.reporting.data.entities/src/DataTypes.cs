/*
 * Names a data type, with a description, and holds the setting keys of that type.
 */
using System.Collections.Generic;

namespace bradavel.reporting.data.entities
{
    public class DataTypes
    {
        #region Constructor

        public DataTypes()
        {
            // Starts empty so keys can be added without a null check.
            SettingKeys = new HashSet<SettingKeys>();
        }

        #endregion

        #region Properties

        public int ID { get; set; }

        public string DataType { get; set; }

        public string Description { get; set; }

        public virtual ICollection<SettingKeys> SettingKeys { get; set; }

        #endregion

    }
}
