// Stand-in for the data services that bradavel.data calls: the SOAP web services SQLServer and MySQL
// (clients in 017 src/webservices/bradavel/_data) and the WCF service of the contract proxy.Idata
// (client in 017 src/proxy, basicHttpBinding). Answers their calls on http://127.0.0.1:<port>/, any
// path, by running the query on the server the call names (the SQL Server stand-in through SqlClient,
// MariaDB through MySql.Data) and returning the rows the way those services do: a DataTable or
// DataSet as schema and diffgram. Any error goes back as a SOAP fault.
// Offered: Initialize, the GetDataTable and GetDataSet calls, ExecuteQuery, and of the WCF service
// GetValue, SaveData (the sent changes through a command builder on the query) and WriteDataTableToSQL.
// Usage: mono DataServices.exe <port>
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Net;
using System.Runtime.Serialization;
using System.Text;
using System.Xml;
using System.Xml.Linq;
using System.Xml.Serialization;
using MySql.Data.MySqlClient;

class Program
{
    const string Soap = "http://schemas.xmlsoap.org/soap/envelope/";
    const string Wcf = "http://tempuri.org/";
    const string Asmx = "bradavel#data/webservices/bradavel._data.";

    // The WCF service keeps what the last Initialize named: connection type, server, database,
    // user, password (basicHttpBinding has no session).
    static string[] initialized;

    static void Main(string[] args)
    {
        HttpListener listener = new HttpListener();
        listener.Prefixes.Add("http://127.0.0.1:" + int.Parse(args[0]) + "/");
        listener.Start();
        while (true)
        {
            HttpListenerContext context = listener.GetContext();
            int status = 200;
            MemoryStream answer = new MemoryStream();
            try
            {
                XElement call = XDocument.Load(context.Request.InputStream).Root.Element(XName.Get("Body", Soap)).Elements().First();
                Envelope(answer, w => Call(call, w));
            }
            catch (Exception ex)
            {
                Console.Error.WriteLine(ex);
                status = 500;
                answer = new MemoryStream();
                Envelope(answer, w =>
                {
                    w.WriteStartElement("Fault", Soap);
                    w.WriteElementString("faultcode", "soap:Server");
                    w.WriteElementString("faultstring", (ex.InnerException ?? ex).Message);
                    w.WriteEndElement();
                });
            }
            context.Response.StatusCode = status;
            context.Response.ContentType = "text/xml; charset=utf-8";
            context.Response.ContentLength64 = answer.Length;
            context.Response.OutputStream.Write(answer.GetBuffer(), 0, (int)answer.Length);
            context.Response.Close();
        }
    }

    static void Envelope(Stream stream, Action<XmlWriter> body)
    {
        using (XmlWriter w = XmlWriter.Create(stream, new XmlWriterSettings { Encoding = new UTF8Encoding(false) }))
        {
            w.WriteStartElement("soap", "Envelope", Soap);
            w.WriteStartElement("Body", Soap);
            body(w);
            w.WriteEndElement();
            w.WriteEndElement();
        }
    }

    static void Call(XElement call, XmlWriter w)
    {
        string ns = call.Name.NamespaceName, method = call.Name.LocalName;
        Func<string, string> arg = name => (string)call.Element(XName.Get(name, ns));
        if (ns == Wcf && method == "Initialize")
        {
            initialized = new[] { arg("_ConnectionType"), arg("_Server"), arg("_Database"), arg("_Username"), arg("_Password") };
        }
        string[] db;
        if (ns == Wcf)
        {
            db = initialized ?? throw new InvalidOperationException("Initialize was not called.");
        }
        else if (ns.StartsWith(Asmx))
        {
            db = new[] { ns.Substring(Asmx.Length), arg("_Server"), arg("_Database"), arg("_Username"), arg("_Password") };
        }
        else throw new NotSupportedException(ns + " is no data service.");

        IXmlSerializable result = null;
        object value = null;
        if (method.StartsWith("GetDataTable"))
        {
            result = Table(db, arg("_Query"), arg("_DataTableName"), arg("_DataTableSchema"), arg("_WithDataTableLoadSchema") == "true");
        }
        else if (method.StartsWith("GetDataSet"))
        {
            result = Set(db, arg("_Query"), arg("_DataSetName"), arg("_DataSetTableName") ?? arg("_DataTableName"));
        }
        else if (method.StartsWith("ExecuteQuery"))
        {
            using (DbConnection connection = Open(db))
            using (DbCommand command = connection.CreateCommand())
            {
                command.CommandText = arg("_Query");
                command.ExecuteNonQuery();
            }
        }
        else if (method == "GetValue_Query_RowIndex_ColumnIndex")
        {
            value = Table(db, arg("_Query"), null, null, false).Rows[int.Parse(arg("_RowIndex"))][int.Parse(arg("_ColumnIndex"))];
        }
        else if (method == "SaveData_DataTable_Query")
        {
            using (DbConnection connection = Open(db))
            using (DbDataAdapter adapter = Adapter(connection, arg("_Query")))
            using (DbCommandBuilder builder = connection is SqlConnection ? (DbCommandBuilder)new SqlCommandBuilder((SqlDataAdapter)adapter) : new MySqlCommandBuilder((MySqlDataAdapter)adapter))
            {
                builder.ConflictOption = ConflictOption.OverwriteChanges;
                adapter.Update(Received(call.Element(XName.Get("_DataTable", ns))));
            }
        }
        else if (method == "WriteDataTableToSQL")
        {
            result = Write(db, Received(call.Element(XName.Get("_DataTableSOURCE", ns))), arg("_DatabaseTARGET"), arg("_SchemaTARGET"), arg("_TableTARGET"), arg("_WithIdentityInsert") == "true",
                arg("_WithDelete") == "true", arg("_WithDrop") == "true", call.Element(XName.Get("_ExcludedColumnsForUpdate", ns)).Elements().Select(e => e.Value.ToLower()).ToList());
        }
        else if (method != "Initialize") throw new NotSupportedException(method + " is not offered by the stand-in.");

        w.WriteStartElement(method + "Response", ns);
        if (result != null)
        {
            w.WriteStartElement(method + "Result", ns);
            result.WriteXml(w);
            w.WriteEndElement();
        }
        else if (method.StartsWith("GetValue"))
        {
            new DataContractSerializer(typeof(object), method + "Result", ns).WriteObject(w, value);
        }
        w.WriteEndElement();
    }

    // As the providers of bradavel.data: an unnamed table gets a new GUID, the schema becomes the
    // table's namespace, and the load-schema flag fills the source's keys and column rules first.
    static DataTable Table(string[] db, string query, string name, string schema, bool withSchema)
    {
        DataTable table = new DataTable(string.IsNullOrEmpty(name) ? Guid.NewGuid().ToString() : name, schema ?? "");
        using (DbConnection connection = Open(db))
        using (DbDataAdapter adapter = Adapter(connection, query))
        {
            if (withSchema) adapter.FillSchema(table, SchemaType.Source);
            adapter.Fill(table);
        }
        return table;
    }

    static DataSet Set(string[] db, string query, string name, string table)
    {
        DataSet set = string.IsNullOrEmpty(name) ? new DataSet() : new DataSet(name);
        using (DbConnection connection = Open(db))
        using (DbDataAdapter adapter = Adapter(connection, query))
        {
            adapter.Fill(set, string.IsNullOrEmpty(table) ? Guid.NewGuid().ToString() : table);
        }
        return set;
    }

    // A DataTable as the client sends it: schema and diffgram, so the rows keep their states.
    static DataTable Received(XElement element)
    {
        DataTable table = new DataTable();
        using (XmlReader reader = element.CreateReader())
        {
            reader.MoveToContent();
            ((IXmlSerializable)table).ReadXml(reader);
        }
        return table;
    }

    // As bradavel.data writes a table on SQL Server: the target is created from the columns when it is
    // missing (after a drop with withDrop) and then gets every row, as it does after withDelete empties
    // it. Otherwise added rows are inserted, modified rows updated by [ID] without the excluded columns
    // and deleted rows deleted by [ID]; the new identity goes back into the row unless
    // withIdentityInsert keeps the row's own. The table comes back with its changes accepted.
    static DataTable Write(string[] db, DataTable source, string database, string schema, string table, bool withIdentityInsert, bool withDelete, bool withDrop, List<string> excluded)
    {
        Func<string, string> bare = name => name.Replace("[", "").Replace("]", "");
        string target = "[" + bare(database) + "].[" + bare(schema) + "].[" + bare(table) + "]";
        DataColumn id = source.Columns["ID"];
        using (DbConnection connection = Open(db))
        {
            Func<string, IEnumerable<object>, object> run = (sql, values) =>
            {
                using (DbCommand command = connection.CreateCommand())
                {
                    command.CommandText = sql;
                    foreach (object v in values ?? new object[0])
                    {
                        DbParameter parameter = command.CreateParameter();
                        parameter.ParameterName = "@p" + command.Parameters.Count;
                        parameter.Value = v;
                        command.Parameters.Add(parameter);
                    }
                    return command.ExecuteScalar();
                }
            };
            bool exists = Convert.ToInt32(run("SELECT COUNT(*) FROM [" + bare(database) + "].[INFORMATION_SCHEMA].[TABLES] WHERE [TABLE_SCHEMA] = @p0 AND [TABLE_NAME] = @p1", new[] { bare(schema), bare(table) })) > 0;
            if (exists && withDrop)
            {
                run("DROP TABLE " + target, null);
                exists = false;
            }
            if (!exists)
            {
                run("CREATE TABLE " + target + " (" + string.Join(", ", source.Columns.Cast<DataColumn>().Select(c => "[" + c.ColumnName + "] " + SqlType(c.DataType) + " NULL")) + ")", null);
            }
            if (withDelete) run("DELETE FROM " + target, null);
            bool byId = exists && id != null, keepId = !byId || withIdentityInsert;
            foreach (DataRow row in source.Rows.Cast<DataRow>().ToList())
            {
                if (row.RowState == DataRowState.Deleted)
                {
                    if (byId && !withDelete) run("DELETE FROM " + target + " WHERE [ID] = @p0", new[] { row[id, DataRowVersion.Original] });
                }
                else if (!byId || withDelete || row.RowState == DataRowState.Added)
                {
                    List<DataColumn> columns = source.Columns.Cast<DataColumn>().Where(c => keepId || c != id).ToList();
                    string insert = "INSERT INTO " + target + " (" + string.Join(", ", columns.Select(c => "[" + c.ColumnName + "]")) + ") VALUES (" + string.Join(", ", columns.Select((c, i) => "@p" + i)) + ")";
                    if (byId && withIdentityInsert) insert = "SET IDENTITY_INSERT " + target + " ON; " + insert + "; SET IDENTITY_INSERT " + target + " OFF";
                    run(insert, columns.Select(c => row[c]));
                    if (!keepId)
                    {
                        id.ReadOnly = false;
                        row[id] = run("SELECT @@IDENTITY", null);
                    }
                }
                else if (row.RowState == DataRowState.Modified && byId)
                {
                    List<DataColumn> columns = source.Columns.Cast<DataColumn>().Where(c => c != id && !excluded.Contains(c.ColumnName.ToLower())).ToList();
                    if (columns.Count > 0) run("UPDATE " + target + " SET " + string.Join(", ", columns.Select((c, i) => "[" + c.ColumnName + "] = @p" + i)) + " WHERE [ID] = @p" + columns.Count, columns.Select(c => row[c]).Concat(new[] { row[id, DataRowVersion.Original] }));
                }
            }
        }
        source.AcceptChanges();
        return source;
    }

    static string SqlType(Type type)
    {
        if (type == typeof(int) || type == typeof(short) || type == typeof(byte)) return "INT";
        if (type == typeof(long)) return "BIGINT";
        if (type == typeof(decimal)) return "DECIMAL(28,8)";
        if (type == typeof(double) || type == typeof(float)) return "FLOAT";
        if (type == typeof(bool)) return "BIT";
        if (type == typeof(DateTime)) return "DATETIME";
        return "NVARCHAR(MAX)";
    }

    // db: connection type, server, database (bracketed or not), user, password.
    static DbConnection Open(string[] db)
    {
        string database = (db[2] ?? "").Replace("[", "").Replace("]", "");
        DbConnection connection;
        if (db[0] == "SQLServer")
        {
            connection = new SqlConnection(new SqlConnectionStringBuilder { DataSource = db[1] ?? "", InitialCatalog = database, UserID = db[3] ?? "", Password = db[4] ?? "" }.ConnectionString);
        }
        else if (db[0] == "MySQL")
        {
            // The server may carry further parts, such as ";port=3306", as the MySQL class takes it.
            connection = new MySqlConnection("Server=" + db[1] + ";Database=" + database + ";User ID=" + db[3] + ";Password=" + db[4]);
        }
        else throw new NotSupportedException("The connection type " + db[0] + " is not offered by the stand-in.");
        connection.Open();
        return connection;
    }

    static DbDataAdapter Adapter(DbConnection connection, string query)
    {
        if (connection is SqlConnection) return new SqlDataAdapter(query, (SqlConnection)connection);
        return new MySqlDataAdapter(query, (MySqlConnection)connection);
    }
}
