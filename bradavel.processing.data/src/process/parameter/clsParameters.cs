/*
 * Stub with a parameterless constructor and no other members.
 */
namespace bradavel.processing.data.process.parameter
{
    public class clsParameters
    {
        public clsParameters() { }
    }
}
