/*
 * Lists the non-admin users on each side of a group's membership: users assigned to a given group,
 * and users not assigned to it, each as (ID, user name) pairs. Both methods build SQL text against
 * the users table, filter it with a subquery on the group-user assignment table, and run it
 * through the data object passed to the constructor. They differ only in IN versus NOT IN.
 */
using System;
using System.Collections.Generic;
using System.Data;

namespace briraRo.data.user
{
    public class clsUsers
    {
        #region Module Variables ...

        /// <summary>
        /// Data access object supplied by the caller. Both query methods run their SQL through it,
        /// so it must be set, as the constructor does, before either is called.
        /// </summary>
        private bradavel.data.clsData
            private_clsData;

        private bradavel.languages.foundation.clsLanguages
            private_clsLanguages = new bradavel.languages.foundation.clsLanguages();

        #endregion

        #region Constructor / Destructor / Init ...

        public clsUsers(bradavel.data.clsData _clsData)
        {
            private_clsData = _clsData;

            Initialize(true);
        }

        #endregion

        #region Functions / Procedures ...

        // Get users inbound ...
        public List<KeyValuePair<int, string>> GetUsersInbound(int _GroupID)
        {
            string SQL
                = "";

            List<KeyValuePair<int, string>> ResultList
                = new List<KeyValuePair<int, string>>();

            SQL
                = " SELECT DISTINCT [ID], [User] " + Environment.NewLine;

            // Brackets are stripped from each configured name before it is wrapped in new ones, so
            // a setting stored as "[dbo]" or as "dbo" yields the same [dbo] part. The database
            // name comes from _Variables, while the users schema and table come from
            // bradavel.users.data._Variables.
            SQL
                = SQL
                    + "FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" + bradavel.users.data._Variables.static_Schema.Replace("[", "").Replace("]", "") + "].[" + bradavel.users.data._Variables.static_table_Users.Replace("[", "").Replace("]", "") + "] " + Environment.NewLine;

            SQL
                = SQL
                    + "WHERE [ID] IN (SELECT [FK_User] " + Environment.NewLine;

            SQL
                = SQL
                    + "               FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_table_AssignGroupsUsers.Replace("[", "").Replace("]", "") + "] " + Environment.NewLine;

            // The group ID is an int written out as text, so group 5 gives WHERE [FK_Group] = 5).
            // A user with an assignment row for that group appears in this result.
            SQL
                = SQL
                    + "\t\t          WHERE [FK_Group] = " + _GroupID.ToString() + ") " + Environment.NewLine;

            // Under standard SQL NULL comparison, a row whose IsAdmin is NULL also fails this
            // test, so only users with a non-null IsAdmin other than 1 are returned.
            SQL
                = SQL
                    + "AND   [IsAdmin] != 1 " + Environment.NewLine;

            // Column 0 is ID and column 1 is User, following the SELECT order. ID goes through its
            // string form into Convert.ToInt32. A query with no rows gives an empty list, not
            // null.
            foreach (DataRow rowUsers in private_clsData.GetDataTable(SQL).Rows)
            {
                // Add ...
                ResultList
                    .Add(
                        new KeyValuePair<int, string>(
                                Convert.ToInt32(rowUsers[0].ToString())
                                , rowUsers[1].ToString()
                            )
                        );
            }
            

            return ResultList;
        }

        
        // Get users outbound ...
        public List<KeyValuePair<int, string>> GetUsersOutbound(int _GroupID)
        {
            string SQL
                = "";

            List<KeyValuePair<int, string>> ResultList
                = new List<KeyValuePair<int, string>>();

            SQL
                = " SELECT DISTINCT [ID], [User] " + Environment.NewLine;

            SQL
                = SQL
                    + "FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" + bradavel.users.data._Variables.static_Schema.Replace("[", "").Replace("]", "") + "].[" + bradavel.users.data._Variables.static_table_Users.Replace("[", "").Replace("]", "") + "] " + Environment.NewLine;

            // This is the only difference from GetUsersInbound: here users with no assignment row
            // for the group are returned.
            SQL
                = SQL
                    + "WHERE [ID] NOT IN (SELECT [FK_User] " + Environment.NewLine;

            SQL
                = SQL
                    + "                   FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_table_AssignGroupsUsers.Replace("[", "").Replace("]", "") + "] " + Environment.NewLine;

            SQL
                = SQL
                    + "\t\t              WHERE [FK_Group] = " + _GroupID.ToString() + ") " + Environment.NewLine;

            SQL
                = SQL
                    + "AND   [IsAdmin] != 1 " + Environment.NewLine;

            foreach (DataRow rowUsers in private_clsData.GetDataTable(SQL).Rows)
            {
                // Add ...
                ResultList
                    .Add(
                        new KeyValuePair<int, string>(
                                Convert.ToInt32(rowUsers[0].ToString())
                                , rowUsers[1].ToString()
                            )
                        );
            }

            return ResultList;
        }


        // Initialize ...
        public void Initialize(bool _ForceReload)
        {
            
        }
        #endregion
    }
}
