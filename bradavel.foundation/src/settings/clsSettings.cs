using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using Microsoft.Win32;

namespace bradavel.foundation.settings
{
    /// <summary>
    /// Settings of the program and of the user.
    /// The user's settings are saved in the registry below HKEY_CURRENT_USER\Software under the key
    /// path a call names (default _Variables.static_RegKeySettings), one string value per setting;
    /// lists are subkeys of _Variables.static_RegKeySettingsLists with one value per entry.
    /// The program's settings are read from an XML file with rows like
    /// &lt;appSettings key="Name" value="briraRo" /&gt; in the table the call names.
    /// </summary>
    public class clsSettings
    {
        private string private_ConfigPathFile = "";

        private const string private_SettingsTable = "appSettings";

        public clsSettings()
        {
        }

        /// <summary>
        /// Settings read from the given XML file (GetSetting without a key path).
        /// </summary>
        public clsSettings(string _ConfigPathFile)
        {
            private_ConfigPathFile = _ConfigPathFile;
        }

        #region GetSetting

        /// <summary>
        /// The value of a setting, "" when it is not saved. _Type names what the caller converts the
        /// value to ("string", "int"); the value itself is kept as text.
        /// </summary>
        public object GetSetting(string _Type, string _Key)
        {
            return GetSetting(_Type, _Key, false);
        }

        /// <summary>
        /// As GetSetting(_Type, _Key); with _IsEncrypted the saved value is decrypted with
        /// _Variables.static_GlobalPassword.
        /// </summary>
        public object GetSetting(string _Type, string _Key, bool _IsEncrypted)
        {
            if (private_ConfigPathFile != "")
            {
                return GetSetting(_Type, _Key, _IsEncrypted, private_ConfigPathFile, private_SettingsTable);
            }

            return Decrypt(GetRegistryValue(_Variables.static_RegKeySettings, _Key), _IsEncrypted);
        }

        /// <summary>
        /// The value of a setting saved under the registry key path _RegKey.
        /// </summary>
        public object GetSetting(string _Type, string _Key, string _RegKey)
        {
            return GetRegistryValue(_RegKey, _Key);
        }

        /// <summary>
        /// The value of the key _Key in the table _Table of the XML file _ConfigPathFile, "" when the
        /// file, the table or the key is missing.
        /// </summary>
        public object GetSetting(string _Type, string _Key, bool _IsEncrypted, string _ConfigPathFile, string _Table)
        {
            if (!File.Exists(_ConfigPathFile))
            {
                return "";
            }

            DataSet _DataSet = new DataSet();
            _DataSet.ReadXml(_ConfigPathFile);

            if (!_DataSet.Tables.Contains(_Table) || !_DataSet.Tables[_Table].Columns.Contains("key") || !_DataSet.Tables[_Table].Columns.Contains("value"))
            {
                return "";
            }

            foreach (DataRow _DataRow in _DataSet.Tables[_Table].Rows)
            {
                if (_DataRow["key"].ToString() == _Key)
                {
                    return Decrypt(_DataRow["value"].ToString(), _IsEncrypted);
                }
            }

            return "";
        }

        #endregion

        #region SetSetting

        public void SetSetting(string _Type, string _Key, string _Value)
        {
            SetSetting(_Type, _Key, _Value, _Variables.static_RegKeySettings);
        }

        public void SetSetting(string _Type, string _Key, string _Value, string _RegKey)
        {
            using (RegistryKey _RegistryKey = Registry.CurrentUser.CreateSubKey("Software\\" + _RegKey))
            {
                _RegistryKey.SetValue(_Key, _Value == null ? "" : _Value, RegistryValueKind.String);
            }
        }

        #endregion

        #region Lists

        /// <summary>
        /// The entries of a saved list, in the order they were added.
        /// </summary>
        public List<string> GetSettingList(string _List)
        {
            List<string> _Entries = new List<string>();

            using (RegistryKey _RegistryKey = Registry.CurrentUser.OpenSubKey("Software\\" + _Variables.static_RegKeySettingsLists + "\\" + _List))
            {
                if (_RegistryKey == null)
                {
                    return _Entries;
                }

                foreach (string _ValueName in _RegistryKey.GetValueNames())
                {
                    _Entries.Add(_RegistryKey.GetValue(_ValueName, "").ToString());
                }
            }

            return _Entries;
        }

        /// <summary>
        /// Adds _Value to a saved list unless it is empty or already in it.
        /// </summary>
        public void SetSettingList(string _List, string _Value)
        {
            if (_Value == null || _Value == "" || GetSettingList(_List).Contains(_Value))
            {
                return;
            }

            using (RegistryKey _RegistryKey = Registry.CurrentUser.CreateSubKey("Software\\" + _Variables.static_RegKeySettingsLists + "\\" + _List))
            {
                _RegistryKey.SetValue(_RegistryKey.ValueCount.ToString(), _Value, RegistryValueKind.String);
            }
        }

        #endregion

        private string GetRegistryValue(string _RegKey, string _Key)
        {
            using (RegistryKey _RegistryKey = Registry.CurrentUser.OpenSubKey("Software\\" + _RegKey))
            {
                if (_RegistryKey == null)
                {
                    return "";
                }

                object _Value = _RegistryKey.GetValue(_Key);
                return _Value == null ? "" : _Value.ToString();
            }
        }

        private string Decrypt(string _Value, bool _IsEncrypted)
        {
            if (!_IsEncrypted || _Value == "")
            {
                return _Value;
            }

            return new security.clsSecurity().DecryptString(_Value, _Variables.static_GlobalPassword);
        }
    }
}
