/*
 * Declares an empty class whose only member is a parameterless constructor.
 */
using bradavel.foundation;

namespace bradavel.data.oracle
{
    public class clsORACLE
    {
        public clsORACLE() { }
    }

}
