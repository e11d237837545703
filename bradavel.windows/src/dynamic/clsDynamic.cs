using System;

namespace bradavel.windows.dynamic
{
	/// <summary>
	/// Loads forms from an assembly file by type name and either shows them or returns them.
	/// </summary>
	public class clsDynamic
    {

        /// <summary>
        /// The full type name is _Namespace + "." + _FormName. If the type is not found, GetType
        /// returns null and CreateInstance throws. The type needs a public parameterless
        /// constructor.
        /// </summary>
        public void ShowForm(string _PathFile,string _Namespace, string _FormName,bool _ShowDialog)
        {


            // Assembly.LoadFile loads from an exact path, and that assembly stays loaded for the
            // life of the application domain.
            System.Reflection.Assembly oAssembly = System.Reflection.Assembly.LoadFile(_PathFile);

            // Get the Type information.
            System.Type ofrmType = oAssembly.GetType(_Namespace + "." + _FormName);

            // Create an instance of the class
            Object obj = System.Activator.CreateInstance(ofrmType);

            // Cast the object into a Form.
            System.Windows.Forms.Form frm = obj as System.Windows.Forms.Form;

            // Displays the form
            if (frm != null)
            {
                // ShowDialog blocks until the form closes. Show returns immediately.
                if (_ShowDialog == true)
                {
                    frm.ShowDialog();
                }
                else
                {
                    frm.Show();   
                }
            }

        }


        /// <summary>
        /// If the created object is not a Form, nothing is shown and no error is raised.
        /// </summary>
        public void ShowForm(string _PathFile, string _Namespace, string _FormName, System.Windows.Forms.Form _MdiContainer)
        {


            System.Reflection.Assembly oAssembly = System.Reflection.Assembly.LoadFile(_PathFile);

            // Get the Type information.
            System.Type ofrmType = oAssembly.GetType(_Namespace + "." + _FormName);

            // Create an instance of the class
            Object obj = System.Activator.CreateInstance(ofrmType);

            // Cast the object into a Form.
            System.Windows.Forms.Form frm = obj as System.Windows.Forms.Form;

            // Displays the form
            if (frm != null)
            {
                // A null container shows the form as a top-level window instead of an MDI child.
                if (_MdiContainer != null)
                {
                    frm.MdiParent = _MdiContainer;
                }
                frm.Show();
            }

        }


        /// <summary>
        /// The Tag is set before the form is shown, so the form can read its parameter from its
        /// Load handler onward.
        /// </summary>
        public void ShowForm(string _PathFile, string _Namespace, string _FormName,object _TagParameter, System.Windows.Forms.Form _MdiContainer)
        {


            System.Reflection.Assembly oAssembly = System.Reflection.Assembly.LoadFile(_PathFile);

            // Get the Type information.
            System.Type ofrmType = oAssembly.GetType(_Namespace + "." + _FormName);

            // Create an instance of the class
            Object obj = System.Activator.CreateInstance(ofrmType);

            // Cast the object into a Form.
            System.Windows.Forms.Form frm = obj as System.Windows.Forms.Form;

            // Displays the form
            if (frm != null)
            {
                frm.Tag = _TagParameter;

                if (_MdiContainer != null)
                {
                    frm.MdiParent = _MdiContainer;
                }
                frm.Show();
            }

        }

        /// <summary>
        /// Returns the form without showing it. The result is null when the type does not derive
        /// from frmBase, so callers must check for null.
        /// </summary>
        public bradavel.windows.forms.foundation.frmBase GetBaseForm(string _PathFile, string _Namespace, string _FormName, object _TagParameter, System.Windows.Forms.Form _Parent)
        {
            System.Reflection.Assembly oAssembly = System.Reflection.Assembly.LoadFile(_PathFile);

            // Get the Type information.
            System.Type ofrmType = oAssembly.GetType(_Namespace + "." + _FormName);

            // Create an instance of the class
            Object obj = System.Activator.CreateInstance(ofrmType);

            // Cast the object into a Form.
            bradavel.windows.forms.foundation.frmBase frm = obj as bradavel.windows.forms.foundation.frmBase;

            // Displays the form
            if (frm != null)
            {
                frm.Tag = _TagParameter;

                if (_Parent != null)
                {
                    frm.input_Parent = _Parent;
                }

                return frm;
            }
            else
            {
                return null;
            }
        }



        /// <summary>
        /// This does the same as GetBaseForm, except the type must derive from frmStandard or the
        /// result is null.
        /// </summary>
        public bradavel.windows.forms.foundation.frmStandard GetStandardForm(string _PathFile, string _Namespace, string _FormName, object _TagParameter, System.Windows.Forms.Form _Parent)
        {
            System.Reflection.Assembly oAssembly = System.Reflection.Assembly.LoadFile(_PathFile);

            // Get the Type information.
            System.Type ofrmType = oAssembly.GetType(_Namespace + "." + _FormName);

            // Create an instance of the class
            Object obj = System.Activator.CreateInstance(ofrmType);

            // Cast the object into a Form.
            bradavel.windows.forms.foundation.frmStandard frm = obj as bradavel.windows.forms.foundation.frmStandard;

            // Displays the form
            if (frm != null)
            {
                frm.Tag = _TagParameter;

                if (_Parent != null)
                {
                    frm.input_Parent = _Parent;
                }

                return frm;
            }
            else
            {
                return null;
            }
        }

    }



}
