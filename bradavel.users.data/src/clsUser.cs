/*
 * Loads one user's account row from SQL tables, along with that user's settings, details,
 * permissions, types and group memberships, into DataTables and DataViews, and answers login,
 * permission and group checks from them. Each constructor records how the user is identified
 * (current Windows account, a given name, an ID, or a name plus password), calls LoadData, then
 * raises the static UserChanged event. Most getters read the single row of return_DataView_Users
 * and return a default when that view does not hold exactly one row. Several checks set a view's
 * RowFilter and leave it set. Write methods build SQL text against the same database and schema,
 * using UserID as the foreign key, and record login, logoff and context switches in the log table.
 */
#region USINGS
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.SqlClient;
using System.Globalization;
using System.Runtime.InteropServices;
using System.Security.Principal;
using bradavel.data;
using bradavel.data.convert;
using bradavel.data.enums;
using bradavel.foundation;
using bradavel.foundation.datetime;
using bradavel.foundation.security;
using bradavel.languages.foundation;
using bradavel.users.data.entities;
#endregion

namespace bradavel.users.data
{
    /// <summary>
    /// Dispose writes a logoff entry. It closes the connection only when this object created the
    /// clsData itself.
    /// </summary>
    public class clsUser : IDisposable
    {
        #region GLOBAL MEMBERS
        /// <summary>
        /// Passed to CloseHandle during Dispose(bool), then reset to IntPtr.Zero.
        /// </summary>
        private IntPtr private_IntPtrHandle;
		/// <summary>
		/// Either created by the first constructor or taken from the caller, in which case the
		/// caller's object is shared and not closed here.
		/// </summary>
		private clsData private_clsData;
        /// <summary>
        /// Login name used in LoadData's WHERE [User] clause while private_UserID is 0. LoadData
        /// replaces an empty value with clsData.GetUsername when that is not empty.
        /// </summary>
        private string private_User = "";
        /// <summary>
        /// A non-zero value makes LoadData select the user by [ID] instead of [User].
        /// </summary>
        private int private_UserID = 0;
        /// <summary>
        /// Kept in plain form. LoadData encrypts it with EncryptString and the global password, and
        /// compares it with the [Password] column only when private_IsIntegratedSecurity is false.
        /// </summary>
        private string private_Password = "";
        /// <summary>
        /// Disposed only when Dispose(bool) runs with disposing set to true.
        /// </summary>
        private Component private_Component = new Component();
        /// <summary>
        /// Keeps the body of Dispose(bool) from running more than once.
        /// </summary>
        private bool private_Disposed = false;
        /// <summary>
        /// Set to true only by the constructor that creates its own clsData, so Dispose closes only
        /// connections this object opened.
        /// </summary>
        private bool private_DisconnectData = false;
        /// <summary>
        /// Set to false only by the constructors that take a password, which adds the password
        /// condition to the user query.
        /// </summary>
        private bool private_IsIntegratedSecurity = true;

        /// <summary>
        /// Holds the rows matched by the user filter. Every user property expects exactly one row
        /// here and falls back to a default otherwise.
        /// </summary>
        public DataTable return_DataTable_Users;
        public DataView return_DataView_Users;
        public DataTable return_DataTable_Settings;
        public DataView return_DataView_Settings;
        public DataTable return_DataTable_Permissions;
        public DataView return_DataView_Permissions;
        public DataTable return_DataTable_Types;
        public DataView return_DataView_Types;
        public DataTable return_DataTable_Groups;
        public DataView return_DataView_Groups;
        public DataTable return_DataTable_Details;
        public DataView return_DataView_Details;
        /// <summary>
        /// Built only when LoadData runs with _LoadALLData set or for an admin. It holds copies of
        /// the ALL users, settings and permissions tables, linked on ID and FK_User.
        /// </summary>
        public DataSet return_DataSet_ALLUsers;
        public DataTable return_DataTable_ALLUsers;
        public DataView return_DataView_ALLUsers;
        public DataTable return_DataTable_ALLSettings;
        public DataView return_DataView_ALLSettings;
        public DataTable return_DataTable_ALLGroups;
        public DataView return_DataView_ALLGroups;
        public DataTable return_DataTable_ALLPermissions;
        public DataView return_DataView_ALLPermissions;
        /// <summary>
        /// Used to encrypt passwords in the same way in LoadData and in SetUserPassword, so stored
        /// and compared values match.
        /// </summary>
        private clsSecurity private_clsSecurity = new clsSecurity();
        /// <summary>
        /// Supplies the localized message and log texts. The third GetText argument is the fallback
        /// text.
        /// </summary>
        private clsLanguages private_clsLanguages = new clsLanguages();
        #endregion

        #region WIN32BASE SECTION
        /// <summary>
        /// Win32 CloseHandle, called from Dispose(bool) with private_IntPtrHandle.
        /// </summary>
        [DllImport("Kernel32")]
        private extern static Boolean CloseHandle(IntPtr handle);
        #endregion

        #region USERCHANGED EVENT SECTION

        /// <summary>
        /// Handler signature for UserChanged. It takes no arguments, so a handler cannot tell which
        /// clsUser instance was created.
        /// </summary>
        public delegate void clsUser_UserChanged_EventHandler();

        /// <summary>
        /// Static, so every subscriber is notified each time any clsUser instance finishes
        /// construction.
        /// </summary>
        private static clsUser_UserChanged_EventHandler mEH;

        /// <summary>
        /// Custom accessors update the shared delegate without a lock, using a compare-and-swap
        /// retry loop.
        /// </summary>
        public static event clsUser_UserChanged_EventHandler UserChanged
        {
            add
            {
                clsUser_UserChanged_EventHandler lEH;
                clsUser_UserChanged_EventHandler lNewFire;
                clsUser_UserChanged_EventHandler lOldFire;

                // Snapshot of the current invocation list, used as the expected value for the
                // first compare-and-swap attempt.
                lEH = mEH;
                do
                {
                    // Delegate.Combine builds a new list. CompareExchange stores it only if mEH
                    // still equals lOldFire. If another thread changed mEH in between, lEH gets
                    // that newer value and the loop retries from it.
                    lOldFire = lEH; lNewFire = (clsUser_UserChanged_EventHandler)
                        Delegate.Combine(lOldFire, value); lEH =
                        System.Threading.Interlocked.CompareExchange(ref mEH, lNewFire, lOldFire);
                }
                while (lEH != lOldFire);
            }
            remove
            {
                clsUser_UserChanged_EventHandler lEH;
                clsUser_UserChanged_EventHandler lNewFire;
                clsUser_UserChanged_EventHandler lOldFire;

                lEH = mEH;
                do
                {
                    // Same retry loop with Delegate.Remove. Removing a handler that is not
                    // subscribed leaves the list as it was.
                    lOldFire = lEH; lNewFire = (clsUser_UserChanged_EventHandler)
                        Delegate.Remove(lOldFire, value); lEH =
                        System.Threading.Interlocked.CompareExchange(ref mEH, lNewFire, lOldFire);
                }
                while (lEH != lOldFire);
            }
        }
        #endregion

        #region CONSTRUCTORS
        /// <summary>
        /// Creates and owns its own clsData, identifies the user by the current Windows account,
        /// and always loads the ALL tables.
        /// </summary>
        public clsUser(clsEnums.ConnectionTypes _ConnectionType, string _Server)
        {
            private_clsData = new clsData(_ConnectionType, _Server);
            private_DisconnectData = true; //connection is closed on dispose

            // Builds a name such as DOMAIN\name. LoadData compares it with the [User] column.
            private_User = Environment.UserDomainName + @"\" + Environment.UserName;

            private_IsIntegratedSecurity = true;

            // Must run before the event fires, so handlers already see the loaded user data.
            LoadData(true);

            // Fired by every constructor, after loading.
            if (mEH != null)
                mEH();
        }

        /// <summary>
        /// Uses the caller's clsData. private_DisconnectData stays false, so Dispose leaves that
        /// connection open.
        /// </summary>
        public clsUser(ref clsData _clsData)
        {
            private_clsData = _clsData;

            private_User = Environment.UserDomainName + @"\" + Environment.UserName;

            private_IsIntegratedSecurity = true;

            LoadData(true);

            if (mEH != null)
                mEH();
        }

        /// <summary>
        /// With _LoadALLData set to false, the ALL tables are still loaded if the current user
        /// turns out to be an admin.
        /// </summary>
        public clsUser(ref clsData _clsData, bool _LoadALLData)
        {
            private_clsData = _clsData;

            private_User = Environment.UserDomainName + @"\" + Environment.UserName;

            private_IsIntegratedSecurity = true;

            LoadData(_LoadALLData);

            if (mEH != null)
                mEH();
        }

        /// <summary>
        /// Looks the user up by the given login name instead of the Windows account.
        /// </summary>
        public clsUser(ref clsData _clsData, string _User)
        {
            private_clsData = _clsData;

            private_User = _User;

            private_IsIntegratedSecurity = true;

            LoadData(true);

            if (mEH != null)
                mEH();
        }

        /// <summary>
        /// Looks the user up by ID. private_User stays empty unless LoadData fills it from
        /// clsData.GetUsername.
        /// </summary>
        public clsUser(ref clsData _clsData, int _UserID)
        {
            private_clsData = _clsData;

            private_UserID = _UserID;

            private_IsIntegratedSecurity = true;

            LoadData(true);

            if (mEH != null)
                mEH();
        }

        /// <summary>
        /// Named user, with the ALL tables loaded only on request or for an admin.
        /// </summary>
        public clsUser(ref clsData _clsData, string _User, bool _LoadALLData)
        {
            private_clsData = _clsData;

            private_User = _User;

            private_IsIntegratedSecurity = true;

            LoadData(_LoadALLData);

            if (mEH != null)
                mEH();
        }

        /// <summary>
        /// Password login. LoadData adds the encrypted-password condition, so a wrong password
        /// yields zero user rows and CheckLogin reports that the user cannot be found.
        /// </summary>
        public clsUser(ref clsData _clsData, string _User, string _Password)
        {
            private_clsData = _clsData;

            private_User = _User;

            private_Password = _Password;

            private_IsIntegratedSecurity = false;

            LoadData(true);

            if (mEH != null)
                mEH();
        }

        /// <summary>
        /// Password login, with _LoadALLData deciding whether the ALL tables load for users who are
        /// not admins.
        /// </summary>
        public clsUser(ref clsData _clsData, string _User, string _Password, bool _LoadALLData)
        {
            private_clsData = _clsData;

            private_User = _User;

            private_Password = _Password;

            private_IsIntegratedSecurity = false;

			LoadData(_LoadALLData);

            if (mEH != null)
                mEH();
        }
        #endregion

        #region DISPOSE
        /// <summary>
        /// Order matters here. SetLogoff still runs queries through private_clsData, so it comes
        /// before ConnectionClose. SetLogoff and ConnectionClose run on every call to Dispose,
        /// because private_Disposed is checked only inside Dispose(bool).
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);

            // An empty message selects the default localized logoff text.
            SetLogoff("");

            if (private_DisconnectData == true)
                private_clsData.ConnectionClose();
        }

        /// <summary>
        /// When disposing is false, the managed Component is left alone and only the handle is
        /// closed.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (!private_Disposed)
            {
                if (disposing)
                    private_Component.Dispose();

                // Release unmanaged resources.
                CloseHandle(this.private_IntPtrHandle);
                // Cleared so the handle value is not reused after it has been closed.
                this.private_IntPtrHandle = IntPtr.Zero;

                // mark Object as Disposed
                private_Disposed = true;
            }
        }
        #endregion

        #region GET FUNCTIONS

        /// <summary>
        /// The column name comes from a _Variables constant with its square brackets stripped.
        /// Returns 0 when the user view does not hold exactly one row. A DBNull value gives an
        /// empty string, so int.Parse throws FormatException.
        /// </summary>
        public int UserID
        {
            get
            {
                if (return_DataView_Users.Count == 1)
                {
                    // Example: a row with an ID of 42 gives int.Parse("42"), which returns 42.
                    return int.Parse(return_DataView_Users[0][_Variables.static_attribute_ID.Replace("[", "").Replace("]", "")].ToString());
                }
                else
                {
                    return 0;
                }
            }
        }

        /// <summary>
        /// Returns 1 when no single user row exists, so an unresolved user reads as locked.
        /// </summary>
        public int IsLocked
        {
            get
            {
                if (return_DataView_Users.Count == 1)
                {
                    return int.Parse(return_DataView_Users[0][_Variables.static_attribute_IsLocked.Replace("[", "").Replace("]", "")].ToString());
                }
                else
                {
                    return 1;
                }
            }
        }

        /// <summary>
        /// True only when the column parses to exactly 1. Values such as 0 or 2 give false, and so
        /// does a missing or duplicate user row.
        /// </summary>
        public bool IsAdmin
        {
            get
            {
                if (return_DataView_Users.Count == 1)
                {
                    if (int.Parse(return_DataView_Users[0][_Variables.static_attribute_IsAdmin.Replace("[", "").Replace("]", "")].ToString()) == 1)
                    {
                        return true;
                    }
                    else
                    {
                        return false;
                    }
                }
                else
                {
                    return false;
                }
            }
        }

        /// <summary>
        /// Leaves the Key filter set on return_DataView_Settings, so later readers of that view see
        /// only the LoginHours rows. Two matching rows return an empty string.
        /// </summary>
        public string LoginHours
        {
            get
            {
                return_DataView_Settings.RowFilter = "Key = 'LoginHours'";

                if (return_DataView_Settings.Count == 1)
                {
                    return return_DataView_Settings[0]["Value"].ToString();
                }
                else
                {
                    return "";
                }
            }
        }

        /// <summary>
        /// Same pattern as LoginHours. Its filter also stays on the shared settings view.
        /// </summary>
        public string LoginDays
        {
            get
            {
                return_DataView_Settings.RowFilter = "Key = 'LoginDays'";

                if (return_DataView_Settings.Count == 1)
                {
                    return return_DataView_Settings[0]["Value"].ToString();
                }
                else
                {
                    return "";
                }
            }
        }

        /// <summary>
        /// Builds the display name from the details of the current culture: the Name value, then a
        /// space and the FirstName value. Name 'A' with FirstName 'B' gives "A B". FirstName alone
        /// gives " B", and neither gives an empty string.
        /// </summary>
        public string UserName
        {
            get
            {
                if (return_DataView_Users.Count == 1)
                {
                    string _UserName = "";

                    // The culture string is placed inside the filter literal, so only detail rows
                    // stored for exactly that culture match.
                    return_DataView_Details.RowFilter = "Key = 'Name' AND CultureInfo = '" + bradavel.languages.foundation._Variables.static_currentCulture + "'";
                    if (return_DataView_Details.Count == 1)
                    {
                        _UserName = _UserName + return_DataView_Details[0]["Value"].ToString();
                    }

                    return_DataView_Details.RowFilter = "Key = 'FirstName' AND CultureInfo = '" + bradavel.languages.foundation._Variables.static_currentCulture + "'";
                    if (return_DataView_Details.Count == 1)
                    {
                        _UserName = _UserName + " " + return_DataView_Details[0]["Value"].ToString();
                    }

                    return _UserName;
                }
                else
                {
                    // Falls back to the requested login, so CheckLogin messages can still name a
                    // user that was not found.
                    return private_User;
                }
            }
        }

        public string User
        {
            get
            {
                if (return_DataView_Users.Count == 1)
                {
                    // Returns the login exactly as stored in the database row, which may differ in
                    // case from the requested name.
                    return return_DataView_Users[0][_Variables.static_attribute_User.Replace("[", "").Replace("]", "")].ToString();
                }
                else
                {
                    return private_User;
                }
            }
        }

        /// <summary>
        /// Returns the stored column value, which is the EncryptString form. Without a single row,
        /// it returns the plain password held in this object.
        /// </summary>
        public string Password
        {
            get
            {
                if (return_DataView_Users.Count == 1)
                {
                    return return_DataView_Users[0][_Variables.static_attribute_Password.Replace("[", "").Replace("]", "")].ToString();
                }
                else
                {
                    return private_Password;
                }
            }
        }

        /// <summary>
        /// Falls back to 1 instead of 0 when no single user row exists.
        /// </summary>
        public int FK_Address
        {
            get
            {
                if (return_DataView_Users.Count == 1)
                {
                    return int.Parse(return_DataView_Users[0][_Variables.static_attribute_AddressFK.Replace("[", "").Replace("]", "")].ToString());
                }
                else
                {
                    return 1;
                }
            }
        }

        /// <summary>
        /// Resolves the configured database name through clsData, the same call that prefixes every
        /// query in this class.
        /// </summary>
        public string GetDatabase
        {
            get
            {
                return private_clsData.GetDatabase(_Variables.static_Database);
            }
        }

        /// <summary>
        /// Unlike LoginHours, several matching rows return the first one here instead of an empty
        /// string. The filter stays set on the shared settings view.
        /// </summary>
        public string GetSetting(string _Key)
        {
            return_DataView_Settings.RowFilter = "Key = '" + _Key + "'";

            if (return_DataView_Settings.Count == 0)
            {
                return "";
            }
            else
            {
                return return_DataView_Settings[0]["Value"].ToString();
            }
        }

        public string GetDetail(string _Key)
        {
            // Filters by key and current culture together. A key stored only under another culture
            // returns an empty string.
            return_DataView_Details.RowFilter = "Key = '" + _Key + "' AND CultureInfo = '" + bradavel.languages.foundation._Variables.static_currentCulture + "'";

			if (return_DataView_Details.Count == 0)
			{
			    return "";
			}
			else
			{
			    return return_DataView_Details[0]["Value"].ToString();
			}
		}
        
		/// <summary>
		/// With _Invert set to false, returns the names of the groups assigned to this user. With
		/// true, returns every group from the ALL list that the user is not in. That branch needs
		/// the ALL tables, which LoadData builds only for admins or on request.
		/// </summary>
		public List<string> GetUserGroups(bool _Invert)
        {
            if (_Invert == false)
            {
                clsConvert clsConvert = new clsConvert();
                return clsConvert.GetListFromDataTable(return_DataTable_Groups, "Group");
            }
            else
            {
                string lFilter = "";

                foreach (DataRow DataRow in return_DataTable_Groups.Rows)
                {
                    // Example: groups 3 and 7 give "ID <> 3 AND ID <> 7 AND ". Cutting the last
                    // five characters removes the trailing " AND ".
                    lFilter += "ID <> " + DataRow["ID"].ToString() + " AND ";
                }

                // For a user with no groups, no filter is set here, so the view's current filter
                // decides the result.
                if (lFilter != "")
                {
                    return_DataView_ALLGroups.RowFilter = lFilter.Substring(0, lFilter.Length - 5);
                }

                DataTable lDataTable = return_DataView_ALLGroups.ToTable();
                // Cleared after copying, so the shared ALL groups view is unfiltered again for
                // other callers.
                return_DataView_ALLGroups.RowFilter = "";

                clsConvert clsConvert = new clsConvert();
                return clsConvert.GetListFromDataTable(lDataTable, "Group");
            }
        }
        
		/// <summary>
		/// Returns 0 when no group, or more than one group, has this name. The filter is cleared on
		/// both paths.
		/// </summary>
		public int GetGroupID(string _Group)
        {
            return_DataView_ALLGroups.RowFilter = "Group = '" + _Group + "'";

            if (return_DataView_ALLGroups.Count == 1)
            {
                int lGroupID = int.Parse(return_DataView_ALLGroups[0]["ID"].ToString());
                return_DataView_ALLGroups.RowFilter = "";
                return lGroupID;
            }
            else
            {
                return_DataView_ALLGroups.RowFilter = "";
                return 0;
            }
        }

        /// <summary>
        /// Checks run in a fixed order: no view, not exactly one user row, locked, expired, outside
        /// login hours or days. The first failure sets the message. Reading row 0 in the later
        /// checks is valid only after the count check has passed.
        /// </summary>
        public bool CheckLogin(out string return_Message)
        {
            return_Message = "";

            if (return_DataView_Users == null)
            {
                // No message is given when LoadData never built the user view.
                return_Message = "";
                return false;
            }
            else if (return_DataView_Users.Count != 1)
            {
                // Covers no match, a duplicate login, and a wrong password on password logins,
                // since all three leave the count different from 1.
                return_Message = private_clsLanguages.GetText("clsUser.CheckLogin.UnableToFindUser", bradavel.users.foundation._Variables.static_LanguageNamespace, "Unable to find User") + " '" + UserName + "' " + private_clsLanguages.GetText("clsUser.CheckLogin.OrDuplicateUser", bradavel.users.foundation._Variables.static_LanguageNamespace, "or duplicate user") + " !";
                return false;
            }
            else if (int.Parse(return_DataView_Users[0]["IsLocked"].ToString()) == 1)
            {
                return_Message = private_clsLanguages.GetText("clsUser.CheckLogin.UserAccount", bradavel.users.foundation._Variables.static_LanguageNamespace, "User Account") + " '" + UserName + "' " + private_clsLanguages.GetText("global.Locked", bradavel.foundation._Variables.static_LanguageNamespace, "Locked") + " !";
                return false;
            }
            else if (CheckExpiry() == false)
            {
                // CheckExpiry reads row 0 directly, which is valid here because the count check
                // above passed.
                return_Message = private_clsLanguages.GetText("clsUser.CheckLogin.UserAccount", bradavel.users.foundation._Variables.static_LanguageNamespace, "User Account") + " '" + UserName + "' " + private_clsLanguages.GetText("global.Expired", bradavel.foundation._Variables.static_LanguageNamespace, "Expired") + " !";
                return false;
            }
            else if (CheckLoginHoursDays() == false)
            {
                return_Message = private_clsLanguages.GetText("clsUser.CheckLogin.LoginForUser", bradavel.users.foundation._Variables.static_LanguageNamespace, "Login for user") + " '" + UserName + "' " + private_clsLanguages.GetText("clsUser.CheckLogin.NotPermittedAtThisTime", bradavel.users.foundation._Variables.static_LanguageNamespace, "is not permitted at this time") + " !";
                return false;
            }
            else
                return true;
        }

        /// <summary>
        /// Admins always pass. Otherwise both the day check and the time check must pass, and an
        /// empty setting counts as no restriction for that part.
        /// </summary>
        public bool CheckLoginHoursDays()
        {
            //check LoginHours and LoginDays
            bool lLoginTimeOK = false;
            bool lLoginDayOK = false;

            if (IsAdmin == true) //Admin not have to check LoginHours and LoginDays
                return true;

            //Login Days
            if (LoginDays != "")
            {
                clsDateTime clsDateTime = new clsDateTime();
                // Entries are compared exactly, with no trimming, against the current day token
                // from clsDateTime. An entry with a space after the comma never matches.
                foreach (string LoginDay in LoginDays.Split(','))
                {
                    if (LoginDay == clsDateTime.GetCurrentShortGermanDayOfWeek())
                        lLoginDayOK = true;
                }
            }
            else
                lLoginDayOK = true;

            //Login Hours
            if (LoginHours != "")
            {
                // Reads the start time from characters 0 to 4 and the end time from characters 6
                // to 10. Example: with "08:00-17:30", 17:30 passes and 17:31 fails, since both
                // ends are inclusive and the current time is cut to minutes. A shorter string
                // throws. A window such as 22:00-06:00 never passes.
                if (TimeSpan.Parse(DateTime.Now.ToString("HH:mm", CultureInfo.InvariantCulture)) < TimeSpan.Parse(LoginHours.Substring(0, 5)) || TimeSpan.Parse(DateTime.Now.ToString("HH:mm", CultureInfo.InvariantCulture)) > TimeSpan.Parse(LoginHours.Substring(6, 5)))
                    lLoginTimeOK = false;
                else
                    lLoginTimeOK = true;
            }
            else
                lLoginTimeOK = true;

            //Check Login
            if (lLoginDayOK && lLoginTimeOK)
                return true;
            else
                return false;
        }

        /// <summary>
        /// Expects at least one user row. A null Expiry becomes an empty string and means the
        /// account never expires. Otherwise the value is parsed with the current culture, and the
        /// account counts as expired only when that time is strictly before now.
        /// </summary>
        public bool CheckExpiry()
        {
            if (return_DataView_Users[0]["Expiry"].ToString() == "")
                return true;

            if (Convert.ToDateTime(return_DataView_Users[0]["Expiry"].ToString()) < DateTime.Now)
                return false;
            else
                return true;
        }
        
		/// <summary>
		/// Admins always pass. Otherwise any permission row matching both type and value counts,
		/// whether granted to the user or to one of the user's groups. The filter stays set.
		/// </summary>
		public bool CheckPermission(string _Type, string _Value)
        {
            if (IsAdmin == true)
                return true;

            return_DataView_Permissions.RowFilter = "Type = '" + _Type + "' AND Value = '" + _Value + "'";

            if (return_DataView_Permissions.Count == 0)
                return false;
            else
                return true;
        }
        
		/// <summary>
		/// Like CheckGroupOnly, except that admins pass for any group name.
		/// </summary>
		public bool CheckGroup(string _Group)
        {
            if (IsAdmin == true)
                return true;

            return_DataView_Groups.RowFilter = "Group = '" + _Group + "'";

            if (return_DataView_Groups.Count == 0)
                return false;
            else
                return true;
        }

        /// <summary>
        /// Tests actual membership without the admin bypass. An admin who is not in the group gets
        /// false here.
        /// </summary>
        public bool CheckGroupOnly(string _Group)
        {
            return_DataView_Groups.RowFilter = "Group = '" + _Group + "'";

            if (return_DataView_Groups.Count == 0)
                return false;
            else
                return true;
        }

        /// <summary>
        /// Admins always pass. Others need at least one permission row of type PlugIn. The failure
        /// message is fixed English text, not localized.
        /// </summary>
        public bool CheckPlugIns(out string return_Message)
        {
            return_Message = "";

            if (IsAdmin == true) //Admin = No Filter == false
                return true;

            return_DataView_Permissions.RowFilter = "Type = 'PlugIn'";

            if (return_DataView_Permissions.Count == 0)
            {
                return_Message = "User '" + User + "' has no PlugIns";
                return false;
            }
            else
                return true;
        }
        #endregion

        #region SET FUNCTIONS

        /// <summary>
        /// Doubles each single quote, so it's becomes it''s inside a quoted SQL literal. A null
        /// value stays null, and string concatenation turns that into an empty literal.
        /// </summary>
        private static string EscapeSql(string _Value)
        {
            return _Value == null ? null : _Value.Replace("'", "''");
        }

        //Check Online User
        public bool CheckOnlineIsLocked()
        {
            // Reads IsLocked fresh from the database instead of the cached row, so a lock set
            // after loading is seen. Only a single row holding 0 returns false. A missing or
            // duplicate user counts as locked.
            string lQuery = "";
            DataTable lDataTable;

            lQuery = " SELECT [IsLocked] ";
            lQuery += "FROM " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Users + " ";
            // Matches on the login name, not the ID. For an object built from an ID alone, this
            // relies on private_User having been filled during LoadData.
            lQuery += "WHERE [User]   = '" + EscapeSql(private_User) + "' ";
            lDataTable = private_clsData.GetDataTable(lQuery);

            if (lDataTable.Rows.Count == 1)
            {
                if (lDataTable.Rows[0][0].ToString() == "0") //NOT locked
                    return false;
                else
                    return true;
            }

            return true;
        }
        
		/// <summary>
		/// Marks the user online and records the executable, then appends a Login log entry. Both
		/// statements use UserID, so they affect nothing useful when no single user row was loaded.
		/// </summary>
		public void SetLogin()
        {
            string lSQLStatement = "";

            lSQLStatement = " UPDATE " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Users + " ";
            lSQLStatement += "SET [LastLogin] = getdate(), ";
            lSQLStatement += "    [IsOnline] = 1, ";
            lSQLStatement += "    [Executable] = '" + EscapeSql(bradavel.foundation._Variables.static_ExecutablePath + bradavel.foundation._Variables.static_ExecutableFile) + "'";
            lSQLStatement += "WHERE [ID] = " + UserID.ToString();
            private_clsData.ExecuteQuery(lSQLStatement);

            lSQLStatement = " INSERT INTO " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Log + " ([FK_User], [FK_Type], [Timestamp], [Description]) ";
            lSQLStatement += "SELECT " + UserID.ToString() + ", ";
            // The type ID is looked up by name inside the INSERT. If no Login type exists, the
            // subquery yields NULL for FK_Type.
            lSQLStatement += "       (SELECT [ID] FROM " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Types + " WHERE [Type] = 'Login'), ";
            lSQLStatement += "        getdate(), ";
            lSQLStatement += "       '" + private_clsLanguages.GetText("clsUser.SetLogin.LogText", bradavel.users.foundation._Variables.static_LanguageNamespace, "Login to") + " " + bradavel.foundation._Variables.static_Product + " (" + private_clsData.GetServer + ")' ";
            private_clsData.ExecuteQuery(lSQLStatement);
        }

        /// <summary>
        /// Marks the user offline and appends a Logoff log entry. An empty _LogMessage uses the
        /// default localized text, and anything else is stored after escaping its quotes.
        /// </summary>
        public void SetLogoff(string _LogMessage)
        {
            string lSQLStatement = "";

            lSQLStatement = " UPDATE " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Users + " ";
            lSQLStatement += "SET [LastLogoff] = getdate(), ";
            lSQLStatement += "    [IsOnline] = 0 ";
            lSQLStatement += "WHERE [ID] = " + UserID.ToString();
            private_clsData.ExecuteQuery(lSQLStatement);

            lSQLStatement = " INSERT INTO " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Log + " ([FK_User], [FK_Type], [Timestamp], [Description]) ";
            lSQLStatement += "SELECT " + UserID.ToString() + ", ";
            lSQLStatement += "       (SELECT [ID] FROM " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Types + " WHERE [Type] = 'Logoff'), ";
            lSQLStatement += "        getdate(), ";

            if (_LogMessage == "")
            {
                lSQLStatement += "       '" + private_clsLanguages.GetText("clsUser.SetLogoff.LogText", bradavel.users.foundation._Variables.static_LanguageNamespace, "Logoff from") + " " + bradavel.foundation._Variables.static_Product + " (" + private_clsData.GetServer + ")' ";
            }
            else
            {
                lSQLStatement += "       '" + EscapeSql(_LogMessage) + "' ";
            }

            private_clsData.ExecuteQuery(lSQLStatement);
        }

        /// <summary>
        /// Writes only a log entry and leaves the Users row unchanged, unlike SetLogin and
        /// SetLogoff.
        /// </summary>
        public void SetContextSwitch()
        {
            string lQuery = "";

            lQuery = " INSERT INTO " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Log + " ([FK_User], [FK_Type], [Timestamp], [Description]) ";
            lQuery += "SELECT " + UserID.ToString() + ", ";
            lQuery += "       (SELECT [ID] FROM " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Types + " WHERE [Type] = 'ContextSwitch'), ";
            lQuery += "        getdate(), ";
            lQuery += "       '" + private_clsLanguages.GetText("clsUser.SetSwitchContext.LogText", bradavel.users.foundation._Variables.static_LanguageNamespace, "Switch Context to") + " " + bradavel.foundation._Variables.static_Product + " (" + private_clsData.GetServer + ")' ";
            private_clsData.ExecuteQuery(lQuery);
        }

        /// <summary>
        /// A non-empty password is stored in encrypted form. An empty one sets the column to NULL,
        /// while the returned string is still EncryptString of the empty string.
        /// </summary>
        public string SetUserPassword(string _Password)
        {
            string lSQLStatement = "";

            lSQLStatement = " UPDATE " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Users + " ";

            if (_Password != "")
                lSQLStatement += "SET [Password] = '" + private_clsSecurity.EncryptString(_Password, bradavel.foundation._Variables.static_GlobalPassword) + "' ";
            else
                lSQLStatement += "SET [Password] = null ";

            lSQLStatement += "WHERE [ID] = " + UserID.ToString();
            private_clsData.ExecuteQuery(lSQLStatement);

            // Updated before reloading, so that on password logins LoadData's password condition
            // matches the new stored value and the user row is found again.
            private_Password = _Password;

            // Reloads the user's own tables. The ALL tables are rebuilt only if the user is an
            // admin.
            LoadData(false);
            return private_clsSecurity.EncryptString(_Password, bradavel.foundation._Variables.static_GlobalPassword);
        }

        /// <summary>
        /// Inserts the assignment row only. The cached group and permission views stay unchanged
        /// until LoadData runs again.
        /// </summary>
        public void AddUserGroup(int _GroupID)
        {
            string lSQLStatement = "";

            lSQLStatement = " INSERT INTO " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_AssignGroupsUsers + " ([FK_Group], [FK_User]) ";
            lSQLStatement += "SELECT " + _GroupID.ToString() + ", ";
            lSQLStatement += "       " + UserID.ToString() + " ";
            private_clsData.ExecuteQuery(lSQLStatement);
        }

        /// <summary>
        /// Deletes the assignment for this user and group. As with AddUserGroup, CheckGroup
        /// reflects the change only after reloading.
        /// </summary>
        public void RemoveUserGroup(int _GroupID)
        {
            string lSQLStatement = "";

            lSQLStatement = " DELETE FROM " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_AssignGroupsUsers + " ";
            lSQLStatement += "WHERE [FK_Group] = " + _GroupID.ToString() + " ";
            lSQLStatement += "AND   [FK_User]  = " + UserID.ToString() + " ";
            private_clsData.ExecuteQuery(lSQLStatement);
        }
        #endregion

        #region LOAD DATA

        /// <summary>
        /// Does nothing when there is no clsData. The user row must be loaded first, because every
        /// later query takes UserID, and the ALL block takes IsAdmin, from the new user view.
        /// </summary>
        public void LoadData(bool _LoadALLData)
        {
            string lQuery;

            if (private_clsData != null)
            {
                // Fills the login from the connection's user name only when none was set, such as
                // for an object built from an ID.
                if (private_clsData.GetUsername != "" && private_User == "")
                    private_User = private_clsData.GetUsername;

                // Users
                lQuery = ""; lQuery = " SELECT * ";
                lQuery += "FROM " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Users + " ";

                // The ID lookup takes precedence over the name whenever an ID was given to the
                // constructor.
                if (private_UserID == 0)
                    lQuery += "WHERE [User]   = '" + EscapeSql(private_User) + "' ";
                else
                    lQuery += "WHERE [ID]   = " + private_UserID + " ";

                if (private_IsIntegratedSecurity == false)
                    lQuery += "AND [Password]   = '" + private_clsSecurity.EncryptString(private_Password, bradavel.foundation._Variables.static_GlobalPassword) + "' ";

                return_DataTable_Users = private_clsData.GetDataTable(lQuery, _Variables.static_table_Users, _Variables.static_Schema); //Query, TableName, SchemaName
                return_DataView_Users = new DataView(return_DataTable_Users);

                // Settings
                lQuery = ""; lQuery = " SELECT * ";
                lQuery += "FROM " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Settings + " ";
                // UserID is 0 when the user row was not resolved, so the queries below look up
                // foreign key 0.
                lQuery += "WHERE [FK_User] = " + UserID.ToString();

                return_DataTable_Settings = private_clsData.GetDataTable(lQuery, _Variables.static_table_Settings, _Variables.static_Schema);
                return_DataView_Settings = new DataView(return_DataTable_Settings);

                // Details
                lQuery = ""; lQuery = " SELECT * ";
                lQuery += "FROM " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_view_GetDetails + " ";
                lQuery += "WHERE [FK_Parent] = " + UserID.ToString();

                return_DataTable_Details = private_clsData.GetDataTable(lQuery, _Variables.static_view_GetDetails, _Variables.static_Schema);
                return_DataView_Details = new DataView(return_DataTable_Details);

                // Permissions
                lQuery = ""; lQuery = " SELECT * ";
                lQuery += "FROM " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Permissions + " ";
                // Collects permissions granted directly to the user plus those granted to any
                // group the user is assigned to.
                lQuery += "WHERE [FK_User]  = " + UserID.ToString();
                lQuery += "OR    [FK_Group] IN (SELECT g.[ID] ";
                lQuery += "                     FROM " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Groups + " g ";
                lQuery += "                     INNER JOIN " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_AssignGroupsUsers + " agu ";
                lQuery += "                     ON g.[ID] = agu.[FK_Group] ";
                lQuery += "                     WHERE agu.[FK_User] = " + UserID.ToString() + ")";

                return_DataTable_Permissions = private_clsData.GetDataTable(lQuery, _Variables.static_table_Permissions, _Variables.static_Schema);
                return_DataView_Permissions = new DataView(return_DataTable_Permissions);

                // Types
                lQuery = ""; lQuery = " SELECT * ";
                lQuery += "FROM " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Types + " ";

                return_DataTable_Types = private_clsData.GetDataTable(lQuery, _Variables.static_table_Types, _Variables.static_Schema);
                return_DataView_Types = new DataView(return_DataTable_Types);

                // Groups
                lQuery = ""; lQuery = " SELECT g.[ID], ";
                // Only ID, Group and Description are selected, which is what GetUserGroups and
                // CheckGroup read.
                lQuery += "       g.[Group], ";
                lQuery += "       g.[Description] ";
                lQuery += "FROM " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Groups + " g ";
                lQuery += "INNER JOIN " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_AssignGroupsUsers + " agu ";
                lQuery += "ON g.[ID] = agu.[FK_Group] ";
                lQuery += "WHERE agu.[FK_User] = " + UserID.ToString();

                return_DataTable_Groups = private_clsData.GetDataTable(lQuery, _Variables.static_table_Groups, _Variables.static_Schema);
                return_DataView_Groups = new DataView(return_DataTable_Groups);

                //LoadALLData = true OR Admin
                if (IsAdmin == true || _LoadALLData == true)
                {
                    // ALL Users
                    lQuery = ""; lQuery = " SELECT * ";
                    // Reached only for admins or when _LoadALLData is true. Otherwise the ALL
                    // fields keep their earlier values, which are null if they were never loaded.
                    lQuery += "FROM " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Users + " ";

                    return_DataTable_ALLUsers = private_clsData.GetDataTable(lQuery, _Variables.static_table_Users, _Variables.static_Schema); //Query, TableName, SchemaName
                    return_DataView_ALLUsers = new DataView(return_DataTable_ALLUsers);

                    // ALL Settings
                    lQuery = ""; lQuery = " SELECT * ";
                    lQuery += "FROM " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Settings + " ";

                    return_DataTable_ALLSettings = private_clsData.GetDataTable(lQuery, _Variables.static_table_Settings, _Variables.static_Schema); //Query, TableName, SchemaName
                    return_DataView_ALLSettings = new DataView(return_DataTable_ALLSettings);

                    // ALL Groups
                    lQuery = ""; lQuery = " SELECT * ";
                    lQuery += "FROM " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Groups + " ";

                    return_DataTable_ALLGroups = private_clsData.GetDataTable(lQuery, _Variables.static_table_Groups, _Variables.static_Schema);
                    return_DataView_ALLGroups = new DataView(return_DataTable_ALLGroups);

                    // ALL Permissions
                    lQuery = ""; lQuery = " SELECT * ";
                    lQuery += "FROM " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Permissions + " ";

                    return_DataTable_ALLPermissions = private_clsData.GetDataTable(lQuery, _Variables.static_table_Permissions, _Variables.static_Schema);
                    return_DataView_ALLPermissions = new DataView(return_DataTable_ALLPermissions);

                    // DataSet ALLUsers
                    return_DataSet_ALLUsers = new DataSet(_Variables.static_table_Users);

                    // Copies are added because a DataTable can belong to only one DataSet. The ALL
                    // views stay bound to the original tables. The lookups below find the copies
                    // by the names given to GetDataTable.
                    return_DataSet_ALLUsers.Tables.Add(return_DataTable_ALLUsers.Copy());
                    return_DataSet_ALLUsers.Tables.Add(return_DataTable_ALLSettings.Copy());
                    return_DataSet_ALLUsers.Tables.Add(return_DataTable_ALLPermissions.Copy());

                    // Relations.Add with two columns also creates constraints, so an FK_User in
                    // settings or permissions with no matching user ID throws. Null FK_User
                    // values, such as group-only permissions, are allowed.
                    return_DataSet_ALLUsers.Relations.Add(return_DataSet_ALLUsers.Tables[_Variables.static_table_Users].Columns["ID"], return_DataSet_ALLUsers.Tables[_Variables.static_table_Settings].Columns["FK_User"]);
                    return_DataSet_ALLUsers.Relations.Add(return_DataSet_ALLUsers.Tables[_Variables.static_table_Users].Columns["ID"], return_DataSet_ALLUsers.Tables[_Variables.static_table_Permissions].Columns["FK_User"]);
                }
            }
        }
        #endregion

        #region FURTHER STUFF

        /// <summary>
        /// Inserts the setting when no row exists for this user and key. Otherwise it updates every
        /// matching row. It then reloads only the user's settings, which also drops any RowFilter
        /// set on the previous view.
        /// </summary>
        public void SetSetting(string _Key, string _Value)
        {
            string lSQLStatement = "";

            lSQLStatement = " SELECT count(*) AS [Count] ";
            lSQLStatement += "FROM " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Settings + " ";
            lSQLStatement += "WHERE [FK_User] = " + UserID.ToString() + " ";
            lSQLStatement += "AND   [Key]     = '" + EscapeSql(_Key) + "' ";

            // GetValue reads the first cell of the count query, so "0" means no existing row.
            if (private_clsData.GetValue(lSQLStatement, 0, 0).ToString() == "0")
            {
                //INSERT SETTING
                lSQLStatement = " INSERT INTO " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Settings + " ([FK_User], [Key], [Value]) ";
                lSQLStatement += "SELECT " + UserID.ToString() + ", ";
                lSQLStatement += "       '" + EscapeSql(_Key) + "', ";
                lSQLStatement += "       '" + EscapeSql(_Value) + "' ";
                private_clsData.ExecuteQuery(lSQLStatement);
            }
            else
            {
                //UPDATE SETTING
                lSQLStatement = " UPDATE " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Settings + " ";
                lSQLStatement += "SET [Value] = '" + EscapeSql(_Value) + "' ";
                lSQLStatement += "WHERE [FK_User] = " + UserID.ToString() + " ";
                lSQLStatement += "AND   [Key]     = '" + EscapeSql(_Key) + "' ";
                private_clsData.ExecuteQuery(lSQLStatement);
            }

            //Reload Settings
            lSQLStatement = " SELECT * ";
            lSQLStatement += "FROM " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Settings + " ";
            // The ALL settings table is not refreshed here, so it can differ from this view until
            // LoadData runs again.
            lSQLStatement += "WHERE [FK_User] = " + UserID;

            return_DataTable_Settings = private_clsData.GetDataTable(lSQLStatement, _Variables.static_table_Settings, _Variables.static_Schema);
            return_DataView_Settings = new DataView(return_DataTable_Settings);
        }

        /// <summary>
        /// The log type is resolved by name inside the INSERT. An unknown type stores NULL in
        /// FK_Type. The message is stored after escaping its quotes.
        /// </summary>
        public void WriteLog(string _LogType, string _LogMessage)
        {
            string lSQLStatement = "";

            lSQLStatement = " INSERT INTO " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Log + " ([FK_User], [FK_Type], [Timestamp], [Description]) ";
            lSQLStatement += "SELECT " + UserID.ToString() + ", ";
            lSQLStatement += "       (SELECT [ID] FROM " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Types + " WHERE [Type] = '" + EscapeSql(_LogType) + "'), ";
            lSQLStatement += "        getdate(), ";
            lSQLStatement += "       '" + EscapeSql(_LogMessage) + "' ";
            private_clsData.ExecuteQuery(lSQLStatement);
        }
        #endregion
    }
}
