using System;
using System.Configuration;
using System.IO;
using System.Xml;

namespace bradavel.foundation.settings
{
    /// <summary>
    /// Changes the program's .config file (for example the address of a WCF endpoint).
    /// </summary>
    public class clsConfigSettings
    {
        public clsConfigSettings()
        {
        }

        /// <summary>
        /// Sets the attribute _Attribute of every element the XPath _XPath selects in the program's
        /// .config file to _Value and saves the file. Without a .config file there is nothing to set.
        /// </summary>
        public void SaveAttributeValue(string _XPath, string _Attribute, string _Value)
        {
            string _ConfigurationFile = AppDomain.CurrentDomain.SetupInformation.ConfigurationFile;

            if (_ConfigurationFile == null || !File.Exists(_ConfigurationFile))
            {
                return;
            }

            XmlDocument _XmlDocument = new XmlDocument();
            _XmlDocument.Load(_ConfigurationFile);

            foreach (XmlElement _XmlElement in _XmlDocument.SelectNodes(_XPath))
            {
                _XmlElement.SetAttribute(_Attribute, _Value);
            }

            _XmlDocument.Save(_ConfigurationFile);

            // The section holding the elements (the path without its last element) is read again at
            // its next use.
            string _Section = _XPath.Trim('/').Replace("//", "/");
            if (_Section.Contains("/"))
            {
                ConfigurationManager.RefreshSection(_Section.Substring(0, _Section.LastIndexOf('/')));
            }
        }
    }
}
