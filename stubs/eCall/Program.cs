// Stand-in for the eCall SMS/FAX web service (the SOAP service that bradavel.references.ecall.eCall
// calls): takes the SOAP calls on http://127.0.0.1:<port>/ of its one account briraro / ecall. A call
// with another account, no recipient address or no message text is answered with the service's error
// code and text as a SOAP fault (11001 PermissionDenied, 11102 AdrAdCMissing, 11200 MsgNoCharacters),
// which the client raises as its call's error; any other call is stored as an .xml file in a folder,
// so a test can read it back, and answered ResponseCode 0 / ResponseText "OK".
// Usage: eCall <port> <folder>
using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Xml.Linq;

class Program
{
    static void Main(string[] args)
    {
        int port = int.Parse(args[0]);
        string folder = Path.GetFullPath(args[1]);
        Directory.CreateDirectory(folder);

        HttpListener listener = new HttpListener();
        listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
        listener.Start();
        while (true)
        {
            HttpListenerContext context = listener.GetContext();
            try
            {
                string request = new StreamReader(context.Request.InputStream, Encoding.UTF8).ReadToEnd();
                XElement call = XDocument.Parse(request).Descendants().FirstOrDefault(e => e.Name.LocalName == "Body")?.Elements().FirstOrDefault();
                if (call == null) throw new FormatException("no SOAP body");
                Func<string, string> value = n => call.Elements().FirstOrDefault(e => e.Name.LocalName == n)?.Value ?? "";
                if (value("AccountName") != "briraro" || value("AccountPassword") != "ecall") throw new ArgumentException("11001 PermissionDenied");
                if (value("Address") == "") throw new ArgumentException("11102 AdrAdCMissing");
                if (value("Message") == "") throw new ArgumentException("11200 MsgNoCharacters");

                string name = DateTime.UtcNow.ToString("yyyyMMddHHmmssfff") + "_" + call.Name.LocalName + "_" + Guid.NewGuid().ToString("N");
                File.WriteAllText(Path.Combine(folder, name + ".tmp"), request, Encoding.UTF8);
                File.Move(Path.Combine(folder, name + ".tmp"), Path.Combine(folder, name + ".xml"));

                XNamespace soap = "http://schemas.xmlsoap.org/soap/envelope/";
                XNamespace ns = call.Name.Namespace;
                string method = call.Name.LocalName;
                Answer(context, 200, new XDocument(new XElement(soap + "Envelope", new XAttribute(XNamespace.Xmlns + "soap", soap),
                    new XElement(soap + "Body", new XElement(ns + (method + "Response"), new XElement(ns + (method + "Result"),
                        new XElement(ns + "ResponseCode", 0), new XElement(ns + "ResponseText", "OK")))))).ToString());
            }
            catch (Exception ex)
            {
                Answer(context, 500, "<?xml version=\"1.0\" encoding=\"utf-8\"?><soap:Envelope xmlns:soap=\"http://schemas.xmlsoap.org/soap/envelope/\"><soap:Body><soap:Fault><faultcode>soap:Client</faultcode><faultstring>"
                    + System.Security.SecurityElement.Escape(ex.Message) + "</faultstring></soap:Fault></soap:Body></soap:Envelope>");
            }
        }
    }

    static void Answer(HttpListenerContext context, int status, string xml)
    {
        byte[] bytes = Encoding.UTF8.GetBytes(xml);
        context.Response.StatusCode = status;
        context.Response.ContentType = "text/xml; charset=utf-8";
        context.Response.ContentLength64 = bytes.Length;
        context.Response.OutputStream.Write(bytes, 0, bytes.Length);
        context.Response.Close();
    }
}
