/*
 * Bare class exposing only a parameterless constructor, without any members.
 */
namespace bradavel.processing.data.process.parameter
{
    public class clsParameter
    {
        public clsParameter() { }
    }
}
