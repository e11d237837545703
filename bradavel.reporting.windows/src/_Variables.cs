namespace bradavel.reporting.windows
{
    /// <summary> A variables. </summary>
    public class _Variables
    {
        /// <summary> The static layout namespace. </summary>
        public static string static_LayoutNamespace = "bradavel.reporting";

    }
}
