// Sets the first login of sql/rows.sql in the form the program checks it: the administrator's password and the FTP
// login of the exam media, encrypted with the program's own clsSecurity.EncryptString and static_GlobalPassword.
// Only rows still empty are set. Built by start.sh with mcs against bin/bradavel.foundation.dll.
// Usage: mono SeedLogin.exe "<SqlClient connection string>" <admin user> <admin password> <FTP user> <FTP password>
using System;
using System.Data.SqlClient;

class SeedLogin
{
    static void Main(string[] a)
    {
        var security = new bradavel.foundation.security.clsSecurity();
        string key = bradavel.foundation._Variables.static_GlobalPassword;
        using (var c = new SqlConnection(a[0]))
        {
            c.Open();
            Set(c, "UPDATE [_BRADAVEL].[_user].[Users] SET [Password] = @v WHERE [User] = @k AND [Password] IS NULL", a[1], security.EncryptString(a[2], key));
            Set(c, "UPDATE [online-dorterex].[_sys].[Settings] SET [Value] = @v WHERE [Key] = @k AND [Value] IS NULL", "FTP_Username", security.EncryptString(a[3], key));
            Set(c, "UPDATE [online-dorterex].[_sys].[Settings] SET [Value] = @v WHERE [Key] = @k AND [Value] IS NULL", "FTP_Password", security.EncryptString(a[4], key));
        }
    }

    static void Set(SqlConnection c, string sql, string k, string v)
    {
        var cmd = new SqlCommand(sql, c);
        cmd.Parameters.AddWithValue("@k", k);
        cmd.Parameters.AddWithValue("@v", v);
        cmd.ExecuteNonQuery();
    }
}
