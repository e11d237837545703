/*
 * Inserts one load-trail row into a caller-named SQL Server table and returns the identity value
 * the insert generated. The row holds a process key, the caller's text and description, the
 * server's current time and the current login. The two clsData overloads cast the connection
 * object they carry to clsSQLServer and pass every other argument to the third overload, which
 * builds the statement and runs it.
 */
using System;

namespace bradavel.dwh.loadtrail
{
    public class clsLoadTrail
    {
        /// <summary>
        /// Behaves the same as the next overload; the ref parameter is never reassigned here.
        /// </summary>
        public int CreateLoadTrail(ref bradavel.data.clsData _clsData, string _Database, string _Schema, string _Table, int _ProcessID, string _LoadTrailText,
                                   string _LoadTrailDescription)
        {
            // The cast throws if the connection object is not a clsSQLServer.
            return CreateLoadTrail((bradavel.data.sqlserver.clsSQLServer)_clsData.return_ConnectionClass, _Database, _Schema, _Table, _ProcessID, _LoadTrailText,
                                   _LoadTrailDescription);
        }

        public int CreateLoadTrail(bradavel.data.clsData _clsData, string _Database, string _Schema, string _Table, int _ProcessID, string _LoadTrailText,
                                   string _LoadTrailDescription)
        {
            return CreateLoadTrail((bradavel.data.sqlserver.clsSQLServer)_clsData.return_ConnectionClass, _Database, _Schema, _Table, _ProcessID, _LoadTrailText,
                                   _LoadTrailDescription);
        }

        public int CreateLoadTrail(bradavel.data.sqlserver.clsSQLServer _clsSQLServer, string _Database, string _Schema, string _Table, int _ProcessID, string _LoadTrailText,
                                   string _LoadTrailDescription)
        {
            string sbSQL;
            int nID = 0;

            /* CREATE SQL STATEMENT */
            sbSQL = " INSERT INTO [" + _Database.Replace("[", "").Replace("]", "") + "].[" +
                    _Schema.Replace("[", "").Replace("]", "") + "].[" +
                    _Table.Replace("[", "").Replace("]", "") + "] ([FK_Process], ";

            sbSQL = sbSQL + "                                     [Text], ";
            sbSQL = sbSQL + "                                     [Description], ";
            sbSQL = sbSQL + "                                     [CreateDate], ";
            sbSQL = sbSQL + "                                     [CreateBy]) ";
            sbSQL = sbSQL + "SELECT " + _ProcessID.ToString() + ", ";
            // Quotes are doubled so text such as O'Neil is stored literally; a null text or
            // description throws on Replace.
            sbSQL = sbSQL + "       '" + _LoadTrailText.Replace("'", "''") + "', ";
            sbSQL = sbSQL + "       '" + _LoadTrailDescription.Replace("'", "''") + "', ";
            sbSQL = sbSQL + "       getdate(), ";
            sbSQL = sbSQL + "       SYSTEM_USER ";
            // The batch's second SELECT returns the identity value that the INSERT just produced.
            sbSQL = sbSQL + "SELECT @@IDENTITY AS [ID]";

            nID = 0;
            // The returned value is converted through its string form, so a result that is not
            // numeric throws instead of returning 0.
            nID = Convert.ToInt32(_clsSQLServer.GetValue(sbSQL, 0, 0).ToString());
            return nID;
        }
    }
}
