namespace bradavel.foundation.interfaces
{
    /// <summary>
    /// What the host tells every plug-in about where it was loaded from, and what it reads back
    /// before it shows the plug-in.
    /// </summary>
    public interface clsPlugInInterfaceBase
    {
        string input_ApplicationPath { set; }

        string input_PlugInPath { set; }

        string input_PlugInFileName { set; }

        string input_PlugInFileNamePath { set; }

        /// <summary>
        /// The full path of the plug-in file; it identifies the plug-in in the host.
        /// </summary>
        string input_PlugInKey { get; set; }

        string return_PlugInName { get; }

        /// <summary>
        /// A standalone plug-in works without a database connection.
        /// </summary>
        bool return_IsStandalone { get; }

        bool return_PlugInLoadInAppDomain { get; }
    }
}
