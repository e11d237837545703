/*
 * Declares a grid subclass that adds nothing to its base grid.
 */
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;

namespace bradavel.windows.controls.grids
{
	public class ctlGridDetailsOffline : ctlGridDetails
	{
	    public ctlGridDetailsOffline()
		{
		}
	}
}
