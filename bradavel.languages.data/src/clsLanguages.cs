/*
 * Builds a fixed in-memory table of thirteen culture codes with numeric IDs and display names, and
 * exposes it through a DataView for binding or filtering. The table and its view are created once
 * in the constructor, and GetCultureInfos hands back that same view. Disposal follows the standard
 * pattern, with a flag so that repeated calls do nothing.
 */
using System;
using System.Data;
using System.ComponentModel;
using System.Runtime.InteropServices;

namespace bradavel.languages.data
{
    public class clsLanguages : IDisposable
    {
        [DllImport("Kernel32")]
        private static extern bool CloseHandle(IntPtr handle);
        private Component private_Component = new Component();
        private IntPtr private_IntPtrHandle;
        private bool private_Disposed = false;

        public DataTable return_DataTable_CultureInfos;
        public DataView return_DataView_CultureInfos;

        public clsLanguages()
        {
            try
            {
                // Fields are null when a new instance starts, so each clsLanguages object builds
                // its own table here.
                if (return_DataTable_CultureInfos == null)
                {
                    return_DataTable_CultureInfos = new DataTable();
                    // Column types are resolved by name: ID is Int32 and the other two are
                    // strings.
                    return_DataTable_CultureInfos.Columns.Add(new DataColumn("ID", Type.GetType("System.Int32")));
                    return_DataTable_CultureInfos.Columns.Add(new DataColumn("CultureInfo", Type.GetType("System.String")));
                    return_DataTable_CultureInfos.Columns.Add(new DataColumn("Description", Type.GetType("System.String")));
                    // Rows.Add fills values in column order: ID, culture code, then description.
                    return_DataTable_CultureInfos.Rows.Add(1, "de-CH", "Deutsch (Schweiz)");
                    return_DataTable_CultureInfos.Rows.Add(2, "it-CH", "Italienisch (Schweiz)");
                    return_DataTable_CultureInfos.Rows.Add(3, "fr-CH", "Französisch (Schweiz)");
                    return_DataTable_CultureInfos.Rows.Add(4, "de-DE", "Deutsch (Deutschland)");
                    return_DataTable_CultureInfos.Rows.Add(5, "de-LI", "Deutsch (Liechtenstein)");
                    return_DataTable_CultureInfos.Rows.Add(6, "de-AT", "Deutsch (Österreich)");
                    return_DataTable_CultureInfos.Rows.Add(7, "en-US", "English (US)");
                    return_DataTable_CultureInfos.Rows.Add(8, "en-GB", "English (England)");
                    return_DataTable_CultureInfos.Rows.Add(9, "it-IT", "Italienisch (Italien)");
                    return_DataTable_CultureInfos.Rows.Add(10, "fr-FR", "Französisch (Frankreich)");
                    return_DataTable_CultureInfos.Rows.Add(11, "es-ES", "Spanisch (Spanien)");
                    // Row 12 holds "default", which is not a standard culture tag, so code turning
                    // this column into a CultureInfo must handle it separately.
                    return_DataTable_CultureInfos.Rows.Add(12, "default", "Default");
                    return_DataTable_CultureInfos.Rows.Add(13, "nl-NL", "Dutch (Netherlands)");
                    // The view wraps the table without sorting or filtering, so later edits to the
                    // table show through it.
                    return_DataView_CultureInfos = new DataView(return_DataTable_CultureInfos);
                }
            }
            catch (Exception ex)
            {
                // Only the message and inner exception of the caught exception are passed on.
                throw new Exception(ex.Message, ex.InnerException);
            }
        }

        #region IDisposable Member

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// The managed Component is released only when called from Dispose(), while the handle is
        /// closed in both cases.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (!(this.private_Disposed))
            {
                if (disposing)
                {
                    this.private_Component.Dispose();
                }
                CloseHandle(this.private_IntPtrHandle);
                this.private_IntPtrHandle = IntPtr.Zero;
                this.private_Disposed = true;
            }
        }

        #endregion

        /// <summary>
        /// Returns the same view instance on every call.
        /// </summary>
        public DataView GetCultureInfos
        {
            get
            {
                return this.return_DataView_CultureInfos;
            }
        }
    }
}
