/*
 * Tells local from remote user messages; Description attributes give display text.
 */
using System.ComponentModel;

namespace bradavel.windows.controls
{
    public enum MessageType
    {
        [Description("Local User")]
        LocalUser,
        [Description("Remote User")]
        RemoteUser,
    }
}
