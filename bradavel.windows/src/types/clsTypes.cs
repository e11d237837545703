/*
 * Looks for the Windows Forms Form class among a type's ancestors, checking at most four base
 * levels. When Form is not found it falls back to the highest ancestor it reached, and a type with
 * no base type comes back unchanged.
 */
using System;
using System.Windows.Forms;

namespace bradavel.windows.types
{
    public class clsTypes
    {
        #region methods
        
            /// <summary>
            /// A class deriving directly from Form gives Form. Otherwise the last ancestor checked
            /// is returned: typeof(Control) walks Component, MarshalByRefObject and Object, where
            /// the chain ends, and gives Object. A null argument throws NullReferenceException.
            /// </summary>
            public Type GetFormBaseType(Type _Type)
            {
                if (_Type.BaseType != null)
                {
                    if (_Type.BaseType == typeof(Form))
                    {
                        return _Type.BaseType;
                    }
                    else
                    {
                        if (_Type.BaseType.BaseType != null)
                        {
                            if (_Type.BaseType.BaseType == typeof(Form))
                            {
                                return _Type.BaseType.BaseType;
                            }
                            else
                            {
                                if (_Type.BaseType.BaseType.BaseType != null)
                                {
                                    if (_Type.BaseType.BaseType.BaseType == typeof(Form))
                                    {
                                        return _Type.BaseType.BaseType.BaseType;
                                    }
                                    else
                                    {
                                        if (_Type.BaseType.BaseType.BaseType.BaseType != null)
                                        {
                                            if (_Type.BaseType.BaseType.BaseType.BaseType == typeof(Form))
                                            {
                                                return _Type.BaseType.BaseType.BaseType.BaseType;
                                            }
                                            else
                                            {
                                                // The search stops at the fourth ancestor: a type
                                                // whose Form ancestor is five or more levels up gets
                                                // this fourth ancestor instead.
                                                return _Type.BaseType.BaseType.BaseType.BaseType;
                                            }
                                        }
                                        else
                                        {
                                            return _Type.BaseType.BaseType.BaseType;
                                        }
                                    }
                                }
                                else
                                {
                                    return _Type.BaseType.BaseType;
                                }
                            }
                        }
                        else
                        {
                            return _Type.BaseType;
                        }
                    }
                }
                else
                {
                    // object and interfaces have no BaseType, so they are returned as given.
                    return _Type;
                }
            }

        #endregion
    }
}
