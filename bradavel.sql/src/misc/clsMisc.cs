/*
 * Declares a public class that has only an empty constructor.
 */
using Microsoft.SqlServer.Server;


namespace bradavel.sql.misc
{
    public class clsMisc
    {
        public clsMisc()
        {
        }
    }
}
