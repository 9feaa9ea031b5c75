// Stand-in for the sanction-list provider's download server: a small HTTP server on a loopback
// port that serves one folder of list files.
//   ?username=&password=&path=          credential test: <result/> or <error><message/></error>
//   ?username=&password=&path=<folder>  index: <files><file type="data"><filename/></file></files>
//   ?username=&password=&path=<file>    the file; a missing X.zip is made from X.xml
// Usage: Reguvis.Stub.exe <port> <folder> <username> <password>
using System;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Net;
using System.Text;
using System.Xml.Linq;

namespace Reguvis.Stub
{
    public static class Program
    {
        public static void Main(string[] args)
        {
            var root = Path.GetFullPath(args[1]);
            var listener = new HttpListener();
            listener.Prefixes.Add($"http://localhost:{args[0]}/");
            listener.Start();
            while (true)
            {
                var context = listener.GetContext();
                try
                {
                    Answer(context, root, args[2], args[3]);
                }
                catch (Exception ex)
                {
                    Console.Error.WriteLine(ex);
                    context.Response.StatusCode = 500;
                }
                context.Response.Close();
            }
        }

        private static void Answer(HttpListenerContext context, string root, string username, string password)
        {
            var query = context.Request.QueryString;
            var path = (query["path"] ?? string.Empty).Trim('/');
            var full = Path.GetFullPath(Path.Combine(root, path));
            if (query["username"] != username || query["password"] != password)
            {
                Send(context, new XElement("error", new XElement("message", "Benutzername oder Kennwort ist falsch.")));
            }
            else if (path.Length == 0)
            {
                Send(context, new XElement("result", "OK"));
            }
            else if (!full.StartsWith(root))
            {
                context.Response.StatusCode = 404;
            }
            else if (Directory.Exists(full))
            {
                Send(context, new XElement("files", Directory.GetFiles(full, "*.xml").OrderBy(f => f).Select(f =>
                    new XElement("file", new XAttribute("type", "data"), new XElement("filename", Path.GetFileName(f))))));
            }
            else if (File.Exists(full))
            {
                Send(context, File.ReadAllBytes(full));
            }
            else if (Path.GetExtension(full) == ".zip" && File.Exists(Path.ChangeExtension(full, ".xml")))
            {
                var xml = Path.ChangeExtension(full, ".xml");
                using (var zip = new MemoryStream())
                {
                    using (var archive = new ZipArchive(zip, ZipArchiveMode.Create, true))
                    using (var entry = archive.CreateEntry(Path.GetFileName(xml)).Open())
                    using (var file = File.OpenRead(xml))
                    {
                        file.CopyTo(entry);
                    }
                    Send(context, zip.ToArray());
                }
            }
            else
            {
                context.Response.StatusCode = 404;
            }
        }

        private static void Send(HttpListenerContext context, XElement xml)
        {
            context.Response.ContentType = "text/xml; charset=utf-8";
            Send(context, Encoding.UTF8.GetBytes(xml.ToString()));
        }

        private static void Send(HttpListenerContext context, byte[] data)
        {
            context.Response.ContentLength64 = data.Length;
            context.Response.OutputStream.Write(data, 0, data.Length);
        }
    }
}
