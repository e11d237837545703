namespace bradavel.processing.foundation
{
	public class _Variables
	{
		public _Variables()
		{
		}

		public static string static_LanguageNamespace = "bradavel.processing";
	}
}
