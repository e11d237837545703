// Stand-in for Aspose.Cells.License (Aspose.Cells for .NET, a paid library). No licence is checked
// or needed here: like Aspose's evaluation mode, the workbook classes work without one. SetLicense
// only records what it was given; it reads no key and unlocks nothing.
using System.IO;

namespace Aspose.Cells
{
    public class License
    {
        // The file name given to SetLicense(string); null when a stream or nothing was given.
        private string licenseName;

        public void SetLicense(string licenseName)
        {
            this.licenseName = licenseName;
        }

        public void SetLicense(Stream stream)
        {
            licenseName = null;
        }
    }
}
