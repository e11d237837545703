/*
 * Holds static settings and loaded data that every language-lookup instance shares: the name
 * pattern for language files, the merged data set of translations, the active culture names and
 * the load flags.
 */
using System.Data;
using System.Windows.Forms;

using System.Globalization;

using bradavel.foundation;

namespace bradavel.languages.foundation
{
	public class _Variables
	{
		#region Constructors

		public _Variables()
		{
		}

		#endregion Constructors

		#region Fields
        
		public static string static_LanguageFilesPrefix = "";
		public static string static_LanguageFilesSuffix = ".language.xml";

		public static System.Data.DataSet static_DataSetLanguages = new System.Data.DataSet();
		public static System.Data.DataSet static_DataSetCultureInfos = new System.Data.DataSet();
		public static System.Data.DataSet static_DataSetConditions = new System.Data.DataSet();

		/// <summary>
		/// Starts as the thread culture name, such as en-US. A non-empty saved setting replaces it
		/// when the language files load.
		/// </summary>
		public static string static_currentCulture = System.Globalization.CultureInfo.CurrentCulture.Name;
		public static string static_Culture = "";
		public static string static_LanguageNotFoundText = "unknown";
        /// <summary>
        /// Rows whose CultureInfo column has this value are the fallback texts.
        /// </summary>
        public static string static_LanguageDefaultCultureText = "default";

        public static bool static_LanguageIsLoaded = false;
        public static bool static_UseGoogleTranslate = false;
		#endregion Fields
	}
}
