/*
 * Declares a nested enum of grid template kinds numbered 0 to 7. Each member carries a Description
 * attribute holding its own name in braces, which can be read back through the ComponentModel
 * description API.
 */
using System.ComponentModel;
using System.Windows.Forms;

namespace bradavel.windows.enums
{
	public class clsEnums
    {
        public enum GridTemplates
        {
            
            [DescriptionAttribute("{processing}")] processing = 0,
            [DescriptionAttribute("{path}")] path = 1,
            [DescriptionAttribute("{file}")] file = 2,
            [DescriptionAttribute("{pathfile}")] pathfile = 3,
            [DescriptionAttribute("{sql}")] sql = 4,
            [DescriptionAttribute("{text}")] text = 5,
            [DescriptionAttribute("{date}")] date = 6,
            [DescriptionAttribute("{time}")] time = 7,

        }


    }



}
