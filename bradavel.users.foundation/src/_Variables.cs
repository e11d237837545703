/*
 * Holds public static fields shared process-wide, so any assignment is seen by every reader.
 */
namespace bradavel.users.foundation
{
	public class _Variables
	{
        public static string static_LayoutLoginLogoFilename = "CompanyLogo.";
        public static string static_LanguageNamespace = "bradavel.users";
        public static bool static_ChatIsOpen = false;
	}
}
