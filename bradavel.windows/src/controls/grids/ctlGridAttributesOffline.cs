/*
 * Attribute grid that adds no behaviour of its own to ctlGridAttributes.
 */
using bradavel.windows.controls.grids;

namespace bradavel.windows.controls.grids
{
    public class ctlGridAttributesOffline : ctlGridAttributes
    {
        public ctlGridAttributesOffline()
            : base()
        {
        }
    }
}
