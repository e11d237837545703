/*
 * Declares an empty class whose only member is a parameterless constructor.
 */
using bradavel.foundation;

namespace bradavel.data.odbc
{
    public class clsODBC
    {
        public clsODBC() { }
    }

}
