// Stand-in for the upload, metrics, update and connectivity-check servers that the add-in and
// the service call. It listens on 127.0.0.1 only:
//   POST any path ?key=NAME  -> the body is stored as STORE/NAME, 200
//   GET  /metrics/...        -> the request's path and query are appended to STORE/metrics.log, 200
//   GET  /                   -> 200 (the connectivity checks)
//   GET  /NAME               -> the file UPDATES/NAME, or 404 when it is not there
// Usage: StandInServer.exe PORT STORE_FOLDER UPDATES_FOLDER
using System;
using System.IO;
using System.Net;
using System.Text;
using System.Threading;

static class StandInServer
{
    static void Main(string[] args)
    {
        int port = int.Parse(args[0]);
        string store = Directory.CreateDirectory(args[1]).FullName;
        string updates = Directory.CreateDirectory(args[2]).FullName;
        HttpListener listener = new HttpListener();
        listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
        listener.Start();
        Console.WriteLine("listening on 127.0.0.1:" + port);
        while (true)
        {
            HttpListenerContext context = listener.GetContext();
            // Each request on its own thread, so that a slow client holds up no other.
            ThreadPool.QueueUserWorkItem(delegate
            {
                try
                {
                    Handle(context, store, updates);
                }
                catch (Exception e)
                {
                    Console.WriteLine(e.Message);
                    context.Response.StatusCode = 500;
                }
                context.Response.Close();
            });
        }
    }

    static void Handle(HttpListenerContext context, string store, string updates)
    {
        HttpListenerRequest request = context.Request;
        string path = Uri.UnescapeDataString(request.Url.AbsolutePath);
        Console.WriteLine(request.HttpMethod + " " + request.Url.PathAndQuery);
        Console.Out.Flush();
        if (request.HttpMethod == "POST")
        {
            string key = Path.GetFileName(request.QueryString["key"] ?? "upload");
            // Written under another name first, so that a stored file is always whole.
            string part = Path.Combine(store, key + ".part");
            using (FileStream file = File.Create(part))
            {
                request.InputStream.CopyTo(file);
            }
            File.Delete(Path.Combine(store, key));
            File.Move(part, Path.Combine(store, key));
            Reply(context, 200, Encoding.UTF8.GetBytes("stored " + key));
        }
        else if (path.StartsWith("/metrics/"))
        {
            lock (store)
            {
                File.AppendAllText(Path.Combine(store, "metrics.log"), request.Url.PathAndQuery + Environment.NewLine);
            }
            Reply(context, 200, Encoding.UTF8.GetBytes("{}"));
        }
        else if (path == "/")
        {
            Reply(context, 200, Encoding.UTF8.GetBytes("online"));
        }
        else
        {
            string file = Path.Combine(updates, path.TrimStart('/'));
            if (File.Exists(file))
            {
                Reply(context, 200, File.ReadAllBytes(file));
            }
            else
            {
                Reply(context, 404, new byte[0]);
            }
        }
    }

    static void Reply(HttpListenerContext context, int status, byte[] body)
    {
        context.Response.StatusCode = status;
        context.Response.ContentLength64 = body.Length;
        context.Response.OutputStream.Write(body, 0, body.Length);
    }
}
