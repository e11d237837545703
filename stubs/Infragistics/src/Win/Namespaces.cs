// Stand-in for Infragistics namespaces that the code only imports (Shared, UltraWinToolbars, UltraWinDataSource): each keeps one type so the namespace exists.
namespace Infragistics.Shared
{
    internal static class NamespaceMarker { }
}

namespace Infragistics.Win.UltraWinToolbars
{
    internal static class NamespaceMarker { }
}

namespace Infragistics.Win.UltraWinDataSource
{
    internal static class NamespaceMarker { }
}
