/*
 * Declares an empty internal class in the binary namespace.
 */
namespace bradavel.sql.binary
{
    class clsBinary
    {
    }
}
