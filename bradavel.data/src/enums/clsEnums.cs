/*
 * Enumerations for file layout, file access mode, file type and connection type, each member
 * labelled with readable text through Description or the custom StringValue attribute; StringValue
 * just stores the one string it is given.
 */
using System;
using System.ComponentModel;
using System.Resources;
using System.Data.Common;

namespace bradavel.data.enums
{
    /// <summary>
    /// Holds no state and only nests the enums, which callers reach as clsEnums.FileMode and so on.
    /// </summary>
    public class clsEnums
    {

        #region ENUM_FileDelimitedTypes
        public enum FileDelimitedTypes
        {
            [Description ("delimited file")]
            Delimited,
            [Description ("fixed lenght file")]
            Fixed,
        }

        #endregion ENUM_FileDelimitedTypes

        #region ENUM_FileModes
        /// <summary>
        /// Its labels sit on StringValue, not Description, so reading them means asking for the
        /// StringValue attribute type.
        /// </summary>
        public enum FileMode
        {
            [StringValue ("shared read")]
            SharedRead,
            [StringValue("Read Only")]
            ReadOnly,
            [StringValue("Exclusive")]
            Exclusive            
        }

        /// <summary>
        /// With no AttributeUsage, it may go on any target but only once per target.
        /// </summary>
        public class StringValue : System.Attribute
        {
            /// <summary>
            /// Set only in the constructor; a null argument is stored unchanged.
            /// </summary>
            private readonly string _value;

            public StringValue(string value)

            {

                _value = value;

            }



            public string Value

            {

                get { return _value; }

            }

        }
        #endregion ENUM_FileModes

        #region ENUM_FileTypes
        public enum FileTypes
        {
            [Description (".csv file")]
            CSV,
            [Description(".txt file")]
            TXT,
            [Description(".xls file")]
            XLS
        }
        #endregion ENUM_FileTypes

        #region ENUM_ConnectionTypes
        /// <summary>
        /// Order matters: values 0 to 9 must stay aligned with the service contract's
        /// clsEnumsConnectionTypes, so later values go after none.
        /// </summary>
        public enum ConnectionTypes
        {
            /// <summary>
            /// SQLServer is 0, as is MSSqlEmbedded, so turning 0 into a name may give either one,
            /// and MSSqlEmbedded has no Description.
            /// </summary>
            [Description("MS SQL Server")]
            SQLServer,
            [Description("SQL CE")]
            SQLCE,
            [Description("SQL Azure")]
            SQLAzure,
            [Description("MySQL")]
            MySQL,
            [Description("ORACLE")]
            ORACLE,
            [Description("webservices.example")]
            Webservice,
            [Description("Proxy.data")]
            ProxyData,
            [Description("XML File")]
            XMLFile,
            [Description("TCP/IP Connection")]
            TCPIP,
            /// <summary>
            /// By position, none is 9, the last aligned value.
            /// </summary>
            [Description("no connection")]
            none,
            /// <summary>
            /// Numbering continues past none: FileSystem is 10, INI 11 and OBDC 12.
            /// </summary>
            [Description("File System")]
            FileSystem,
            [Description("INI File")]
            INI,
            [Description("ODBC")]
            OBDC,
            // The SQL Server reached without a server name (context connection).
            MSSqlEmbedded = SQLServer

        }
        #endregion ENUM_ConnectionTypes
    }
}
