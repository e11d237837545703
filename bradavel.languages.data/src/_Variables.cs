/*
 * Holds shared settings: a count of thirteen cultures and the four column names under which the
 * culture, description, key and text of an entry are stored.
 */
namespace bradavel.languages.data
{
    public class _Variables
    {

        public _Variables() { }

        public static int static_CultureInfoCount = 13;


        public static string static_attribute_File_CultureInfo = "CultureInfo";
        public static string static_attribute_File_Description = "Description";
        public static string static_attribute_File_Key = "Key";
        public static string static_attribute_File_Text = "Text";
    }
}
