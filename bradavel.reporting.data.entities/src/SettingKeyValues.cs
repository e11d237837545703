/*
 * Holds one value for a setting key under one culture string, pointing back to that key.
 */
namespace bradavel.reporting.data.entities
{
    public class SettingKeyValues
    {
        #region Properties

        public int ID { get; set; }

        public int FK_SettingKey { get; set; }

        public string CultureInfo { get; set; }

        public string Value { get; set; }

        public virtual SettingKeys SettingKeys { get; set; }

        #endregion

    }
}
