using System;
using System.IO;

namespace bradavel.references.aspose
{
    /// <summary>
    /// Sets the licence of an Aspose product before it is used. The licence file is the
    /// Aspose.Total one kept in bradavel.resources (files.Aspose_Total).
    /// </summary>
    public class clsAspose
    {
        public static void SetLicense(String _Product)
        {
            if (_Product == "Aspose.Cells")
            {
                using (MemoryStream loLicenseStream = new MemoryStream(bradavel.resources.files.Aspose_Total))
                {
                    Aspose.Cells.License loLicense = new Aspose.Cells.License();
                    loLicense.SetLicense(loLicenseStream);
                }
            }
        }
    }
}
