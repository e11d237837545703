/*
 * Reads and writes user accounts and their detail values in the user schema through a clsData
 * supplied to the constructor. Each statement is assembled as a string from three-part names taken
 * from _Variables, with text values passed through SQLText. DeleteUser is the one method that
 * sends a parameter, and it does so by going to the SQL Server connection behind clsData.
 * CreateUser calls Exists first and inserts only a new name, then attaches details whose key
 * appears exactly once in DetailKeys. UpdateUser rewrites the user row and then inserts or updates
 * each detail using the same key check. Passwords are encrypted with clsSecurity and the global
 * password unless the caller flags them as already encrypted.
 */
using System;
using bradavel.data;
using System.Data;
using System.Collections.Generic;
using bradavel.foundation;
using bradavel.foundation.security;
using bradavel.foundation.convert;

namespace bradavel.users.data
{
    public class clsUsers
    {
        /// <summary>
        /// Shared by every method. The constructor stores it without a check, so a null here throws
        /// NullReferenceException on the first query.
        /// </summary>
        private clsData private_clsData;

        public clsUsers(clsData _clsData)
        {
            private_clsData = _clsData;
        }

        /// <summary>
        /// Doubles each single quote so the value fits inside a quoted SQL literal, e.g. it's
        /// becomes it''s. A null becomes an empty string, so a null name or description is stored
        /// as '' rather than NULL.
        /// </summary>
        private static string SQLText(string _Value)
        {
            if (_Value == null)
                return "";

            return _Value.Replace("'", "''");
        }

        /// <summary>
        /// Counts the rows whose [User] matches exactly and compares the text of the first cell
        /// with "0". Any other count, duplicates included, returns true.
        /// </summary>
        public bool Exists(string _User)
        {
            string sSQL = "";
            sSQL  = " SELECT count(*) AS [Count] ";
            sSQL += "FROM " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Users + " ";
            sSQL += "WHERE [User]   = '" + SQLText(_User) + "' ";

            if (private_clsData.GetValue(sSQL, 0, 0).ToString() == "0")
                return false;
            else
                return true;
        }

        /// <summary>
        /// Returns every user row with no filter or ordering. Password and Description are not
        /// selected, so callers that need them must query separately.
        /// </summary>
        public DataTable GetUsers()
        {
            string sSQL = "";
            sSQL  = " SELECT [ID], [User], [IsAdmin], [IsLocked], [isOnline] ";
            sSQL += "FROM " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Users + " ";

            return private_clsData.GetDataTable(sSQL, _Variables.static_table_Users, _Variables.static_Schema);
        }

        /// <summary>
        /// Sends all five DELETE statements as one batch in a single command. Details rows are
        /// matched on FK_Parent, because that column carries the user ID when CreateUser and
        /// UpdateUser write details.
        /// </summary>
        public void DeleteUser(int _UserID)
        {
            string sSQL = "";
            // Ends with a dot so each table name can be appended directly.
            string sTarget = private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + ".";

            // The user's own rows go first; the settings and permissions hang on the user in the data set of all users.
            foreach (string sTable in new string[] { _Variables.static_table_Settings, _Variables.static_table_Permissions, _Variables.static_table_AssignGroupsUsers })
            {
                sSQL += " DELETE FROM " + sTarget + sTable + " WHERE [FK_User] = @UserID ";
            }
            sSQL += " DELETE FROM " + sTarget + _Variables.static_table_Details + " WHERE [FK_Parent] = @UserID ";
            sSQL += " DELETE FROM " + sTarget + _Variables.static_table_Users + " WHERE [ID] = @UserID ";

            // clsData runs no query with parameters, so the ID goes as a parameter of the SQL Server provider's command.
            bradavel.data.sqlserver.clsSQLServer _clsSQLServer = (bradavel.data.sqlserver.clsSQLServer)private_clsData.return_ConnectionClass;
            // The cast above assumes clsData wraps the SQL Server provider; any other connection
            // class makes it throw InvalidCastException before anything is deleted.
            _clsSQLServer.ConnectionCreate();
            using (System.Data.SqlClient.SqlCommand _SqlCommand = new System.Data.SqlClient.SqlCommand(sSQL, _clsSQLServer.return_SqlConnection))
            {
                // The one parameter serves every statement in the batch, since all five refer to
                // @UserID.
                _SqlCommand.Parameters.AddWithValue("@UserID", _UserID);
                // Like the provider's own commands, it holds the provider while it runs on the shared connection.
                lock (_clsSQLServer) _SqlCommand.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// Returns null when the name already exists or when the returned identity is 0. The new
        /// row always starts unlocked. For example, details [("Phone","123"), ("Nope","x")] store
        /// Phone under the new ID if that key exists once, and skip Nope without error if it has no
        /// DetailKeys row.
        /// </summary>
        public clsUser CreateUser(string _User, bool _PasswordIsEncrypted, string _Password, bool _IsAdmin, string _Description, List<KeyValuePair<string, string>> _Details)
        {
            string      sSQL;
            int         iID;
            KeyValuePair<string, string> pair;

            if (!Exists(_User))
            {
                // The INSERT and SELECT @@IDENTITY go in one batch, so GetValue(sSQL, 0, 0) reads
                // the new row's ID from the first cell of the result.
                sSQL  = " INSERT INTO " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Users + " ([User], [Password], [IsAdmin], [IsLocked], [Description]) ";
                sSQL += "SELECT '" + SQLText(_User) + "', ";

                if (_PasswordIsEncrypted)
                    sSQL += "       '" + SQLText(_Password) + "', ";
                else
                    sSQL += "       '" + SQLText(new clsSecurity().EncryptString(_Password, bradavel.foundation._Variables.static_GlobalPassword)) + "', ";

                sSQL += "       " + new clsConvert().ToString(_IsAdmin) + ", ";
                // [IsLocked] is set to 0 for every new user; no parameter controls it.
                sSQL += "       0, ";
                sSQL += "       '" + SQLText(_Description) + "' ";
                sSQL += "SELECT @@IDENTITY AS [ID] ";

                iID = Convert.ToInt32(private_clsData.GetValue(sSQL, 0, 0).ToString());

                if (iID != 0)
                {
                    if (_Details != null)
                    {                    
                        foreach (KeyValuePair<string, string> val in _Details)
                        {
                            pair = val;

                            sSQL  = " SELECT count(*) ";
                            sSQL += "FROM " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_DetailKeys + " ";
                            sSQL += "WHERE [Key] = '" + SQLText(pair.Key) + "' ";

                            // Only a count of exactly 1 is accepted. Both zero and duplicate keys
                            // skip the pair, which keeps the scalar subquery that looks up [ID]
                            // for that key down to a single row.
                            if (private_clsData.GetValue(sSQL, 0, 0).ToString() == "1")
                            {
                                sSQL  = " INSERT INTO " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Details + " ([FK_Parent], [FK_DetailKey], [Value]) ";
                                sSQL += "SELECT " + iID.ToString() + ", ";
                                sSQL += "       (SELECT [ID] FROM " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_DetailKeys + " WHERE [Key] = '" + SQLText(pair.Key) + "'), ";
                                sSQL += "       '" + SQLText(pair.Value) + "' ";

                                private_clsData.ExecuteQuery(sSQL);
                            }
                        }
                    }

                    // The returned object is built from the user name rather than from iID.
                    return new clsUser(ref private_clsData, _User, false);
                }
                else
                    return null;
            }
            else
                return null;
        }

        /// <summary>
        /// A null _clsUser does nothing. [User] and [IsLocked] are never changed, while [Password]
        /// is always rewritten. A caller that wants to keep the current password must therefore
        /// pass its stored encrypted value with _PasswordIsEncrypted set to true. Details not in
        /// the list stay as they are; none are removed.
        /// </summary>
        public void UpdateUser(clsUser _clsUser, bool _PasswordIsEncrypted, string _Password, bool _IsAdmin, string _Description, List<KeyValuePair<string, string>> _Details)
        {
            string sSQL = "";
            KeyValuePair<string, string> pair;

            if (_clsUser != null)
            {
                sSQL  = " UPDATE " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Users + " ";
                sSQL += "SET [IsAdmin] = " + new clsConvert().ToString(_IsAdmin) + ", ";

                if (_PasswordIsEncrypted)
                    sSQL += " [Password] = '" + SQLText(_Password) + "', ";
                else
                    sSQL += " [Password] = '" + SQLText(new clsSecurity().EncryptString(_Password, bradavel.foundation._Variables.static_GlobalPassword)) + "', ";

                sSQL += " [Description] =  '" + SQLText(_Description) + "' ";
                sSQL += "WHERE [ID] = " + _clsUser.UserID.ToString() + " ";

                private_clsData.ExecuteQuery(sSQL);

                if (_Details != null)
                {
                    foreach (KeyValuePair<string, string> val in _Details)
                    {
                        pair = val;

                        sSQL  = " SELECT count(*) ";
                        sSQL += "FROM " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_DetailKeys + " ";
                        sSQL += "WHERE [Key] = '" + SQLText(pair.Key) + "' ";

                        // This is the same exactly-one key check as in CreateUser, so unknown or
                        // duplicated keys are skipped without error.
                        if (private_clsData.GetValue(sSQL, 0, 0).ToString() == "1")
                        {
                            sSQL  = " SELECT count(*) ";
                            sSQL += "FROM " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Details + " ";
                            sSQL += "WHERE [FK_Parent]    = " + _clsUser.UserID.ToString() + " ";
                            sSQL += "AND   [FK_DetailKey] = (SELECT [ID] ";
                            sSQL += "                        FROM " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_DetailKeys + " ";
                            sSQL += "                        WHERE [Key] = '" + SQLText(pair.Key) + "') ";

                            // Zero existing rows for this user and key means insert. Otherwise the
                            // UPDATE writes the new value to every matching row, so duplicates all
                            // end up with the same value.
                            if (private_clsData.GetValue(sSQL, 0, 0).ToString() == "0")
                            {
                                sSQL  = " INSERT INTO " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Details + " ([FK_Parent], [FK_DetailKey], [Value]) ";
                                sSQL += "SELECT " + _clsUser.UserID.ToString() + ", ";
                                sSQL += "       (SELECT [ID] FROM " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_DetailKeys + " WHERE [Key] = '" + SQLText(pair.Key) + "'), ";
                                sSQL += "       '" + SQLText(pair.Value) + "' ";

                                private_clsData.ExecuteQuery(sSQL);
                            }
                            else
                            {
                                sSQL  = " UPDATE " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Details + " ";
                                sSQL += "SET [Value] = '" + SQLText(pair.Value) + "' ";
                                sSQL += "WHERE [FK_Parent]    = " + _clsUser.UserID.ToString() + " ";
                                sSQL += "AND   [FK_DetailKey] = (SELECT [ID] ";
                                sSQL += "                        FROM " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_DetailKeys + " ";
                                sSQL += "                        WHERE [Key] = '" + SQLText(pair.Key) + "') ";

                                private_clsData.ExecuteQuery(sSQL);
                            }
                        }
                    }
                }
            }
        }
    }
}
