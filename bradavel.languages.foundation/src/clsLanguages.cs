/*
 * Loads translation tables from XML files into a shared static data set and answers text lookups
 * by key, namespace and culture. LoadLanguageFiles reads the saved culture. On first use or a
 * forced reload, it scans a folder for files that match the prefix and suffix pattern and merges
 * them. GetText triggers that load when no tables exist. It then searches the table named by the
 * namespace for the current culture, then for the default culture, and finally falls back to the
 * caller's text or a web translation. LoadLanguageFiles raises the static LanguageChanged event
 * when the current culture differs from the one recorded at the previous call.
 */
using System;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Windows.Forms;

using System.Data;

using bradavel.foundation;

namespace bradavel.languages.foundation
{
    public class clsLanguages
    {
        #region Events

        /// <summary>
        /// Handlers receive no arguments, so they have to read the new culture from the shared
        /// static fields.
        /// </summary>
        public delegate void clsLanguages_LanguageChanged_EventHandler();

        /// <summary>
        /// The event is static, so one subscription hears changes made through any instance.
        /// </summary>
        public static event clsLanguages_LanguageChanged_EventHandler LanguageChanged;

        #endregion Events

        #region Methods

        /// <summary>
        /// Loads language files from the application startup folder. Unless forced, loading happens
        /// once per process, because the loaded flag is static. Calling it again without forcing
        /// only checks whether the current culture changed and raises LanguageChanged if it did.
        /// </summary>
        public void LoadLanguageFiles(
            bool _ForceReload
            )
        {
            if ((!_Variables.static_LanguageIsLoaded) ||
                _ForceReload)
            {
                //---[read user settings from windows registry]----------
                if (_clsSettings.GetSetting("string", "currentCulture", bradavel.foundation._Variables.static_RegKeySettings).ToString() != "")
                {
                    // A non-empty saved culture overrides the thread culture. An empty setting
                    // keeps the previous value.
                    _Variables.static_currentCulture = _clsSettings.GetSetting("string", "currentCulture", bradavel.foundation._Variables.static_RegKeySettings).ToString();
                }
                // Recording the culture here means the change check below cannot fire during a
                // load, only on later calls that skip loading.
                _Variables.static_Culture = _Variables.static_currentCulture;

                // Inside the load block, files are scanned only if no tables exist yet or the
                // reload is forced, so tables already present are kept on a first load.
                if ((_Variables.static_DataSetLanguages.Tables.Count == 0) || _ForceReload)
                {
                    // Both the tables and their rows are dropped, so a forced reload rebuilds the
                    // set instead of appending rows to the old tables.
                    _Variables.static_DataSetLanguages.Tables.Clear();
                    _Variables.static_DataSetLanguages.Clear();

                    // With the default empty prefix the pattern is *.language.xml, which matches
                    // every such file in the startup folder.
                    string[] filenames = Directory.GetFiles(Application.StartupPath + "\\", _Variables.static_LanguageFilesPrefix + "*" + _Variables.static_LanguageFilesSuffix);
                    foreach (string filename in filenames)
                    {
                        FileInfo fileinfo = new FileInfo(filename);
                        // Example: fr.language.xml loses the suffix and becomes fr, and any
                        // leftover .xml is stripped too. Replace removes every occurrence, not
                        // just the ends.
                        String tableName = fileinfo.Name;
                        if (_Variables.static_LanguageFilesPrefix != "") tableName = tableName.Replace(_Variables.static_LanguageFilesPrefix, "");
                        if (_Variables.static_LanguageFilesSuffix != "") tableName = tableName.Replace(_Variables.static_LanguageFilesSuffix, "");
                        tableName = tableName.Replace(".xml", "");

                        // Merge combines tables by their own names as read from the XML, not by
                        // this set's name. Files that use the same table name therefore end up as
                        // one table in the shared set.
                        DataSet dataset = new DataSet("[" + tableName + "]");
                        dataset.ReadXml(filename);
                        _Variables.static_DataSetLanguages.Merge(dataset);
                    }
                }

                _Variables.static_LanguageIsLoaded = true;
            }

            //---[language setting has changed]---
            if (LanguageChanged != null)
            {
                // Fires only when the load block was skipped and the current culture changed since
                // the previous call, and never on a forced reload. Example: after a load with
                // de-DE, a caller sets the current culture to fr-FR and calls with false; de-DE
                // differs from fr-FR, so the event fires.
                if (_Variables.static_Culture != _Variables.static_currentCulture && !_ForceReload)
                {
                    LanguageChanged();
                }
            }
            // Syncing afterwards makes each culture change raise the event once. A second call
            // without a new change finds both names equal.
            _Variables.static_Culture = _Variables.static_currentCulture;
        }
        /// <summary>
        /// Follows the same steps as the parameterless overload but scans the given folder. The
        /// loaded flag and data set are shared, so whichever overload runs first decides the files
        /// unless a reload is forced.
        /// </summary>
        public void LoadLanguageFiles(
            string _Path,
            bool _ForceReload
            )
        {
            if ((!_Variables.static_LanguageIsLoaded) ||
                _ForceReload)
            {
                //---[read user settings from windows registry]----------
                if (_clsSettings.GetSetting("string", "currentCulture", bradavel.foundation._Variables.static_RegKeySettings).ToString() != "")
                {
                    _Variables.static_currentCulture = _clsSettings.GetSetting("string", "currentCulture", bradavel.foundation._Variables.static_RegKeySettings).ToString();
                }
                _Variables.static_Culture = _Variables.static_currentCulture;

                if ((_Variables.static_DataSetLanguages.Tables.Count == 0) || _ForceReload)
                {
                    _Variables.static_DataSetLanguages.Tables.Clear();
                    _Variables.static_DataSetLanguages.Clear();

                    string[] filenames = Directory.GetFiles(_Path, _Variables.static_LanguageFilesPrefix + "*" + _Variables.static_LanguageFilesSuffix);
                    foreach (string filename in filenames)
                    {
                        FileInfo fileinfo = new FileInfo(filename);
                        String tableName = fileinfo.Name;
                        if (_Variables.static_LanguageFilesPrefix != "") tableName = tableName.Replace(_Variables.static_LanguageFilesPrefix, "");
                        if (_Variables.static_LanguageFilesSuffix != "") tableName = tableName.Replace(_Variables.static_LanguageFilesSuffix, "");
                        tableName = tableName.Replace(".xml", "");

                        DataSet dataset = new DataSet("[" + tableName + "]");
                        dataset.ReadXml(filename);
                        _Variables.static_DataSetLanguages.Merge(dataset);
                    }
                }

                _Variables.static_LanguageIsLoaded = true;
            }

            //---[language setting has changed]---
            if (LanguageChanged != null)
            {
                if (_Variables.static_Culture != _Variables.static_currentCulture && !_ForceReload)
                {
                    LanguageChanged();
                }
            }
            _Variables.static_Culture = _Variables.static_currentCulture;
        }

        /// <summary>
        /// Returns the text for a key from the table named by the namespace, trying the current
        /// culture first and the default culture second. If neither has text, it returns the
        /// original text, or its machine translation when that option is on. An empty original text
        /// with no match yields an empty string.
        /// </summary>
        public string GetText(
            string _Key,
            string _Namespace,
            string _OriginalText
            )
        {
            //---[read from variables]-------------------------------
            string value = "";
            // Doubling single quotes keeps the key inside the filter's quoted literal, so it's
            // becomes it''s. A null key concatenates as empty and matches rows with an empty Key.
            string key = EscapeFilterValue(_Key);

            if (_Variables.static_DataSetLanguages.Tables.Count != 0)
            {
                //---[read from local language files]-------       
                DataView dataview = new DataView(_Variables.static_DataSetLanguages.Tables[_Namespace]);
                // Each namespace table is expected to have CultureInfo, Key and Text columns.
                dataview.RowFilter = "CultureInfo = '" + _Variables.static_currentCulture + "'";
                dataview.RowFilter += " AND Key = '" + key + "'";

                // When several rows match, the loop keeps the last row's text.
                foreach (DataRowView datarowview in dataview)
                {
                    value = datarowview["Text"].ToString();
                }
                // An empty Text counts as missing, so the lookup falls through to the
                // default-culture rows.
                if (value == "")
                {
                    dataview = new DataView(_Variables.static_DataSetLanguages.Tables[_Namespace]);
                    dataview.RowFilter = "CultureInfo = '" + _Variables.static_LanguageDefaultCultureText + "'";
                    dataview.RowFilter += " AND Key = '" + key + "'";

                    foreach (DataRowView datarowview in dataview)
                    {
                        value = datarowview["Text"].ToString();
                    }
                }
            }
            else
            {
                // No tables exist yet, so the files are loaded once from the startup folder before
                // the same two-step lookup.
                LoadLanguageFiles(false);
                //---[read from local language files]-----------
                DataView dataview = new DataView(_Variables.static_DataSetLanguages.Tables[_Namespace]);
                dataview.RowFilter = "CultureInfo = '" + _Variables.static_currentCulture + "'";
                dataview.RowFilter += " AND Key = '" + key + "'";

                foreach (DataRowView datarowview in dataview)
                {
                    value = datarowview["Text"].ToString();
                }
                if (value == "")
                {
                    dataview = new DataView(_Variables.static_DataSetLanguages.Tables[_Namespace]);
                    dataview.RowFilter = "CultureInfo = '" + _Variables.static_LanguageDefaultCultureText + "'";
                    dataview.RowFilter += " AND Key = '" + key + "'";

                    foreach (DataRowView datarowview in dataview)
                    {
                        value = datarowview["Text"].ToString();
                    }
                }
            }
            // The text is still empty after both cultures were tried, so the fallback is chosen
            // here.
            if (value == "")
            {
                if (_OriginalText != "")
                {
                    if (_Variables.static_UseGoogleTranslate)
                    {
                        // The original text is translated as en-US into the current culture.
                        value = _clsGoogle.Translate(_OriginalText, "en-US", _Variables.static_currentCulture);
                        // An empty translation result falls back to the original text.
                        if (value == "")
                        {
                            return _OriginalText;
                        }
                        else
                        {
                            return value;
                        }
                    }
                    else
                    {
                        return _OriginalText;
                    }
                }
                else
                {
                    return value;
                }
            }
            else
            {
                return value;
            }
        }

        private static string EscapeFilterValue(
            string _Value
            )
        {
            // Returns null for null input rather than throwing.
            if (_Value == null) return null;
            return _Value.Replace("'", "''");
        }

        #endregion Methods

        #region Fields

        //---[Settings]-----------------------------------------
        private bradavel.foundation.settings.clsSettings _clsSettings = new bradavel.foundation.settings.clsSettings();
        /// <summary>
        /// Created per instance. GetText uses it only when static_UseGoogleTranslate is set.
        /// </summary>
        private bradavel.languages.foundation.translate.clsGoogle _clsGoogle = new bradavel.languages.foundation.translate.clsGoogle();

        #endregion Fields 
    }
}
