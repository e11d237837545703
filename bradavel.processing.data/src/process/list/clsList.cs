/*
 * Empty class: only a parameterless constructor, no fields or methods.
 */
namespace bradavel.processing.data.process.list
{
    public class clsList
    {
        public clsList() { }
    }
}
