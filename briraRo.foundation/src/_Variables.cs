/*
 * Holds process-wide mutable static settings as public fields: config file names and paths, a
 * shared data object, display and table names, a date string, processor use and a language
 * namespace.
 */
using System.Resources;

using bradavel.data;

namespace briraRo.foundation
{    
    public class _Variables
    {

        public static string static_ConfigFile = "briraRo.xml";
        public static string static_ConfigPathFile = "";
        public static string static_ConfigPath = "";

        /// <summary>
        /// No initializer, so this is null until some caller assigns it.
        /// </summary>
        public static clsData static_clsData;

        public static string static_LogoColor = "";
        public static string static_SettingsTable = "appSettings";

  
        public static string static_ValidUntil = "2015-08-31";

        /// <summary>
        /// Kept as a string, so the text "ALL" can stand where a count might go.
        /// </summary>
        public static string static_LogicalProcessorsToUse = "ALL";
        public static string static_LanguageNamespace = "briraRo";

    }
}
