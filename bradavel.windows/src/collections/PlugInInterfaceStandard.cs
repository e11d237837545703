/*
 * Keeps plug-ins in a private List that grows only through Add and is read through the non-generic
 * IEnumerable, so foreach yields them in insertion order, typed as object.
 */
using System.Collections.Generic;
using System.Collections;
using bradavel.windows.interfaces;

namespace bradavel.windows.collections
{
    public class PlugInInterfaceStandard : IEnumerable
    {
        #region Constructor

        #endregion

        #region Methods

            List<clsPlugInInterfaceStandard> _PlugInInterfaceStandardList = new List<clsPlugInInterfaceStandard>();

            public void Add(clsPlugInInterfaceStandard pi)
            {
                // List does not reject duplicates or null, so both are stored as given.
                _PlugInInterfaceStandardList.Add(pi);
            }

            public IEnumerator GetEnumerator()
            {
                return _PlugInInterfaceStandardList.GetEnumerator();
            }

        #endregion
    }
}
