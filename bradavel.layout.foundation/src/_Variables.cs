namespace bradavel.layout.foundation
{
	/// <summary>
	/// Shared static state for the layout layer: the loaded layout tables and the names of the
	/// layout and company files beside the executable.
	/// </summary>
	public class _Variables
	{
		#region Constructors

		public _Variables()
		{
		}

		#endregion Constructors

		#region Fields

		/// <summary>
		/// Layout files are named prefix + namespace + suffix, e.g. "bradavel.windows.layout.xml".
		/// </summary>
		public static string static_LayoutFilenamePrefix = "";
		public static string static_LayoutFilenameSuffix = ".layout.xml";

		/// <summary>
		/// End with a dot, so callers append only the file extension ("jpg" or "png").
		/// </summary>
		public static string static_LayoutCompanyLogoFilename = "CompanyLogo.";
		public static string static_LayoutCompanyBackgroundFilename = "CompanyBackground.";
		public static string static_LayoutCompanyIconFilename = "CompanyIcon.";

		/// <summary>
		/// One table per layout namespace, named after it; the view shows the table last asked for.
		/// </summary>
		public static System.Data.DataSet static_DataSetLayouts = new System.Data.DataSet();
		public static System.Data.DataView static_DataViewLayouts = new System.Data.DataView();

		#endregion Fields
	}
}
