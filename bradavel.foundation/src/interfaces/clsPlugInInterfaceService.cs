namespace bradavel.foundation.interfaces
{
    /// <summary>
    /// Marks a plug-in that runs as a service (without a window of its own).
    /// </summary>
    public interface clsPlugInInterfaceService
    {
    }
}
