/*
 * Declares two plug-in contracts that extend the foundation plug-in interfaces with write-only
 * inputs: a connection type, a clsData instance and a database name. The service variant also
 * extends clsPlugInInterfaceService. Since these properties have only setters, a host can pass the
 * values to a plug-in but cannot read them back through the interface.
 */
using System;

namespace bradavel.data.interfaces
{
    #region interface clsPlugInInterfaceBaseData --------------------------------------------
    public interface clsPlugInInterfaceBaseData : bradavel.foundation.interfaces.clsPlugInInterfaceBase
    {
        enums.clsEnums.ConnectionTypes input_ConnectionType { set; }
        clsData input_clsData { set;}
        String input_PlugInDatabase { set; }
    }
    #endregion interface clsPlugInInterfaceBaseData

    #region interface clsPlugInInterfaceDataService -----------------------------------------
    public interface clsPlugInInterfaceServiceData : bradavel.foundation.interfaces.clsPlugInInterfaceService,bradavel.foundation.interfaces.clsPlugInInterfaceBase
    {
        enums.clsEnums.ConnectionTypes input_ConnectionType { set; }
        clsData input_clsData { set; }
        String input_PlugInDatabase { set; }
    }
    #endregion interface clsPlugInInterfaceDataService

}
