// Stand-in for the data services that bradavel.data calls: the SOAP web services SQLServer and MySQL
// (clients in bradavel.data/src/webservices/bradavel/_data) and the WCF service of the contract proxy.Idata
// (client in bradavel.data/src/proxy, basicHttpBinding). Answers their calls on http://127.0.0.1:<port>/, any
// path, by running the query on the server the call names (the SQL Server stand-in through SqlClient,
// MariaDB through MySql.Data) and returning the rows the way those services do: a DataTable or
// DataSet as schema and diffgram. Any error goes back as a SOAP fault.
// Offered: Initialize, the GetDataTable and GetDataSet calls, ExecuteQuery, and of the WCF service
// GetValue, SaveData (the sent changes through a command builder on the query) and WriteDataTableToSQL.
// Usage: mono DataServices.exe <port>
using System;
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
            // The service writes the table with bradavel.data's own SQL Server class.
            result = new bradavel.data.sqlserver.clsSQLServer(db[1], (db[2] ?? "").Replace("[", "").Replace("]", ""), db[3], db[4]).WriteDataTableToSQL(
                Received(call.Element(XName.Get("_DataTableSOURCE", ns))), arg("_DatabaseTARGET"), arg("_SchemaTARGET"), arg("_TableTARGET"), arg("_WithIdentityInsert") == "true",
                arg("_WithDelete") == "true", arg("_WithDrop") == "true", null, call.Element(XName.Get("_ExcludedColumnsForUpdate", ns)).Elements().Select(e => e.Value).ToArray());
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
