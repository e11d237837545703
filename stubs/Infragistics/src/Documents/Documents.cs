// Stand-in for the Infragistics document namespaces: the report types that Infragistics.Documents.Reports.XPS names (a plain image and graphics surface, no renderer) and the Excel namespaces that code only imports.
namespace Infragistics.Documents.Reports.Graphics
{
    /// <summary>An image placed in a report document; the stand-in holds the picture only.</summary>
    public class Image
    {
        public Image(System.Drawing.Image picture) { Picture = picture; }

        public System.Drawing.Image Picture { get; private set; }
    }
}

namespace Infragistics.Documents.Reports.XPS
{
    /// <summary>The drawing surface of an XPS page; the stand-in renders nothing.</summary>
    public interface IXpsGraphics
    {
    }
}

namespace Infragistics.Documents.Excel
{
    /// <summary>Only imported by the code; keeps the namespace in the assembly.</summary>
    internal static class NamespaceMarker { }
}

namespace Infragistics.Excel
{
    /// <summary>Only imported by the code; keeps the namespace in the assembly.</summary>
    internal static class NamespaceMarker { }
}
