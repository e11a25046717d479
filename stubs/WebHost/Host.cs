// A stand-in for xsp4 (Debian's xsp 4.2 fails to start on Mono 6.8, mono/mono#18500): serves an
// ASP.NET site folder on ADDRESS:PORT through System.Web's hosting API and HttpListener.
// Start: mono WebHost.exe --root DIR [--address 127.0.0.1] [--port 8090]
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Threading;
using System.Web;
using System.Web.Hosting;

namespace WebHost
{
    /// <summary>
    /// Serves a site folder over HttpListener. Main copies its own assembly into the site's bin and
    /// creates the site's application domain with a SiteHost in it. It then pings that host every
    /// second and builds a new domain and host whenever the old domain unloads. SiteHost accepts
    /// requests on one thread and runs each request on the thread pool through
    /// ListenerWorkerRequest. That class reads the whole request body up front and buffers the
    /// whole response until EndOfRequest.
    /// </summary>
    public static class Program
    {
        public static int Main(string[] args)
        {
            string root = null, address = "127.0.0.1"; int port = 8090;
            for (int i = 0; i + 1 < args.Length; i += 2)
            {
                if (args[i] == "--root") root = args[i + 1];
                else if (args[i] == "--address") address = args[i + 1];
                else if (args[i] == "--port") port = int.Parse(args[i + 1]);
            }
            if (root == null) { Console.Error.WriteLine("usage: WebHost.exe --root DIR [--address 127.0.0.1] [--port 8090]"); return 2; }
            root = Path.GetFullPath(root);
            // The site's application domain loads this host from the site's bin.
            string self = typeof(Program).Assembly.Location, inBin = Path.Combine(root, "bin", Path.GetFileName(self));
            Directory.CreateDirectory(Path.GetDirectoryName(inBin));
            if (!File.Exists(inBin) || File.GetLastWriteTimeUtc(inBin) != File.GetLastWriteTimeUtc(self)) File.Copy(self, inBin, true);
            // The site's domain restarts when its bin or web.config changes: the host starts again.
            for (bool first = true; ; first = false)
            {
                var host = (SiteHost)ApplicationHost.CreateApplicationHost(typeof(SiteHost), "/", root);
                host.Start(address, port, root);
                if (first) Console.WriteLine("Listening on http://" + address + ":" + port + "/, root " + root);
                try { while (true) { Thread.Sleep(1000); host.Ping(); } }
                catch (AppDomainUnloadedException) { }
                catch (System.Runtime.Remoting.RemotingException) { }
            }
        }
    }

    public class SiteHost : MarshalByRefObject, IRegisteredObject
    {
        HttpListener mListener;
        public override object InitializeLifetimeService() { return null; }
        public void Ping() { }
        public void Stop(bool immediate) { mListener.Close(); HostingEnvironment.UnregisterObject(this); }

        public void Start(string address, int port, string root)
        {
            mListener = new HttpListener();
            mListener.Prefixes.Add("http://" + address + ":" + port + "/");
            mListener.Start();
            HostingEnvironment.RegisterObject(this);
            new Thread(() =>
            {
                while (true)
                {
                    HttpListenerContext ctx;
                    try { ctx = mListener.GetContext(); } catch (Exception) { return; }
                    ThreadPool.QueueUserWorkItem(_ =>
                    {
                        try { HttpRuntime.ProcessRequest(new ListenerWorkerRequest(ctx, root)); }
                        catch (Exception ex) { Console.Error.WriteLine(ex); ctx.Response.StatusCode = 500; ctx.Response.Close(); }
                    });
                }
            }) { IsBackground = true }.Start();
        }
    }

    class ListenerWorkerRequest : HttpWorkerRequest
    {
        readonly HttpListenerContext mCtx;
        readonly string mRoot, mPath, mQuery;
        readonly byte[] mBody;
        readonly MemoryStream mOut = new MemoryStream();
        readonly List<KeyValuePair<string, string>> mHeaders = new List<KeyValuePair<string, string>>();
        int mStatus = 200; string mStatusText = "OK";

        public ListenerWorkerRequest(HttpListenerContext ctx, string root)
        {
            mCtx = ctx; mRoot = root;
            string raw = ctx.Request.RawUrl; int q = raw.IndexOf('?');
            mPath = HttpUtility.UrlDecode(q < 0 ? raw : raw.Substring(0, q));
            mQuery = q < 0 ? "" : raw.Substring(q + 1);
            if (mPath.EndsWith("/") && File.Exists(MapPath(mPath + "Default.aspx"))) mPath += "Default.aspx";
            using (var ms = new MemoryStream()) { ctx.Request.InputStream.CopyTo(ms); mBody = ms.ToArray(); }
        }

        public override string GetUriPath() { return mPath; }
        public override string GetQueryString() { return mQuery; }
        public override string GetRawUrl() { return mCtx.Request.RawUrl; }
        public override string GetHttpVerbName() { return mCtx.Request.HttpMethod; }
        public override string GetHttpVersion() { return "HTTP/" + mCtx.Request.ProtocolVersion; }
        public override string GetRemoteAddress() { return mCtx.Request.RemoteEndPoint.Address.ToString(); }
        public override int GetRemotePort() { return mCtx.Request.RemoteEndPoint.Port; }
        public override string GetLocalAddress() { return mCtx.Request.LocalEndPoint.Address.ToString(); }
        public override int GetLocalPort() { return mCtx.Request.LocalEndPoint.Port; }
        public override string GetServerName() { return mCtx.Request.Url.Host; }
        public override string GetAppPath() { return "/"; }
        public override string GetAppPathTranslated() { return mRoot + Path.DirectorySeparatorChar; }
        public override string GetFilePath() { return mPath; }
        public override string GetFilePathTranslated() { return MapPath(mPath); }
        public override string GetPathInfo() { return ""; }
        public override string MapPath(string virtualPath) { return Path.Combine(mRoot, (virtualPath ?? "").TrimStart('/', '~').Replace('/', Path.DirectorySeparatorChar)); }
        public override string GetKnownRequestHeader(int index) { return mCtx.Request.Headers[GetKnownRequestHeaderName(index)]; }
        public override string GetUnknownRequestHeader(string name) { return mCtx.Request.Headers[name]; }
        public override string[][] GetUnknownRequestHeaders()
        {
            var l = new List<string[]>();
            foreach (string k in mCtx.Request.Headers.AllKeys)
                if (GetKnownRequestHeaderIndex(k) < 0) l.Add(new[] { k, mCtx.Request.Headers[k] });
            return l.ToArray();
        }
        public override byte[] GetPreloadedEntityBody() { return mBody; }
        public override int GetPreloadedEntityBodyLength() { return mBody.Length; }
        public override int GetTotalEntityBodyLength() { return mBody.Length; }
        public override bool IsEntireEntityBodyIsPreloaded() { return true; }
        public override int ReadEntityBody(byte[] buffer, int size) { return 0; }

        public override void SendStatus(int statusCode, string statusDescription) { mStatus = statusCode; mStatusText = statusDescription; }
        public override void SendKnownResponseHeader(int index, string value) { SendUnknownResponseHeader(GetKnownResponseHeaderName(index), value); }
        public override void SendUnknownResponseHeader(string name, string value) { mHeaders.Add(new KeyValuePair<string, string>(name, value)); }
        public override void SendResponseFromMemory(byte[] data, int length) { mOut.Write(data, 0, length); }
        public override void SendResponseFromFile(string filename, long offset, long length)
        {
            using (var f = File.OpenRead(filename)) { f.Position = offset; var b = new byte[length < 0 ? f.Length - offset : length]; int n = f.Read(b, 0, b.Length); mOut.Write(b, 0, n); }
        }
        public override void SendResponseFromFile(IntPtr handle, long offset, long length) { throw new NotSupportedException(); }
        public override void FlushResponse(bool finalFlush) { }
        public override void EndOfRequest()
        {
            var r = mCtx.Response;
            try
            {
                r.StatusCode = mStatus; r.StatusDescription = mStatusText;
                foreach (var h in mHeaders)
                {
                    switch (h.Key.ToLowerInvariant())
                    {
                        case "content-length": case "transfer-encoding": case "connection": case "keep-alive": break;
                        case "content-type": r.ContentType = h.Value; break;
                        default: r.AddHeader(h.Key, h.Value); break;
                    }
                }
                r.ContentLength64 = mOut.Length;
                if (mCtx.Request.HttpMethod != "HEAD") mOut.WriteTo(r.OutputStream);
            }
            finally { r.Close(); }
        }
    }
}
