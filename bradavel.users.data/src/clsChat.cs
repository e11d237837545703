/*
 * Reads and writes one-to-one chat messages stored in a chat table that is joined to a users
 * table, and reports them to subscribers through the MessageArrived event. Start records the local
 * and remote user IDs and replays the ten newest messages between them. It marks those received by
 * the local user as read, then hands ThreadInterval and input_Interval to a new clsThreading
 * instance. ThreadInterval reports unread messages addressed to the local user and marks each one
 * read, so it relies on the IDs that Start stored. WriteMessage inserts a message and reads the
 * stored row back, and UnreadMessage looks up one sender with unread messages.
 */
using System;
using System.Data.SqlClient;
using System.Data.Sql;
using System.Data;
using bradavel.languages.foundation;
using bradavel.data;
using bradavel.foundation;
using bradavel.foundation.threading;
using bradavel.users.data.entities;
using bradavel.foundation.datetime;
using bradavel.users.foundation;

namespace bradavel.users.data
{
    public class clsChat
    {

        private clsData private_clsData = null;
        private clsThreading private_clsThreading = null;

        /// <summary>
        /// Both IDs are set by Start and read by every later query in this class.
        /// </summary>
        private int private_LocalUserID  = 0;
        private int private_RemoteUserID = 0;

        /// <summary>
        /// Guards ThreadInterval so that a call arriving while an earlier one is still running
        /// returns at once; private_ThreadIntervalLock makes the check and the set one step.
        /// </summary>
        private bool private_ThreadIntervalRunning = false;
        private readonly object private_ThreadIntervalLock = new object();

        /// <summary>
        /// _MessageType is "RemoteUser" for messages the local user received and "LocalUser" for
        /// ones it sent; _OldMessage is true for history replayed by Start and false for messages
        /// found by ThreadInterval.
        /// </summary>
        public delegate void clsChat_MessageArrived_EventHandler(string _MessageType, int _UserLocalID, string _UserLocal, int _UserRemoteID, string _UserRemote, int _MessageID, string _Message, bool _OldMessage, DateTime _Created);

        public event clsChat_MessageArrived_EventHandler MessageArrived;

        /// <summary>
        /// This value is only read when Start builds the clsThreading instance, so a change applies
        /// from the next Start.
        /// </summary>
        public int input_Interval = 2000;

        public clsChat(clsData _clsData)
        {
            this.private_clsData = _clsData;
        }

        public void Start(int _LocalUserID, int _RemoteUserID)
        {
            string private_cmd = "";

            this.private_LocalUserID  = _LocalUserID;
            this.private_RemoteUserID = _RemoteUserID;

            // Flags any instance from an earlier Start before a new one replaces it.
            if (this.private_clsThreading != null) { this.private_clsThreading.input_StopThread = true; }

            // User chat
            // ***************************************************

                    private_cmd  = "SELECT * ";
                    // The inner query takes the newest ten rows by Created; the outer ORDER BY
                    // re-sorts them oldest first. For local 5 and remote 9, rows with TO=5/FROM=9
                    // or FROM=5/TO=9 qualify.
                    private_cmd += "FROM (SELECT TOP 10 c.*, ";
                    private_cmd += "                    u_to.[User] AS [UserTO], ";
                    private_cmd += "                    u_from.[User] AS [UserFROM] ";
                    private_cmd += "      FROM " + this.private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Chat + " c ";
                    private_cmd += "      INNER JOIN " + this.private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Users + " u_to ";
                    private_cmd += "      ON c.[FK_UserTO] = u_to.[ID] ";
                    private_cmd += "      INNER JOIN " + this.private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Users + " u_from ";
                    private_cmd += "      ON c.[FK_UserFROM] = u_from.[ID] ";
                    private_cmd += "      WHERE (c.[FK_UserTO]   = " + this.private_LocalUserID.ToString() + " AND c.[FK_UserFROM] = " + this.private_RemoteUserID.ToString() + ") ";
                    private_cmd += "      OR    (c.[FK_UserFROM] = " + this.private_LocalUserID.ToString() + " AND c.[FK_UserTO]   = " + this.private_RemoteUserID.ToString() + ") ";
                    private_cmd += "      ORDER BY c.[Created] DESC) query ";
                    private_cmd += "ORDER BY [Created] ASC ";

                    foreach (DataRow private_row in this.private_clsData.GetDataTable(private_cmd).Rows)
                    {
                        // Both sides are compared as strings, so an FK_UserTO of 5 matches a local
                        // ID of 5.
                        if(private_row["FK_UserTO"].ToString() == this.private_LocalUserID.ToString())
                        {
                            // For a received message the TO columns fill the local arguments.
                            // Marking it read right away keeps ThreadInterval from reporting it a
                            // second time.
                            this.MessageArrived("RemoteUser", Convert.ToInt32(private_row["FK_UserTO"].ToString()), private_row["UserTO"].ToString(), Convert.ToInt32(private_row["FK_UserFROM"].ToString()), private_row["UserFROM"].ToString(), Convert.ToInt32(private_row["ID"].ToString()), private_row["Text"].ToString(), true, Convert.ToDateTime(private_row["Created"].ToString()));
                            this.SetMessageRead(Convert.ToInt32(private_row["ID"].ToString()));
                        }
                        else
                        {
                            // For a sent message the FROM columns fill the local arguments, and
                            // the read flag is left unchanged.
                            this.MessageArrived("LocalUser", Convert.ToInt32(private_row["FK_UserFROM"].ToString()), private_row["UserFROM"].ToString(), Convert.ToInt32(private_row["FK_UserTO"].ToString()), private_row["UserTO"].ToString(), Convert.ToInt32(private_row["ID"].ToString()), private_row["Text"].ToString(), true, Convert.ToDateTime(private_row["Created"].ToString()));
                        }
                    }

            // Create thread
            // ***************************************************

                    this.private_clsThreading = new clsThreading(true, this.input_Interval, this.ThreadInterval);

        }

        public void End()
        {
            if (this.private_clsThreading != null)
            {
                // Dropping the reference lets a later Start or End see that no instance is active.
                this.private_clsThreading.input_StopThread = true;
                this.private_clsThreading = null;
            }
        }

        private void ThreadInterval()
        {
            lock (this.private_ThreadIntervalLock)
            {
                if (private_ThreadIntervalRunning) { return; }

                private_ThreadIntervalRunning  = true;
            }

            try
            {

            string private_cmd = "";

            // With no subscriber the query is skipped, so unread rows stay unread for a later
            // pass.
            if (this.MessageArrived != null)
            {

                private_cmd  =  " SELECT c.*, ";
                private_cmd += "       u_to.[User] AS [UserTO], ";
                private_cmd += "       u_from.[User] AS [UserFROM] ";
                private_cmd += "FROM " + this.private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Chat + " c ";
                private_cmd += "INNER JOIN " + this.private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Users + " u_to ";
                private_cmd += "ON c.[FK_UserTO] = u_to.[ID] ";
                private_cmd += "INNER JOIN " + this.private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Users + " u_from ";
                private_cmd += "ON c.[FK_UserFROM] = u_from.[ID] ";
                // Only the recipient is filtered, so unread messages from any sender to the local
                // user are reported, not just those from the remote user.
                private_cmd += "WHERE c.[FK_UserTO] = " + this.private_LocalUserID.ToString() + " ";
                private_cmd += "AND   c.[Read]      = 0 ";

                foreach (DataRow private_row in this.private_clsData.GetDataTable(private_cmd).Rows)
                {
                    this.MessageArrived("RemoteUser", Convert.ToInt32(private_row["FK_UserTO"].ToString()), private_row["UserTO"].ToString(), Convert.ToInt32(private_row["FK_UserFROM"].ToString()), private_row["UserFROM"].ToString(), Convert.ToInt32(private_row["ID"].ToString()), private_row["Text"].ToString(), false, Convert.ToDateTime(private_row["Created"].ToString()));
                    this.SetMessageRead(Convert.ToInt32(private_row["ID"].ToString()));
                }

            }

            }
            finally
            {
                // Resetting in finally means an exception from the query or from a subscriber
                // cannot leave the guard set and block every later pass.
                private_ThreadIntervalRunning = false;
            }

        }

        private void SetMessageRead(int _MessageID)
        {
            string private_cmd = "";

            private_cmd  = " UPDATE " + this.private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Chat + " ";
            private_cmd += "SET [Read] = 1 ";
            // Updates one row by its ID; with no matching row nothing changes.
            private_cmd += "WHERE [ID] = " + _MessageID.ToString() + " ";

            this.private_clsData.ExecuteQuery(private_cmd);
        }

        public DataTable WriteMessage(int _UserID_TO, int _UserID_FROM, string _Message, int _Read)
        {
            string private_cmd = "";

            private_cmd  = " INSERT INTO " + this.private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Chat + " ([FK_UserTO], [FK_UserFROM], [Text], [Read], [Created]) ";
            private_cmd += "SELECT " + _UserID_TO.ToString() + ", ";
            private_cmd += "       " + _UserID_FROM.ToString() + ", ";
            // A null message is stored as empty text, and single quotes are doubled, so it's
            // becomes 'it''s' inside the SQL literal.
            private_cmd += "       '" + (_Message ?? "").Replace("'", "''") + "', ";
            private_cmd += "       " + _Read.ToString() + ", ";
            // Created takes the local time, formatted for SQL by clsDateTime.GetSQLDateTime.
            private_cmd += "       '" + new clsDateTime().GetSQLDateTime(DateTime.Now) + "' ";
            private_cmd += "SELECT c.*, ";
            private_cmd += "       u_to.[User] AS [UserTO], ";
            private_cmd += "       u_from.[User] AS [UserFROM] ";
            private_cmd += "FROM " + this.private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Chat + " c ";
            private_cmd += "INNER JOIN " + this.private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Users + " u_to ";
            private_cmd += "ON c.[FK_UserTO] = u_to.[ID] ";
            private_cmd += "INNER JOIN " + this.private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Users + " u_from ";
            private_cmd += "ON c.[FK_UserFROM] = u_from.[ID] ";
            // @@IDENTITY is the last identity value made in the session, so this SELECT in the
            // same batch reads back the row just inserted, along with both user names.
            private_cmd += "WHERE c.[ID] = @@IDENTITY ";

            return this.private_clsData.GetDataTable(private_cmd);
        }

        public int UnreadMessage(int _UserID_TO)
        {
            string private_cmd = "";

            // TOP 1 with no ORDER BY leaves it to SQL Server which unread row, and so which
            // sender, is returned.
            private_cmd  =  " SELECT TOP 1 [FK_UserFROM] ";
            private_cmd += "FROM " + this.private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Chat + " ";
            private_cmd += "WHERE [FK_UserTO] = " + _UserID_TO.ToString() + " ";
            private_cmd += "AND   [Read]      = 0 ";

            foreach (DataRow private_row in this.private_clsData.GetDataTable(private_cmd).Rows)
            {
                return Convert.ToInt32(private_row["FK_UserFROM"].ToString());
            }

            // Zero means no unread message was found for this recipient.
            return 0;
        }

    }

}
