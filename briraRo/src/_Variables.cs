/*
 * Holds one shared static reference to the application's main form.
 */
using bradavel.windows.forms;
using bradavel.windows.forms.foundation;

namespace briraRo
{
	public class _Variables
	{
        public static frmMain static_frmMain;
    }
}
