/*
 * Holds public static, non-readonly settings that any code can read or reassign: a namespace
 * string and an executable path.
 */
namespace bradavel.reporting.foundation
{
    public class _Variables
    {
        #region " CTOR "

        /// <summary>
        /// Class constructor
        /// </summary> 
        public _Variables()
        {
        }

        #endregion
        
        public static string static_LanguageNamespace = "bradavel.reporting";
        /// <summary>
        /// Absolute path fixed under Program Files (x86), so it only resolves where Report Builder
        /// 3.0 is installed there.
        /// </summary>
        public static string static_ReportBuilder30_PathFile = @"C:\Program Files (x86)\Microsoft SQL Server\Report Builder 3.0\MSReportBuilder.exe";
    }
}
