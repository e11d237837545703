/*
 * Holds one piece of text for a setting key in one culture, named by the CultureInfo string.
 */
namespace bradavel.reporting.data.entities
{
    public class SettingKeyTexts
    {
        #region Properties

        public int ID { get; set; }

        public int FK_SettingKey { get; set; }

        public string CultureInfo { get; set; }

        public string Text { get; set; }

        public virtual SettingKeys SettingKeys { get; set; }

        #endregion

    }
}
