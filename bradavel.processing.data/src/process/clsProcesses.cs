/*
 * Placeholder class with just a parameterless constructor and no state.
 */
namespace bradavel.processing.data.process
{
    public class clsProcesses
    {
        public clsProcesses() { }
    }
}
