/*
 * Two dimension choices, each tagged with a Description attribute naming itself.
 */
using System.ComponentModel;

namespace bradavel.misc.imaging
{
    public enum SizeType
    {
        [Description("Height")]
        Height,
        [Description("Width")]
        Width
    }
}
