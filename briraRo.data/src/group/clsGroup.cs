/*
 * Declares an empty class with only a parameterless constructor.
 */
using bradavel.data;
using bradavel.data.settingstable;

using System.Drawing.Imaging;


namespace briraRo.data.group
{
    public class clsGroup
    {
        public clsGroup()
        {
        }
    }
}
