/*
 * Exposes SQL CLR helpers: SendPipe writes a message to the calling session only inside SQL
 * Server, and two read-access SQL functions return session IDs and GUIDs produced by
 * foundation._Generic. _Variables holds static connection and logging settings.
 */
using System;
using Microsoft.SqlServer.Server;

namespace bradavel.sql
{
    public class _Generic
    {
        public static void SendPipe(string _Message)
        {
            // Outside a SQL Server context the message is dropped silently, and Pipe is read only
            // once a context is confirmed.
            if (SqlContext.IsAvailable == true)
            {
                if (SqlContext.Pipe != null)
                {
                    SqlContext.Pipe.Send(_Message);
                }
            }
        }

        [SqlFunction(DataAccess = DataAccessKind.Read, SystemDataAccess = SystemDataAccessKind.Read)]
        public static string GetUniqueSessionID()
        {
            return foundation._Generic.GetUniqueSessionID();
        }

        [SqlFunction(DataAccess = DataAccessKind.Read, SystemDataAccess = SystemDataAccessKind.Read)]
        public static string GetGUID()
        {
            return foundation._Generic.GetGUID();
        }
    }

    public class _Variables
    {
        public _Variables()
        {
        }

        /// <summary>
        /// Context connection reuses the caller's own SQL Server connection.
        /// </summary>
        public static String static_SQLServerConnectionString = "context connection=true";
        public static bool static_WithLog = true;
    }
}
