// Stand-in for the Last.fm web service (ws.audioscrobbler.com and the www.last.fm permission
// page): an HttpListener on 127.0.0.1:PORT that answers the API 2.0 methods from the in-memory
// data seeded from seed.xml. Start: mono LastFmServer.exe PORT
// Methods are static methods of the partial class Handlers marked [Method("group.name")];
// other paths are static methods marked [Route("/path/")]. Both are found by reflection.
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.IO;
using System.Linq;
using System.Net;
using System.Reflection;
using System.Security.Cryptography;
using System.Text;
using System.Threading;
using System.Web;
using System.Xml.Linq;

namespace LastFmServer
{
    /// <summary>Marks a handler of an API 2.0 method: static object X(Call call).</summary>
    [AttributeUsage(AttributeTargets.Method)]
    public class MethodAttribute : Attribute
    {
        public MethodAttribute(string name) { Name = name; }
        public string Name { get; private set; }
        /// <summary>The call must carry a valid api_sig.</summary>
        public bool Signed { get; set; }
        /// <summary>The call must carry a valid session key (sk); implies Signed.</summary>
        public bool NeedsSession { get; set; }
        /// <summary>The call changes data and must come as POST.</summary>
        public bool Write { get; set; }
    }

    /// <summary>Marks a handler of other paths (prefix match): static void X(HttpListenerContext ctx, Data data).</summary>
    [AttributeUsage(AttributeTargets.Method)]
    public class RouteAttribute : Attribute
    {
        public RouteAttribute(string path) { Path = path; }
        public string Path { get; private set; }
    }

    /// <summary>An answer in the service's error form: lfm status="failed" with error code.</summary>
    public class LfmException : Exception
    {
        public LfmException(int code, string message) : base(message) { Code = code; }
        public int Code { get; private set; }
    }

    /// <summary>One API 2.0 call as a handler sees it.</summary>
    public class Call
    {
        public Data Data;
        public NameValueCollection Params;
        /// <summary>The user of the call's session (sk), or null.</summary>
        public User User;
        /// <summary>http://127.0.0.1:PORT/ of this server, for URLs in answers.</summary>
        public string BaseUrl;

        /// <summary>A parameter or null.</summary>
        public string this[string name] { get { return Params[name]; } }

        /// <summary>A parameter that must be there, else error 6.</summary>
        public string Required(string name)
        {
            string strValue = Params[name];
            if (string.IsNullOrEmpty(strValue)) throw new LfmException(6, "Invalid parameters - Your request is missing a required parameter: " + name);
            return strValue;
        }

        /// <summary>A number parameter, or the default when it is missing or not positive.</summary>
        public int Int(string name, int iDefault)
        {
            int iValue;
            return int.TryParse(Params[name], out iValue) && iValue > 0 ? iValue : iDefault;
        }
    }

    public static partial class Handlers
    {
    }

    public static class Program
    {
        static readonly Dictionary<string, KeyValuePair<MethodAttribute, MethodInfo>> methods = new Dictionary<string, KeyValuePair<MethodAttribute, MethodInfo>>(StringComparer.OrdinalIgnoreCase);
        static readonly List<KeyValuePair<string, MethodInfo>> routes = new List<KeyValuePair<string, MethodInfo>>();
        static Data data;

        public static int Main(string[] args)
        {
            int iPort = args.Length > 0 ? int.Parse(args[0]) : 8765;
            data = new Data(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "seed.xml"));

            foreach (MethodInfo mi in typeof(Program).Assembly.GetTypes().SelectMany(t => t.GetMethods(BindingFlags.Static | BindingFlags.Public | BindingFlags.NonPublic)))
            {
                MethodAttribute ma = mi.GetCustomAttribute<MethodAttribute>();
                if (ma != null) methods.Add(ma.Name, new KeyValuePair<MethodAttribute, MethodInfo>(ma, mi));
                RouteAttribute ra = mi.GetCustomAttribute<RouteAttribute>();
                if (ra != null) routes.Add(new KeyValuePair<string, MethodInfo>(ra.Path, mi));
            }

            HttpListener listener = new HttpListener();
            listener.Prefixes.Add("http://127.0.0.1:" + iPort + "/");
            listener.Start();
            Console.WriteLine("Listening on http://127.0.0.1:" + iPort + "/");
            while (true)
            {
                HttpListenerContext ctx = listener.GetContext();
                ThreadPool.QueueUserWorkItem(_ => Handle(ctx));
            }
        }

        static void Handle(HttpListenerContext ctx)
        {
            try
            {
                string strPath = ctx.Request.Url.AbsolutePath;
                if (strPath == "/2.0/" || strPath == "/2.0")
                {
                    Answer20(ctx);
                    return;
                }
                Console.WriteLine("{0} {1}", ctx.Request.HttpMethod, ctx.Request.RawUrl);
                KeyValuePair<string, MethodInfo> route = routes.Where(r => strPath.StartsWith(r.Key, StringComparison.OrdinalIgnoreCase)).OrderByDescending(r => r.Key.Length).FirstOrDefault();
                if (route.Value == null)
                {
                    ctx.Response.StatusCode = 404;
                    ctx.Response.Close();
                    return;
                }
                route.Value.Invoke(null, new object[] { ctx, data });
            }
            catch (Exception ex)
            {
                Console.WriteLine("  failed: " + ex);
                try { ctx.Response.StatusCode = 500; ctx.Response.Close(); } catch (Exception) { }
            }
        }

        static void Answer20(HttpListenerContext ctx)
        {
            NameValueCollection nvc;
            if (ctx.Request.HttpMethod == "POST")
            {
                using (StreamReader sr = new StreamReader(ctx.Request.InputStream, ctx.Request.ContentEncoding ?? Encoding.UTF8))
                {
                    nvc = HttpUtility.ParseQueryString(sr.ReadToEnd(), ctx.Request.ContentEncoding ?? Encoding.UTF8);
                }
            }
            else
            {
                nvc = HttpUtility.ParseQueryString(ctx.Request.Url.Query, Encoding.UTF8);
            }
            Console.WriteLine("{0} {1} {2}", ctx.Request.HttpMethod, ctx.Request.Url.AbsolutePath, string.Join("&", nvc.AllKeys.Select(k => k + "=" + nvc[k])));

            XElement xAnswer;
            int iStatus = 200;
            try
            {
                object oContent;
                lock (data)
                {
                    oContent = Dispatch(ctx, nvc);
                }
                xAnswer = new XElement("lfm", new XAttribute("status", "ok"), oContent);
            }
            catch (LfmException ex)
            {
                Console.WriteLine("  error {0}: {1}", ex.Code, ex.Message);
                iStatus = 400;
                xAnswer = new XElement("lfm", new XAttribute("status", "failed"),
                    new XElement("error", new XAttribute("code", ex.Code), ex.Message));
            }

            byte[] bAnswer = Encoding.UTF8.GetBytes(new XDeclaration("1.0", "utf-8", null) + "\n" + xAnswer);
            ctx.Response.StatusCode = iStatus;
            ctx.Response.ContentType = "text/xml; charset=utf-8";
            ctx.Response.ContentLength64 = bAnswer.Length;
            ctx.Response.OutputStream.Write(bAnswer, 0, bAnswer.Length);
            ctx.Response.Close();
        }

        static object Dispatch(HttpListenerContext ctx, NameValueCollection nvc)
        {
            KeyValuePair<MethodAttribute, MethodInfo> method;
            if (nvc["method"] == null || !methods.TryGetValue(nvc["method"], out method))
                throw new LfmException(3, "Invalid Method - No method with that name in this package");

            Application app = data.Applications.FirstOrDefault(a => a.ApiKey == nvc["api_key"]);
            if (app == null) throw new LfmException(10, "Invalid API key - You must be granted a valid key by last.fm");

            MethodAttribute ma = method.Key;
            if ((ma.Signed || ma.NeedsSession) && !string.Equals(nvc["api_sig"], Signature(nvc, app.Secret), StringComparison.OrdinalIgnoreCase))
                throw new LfmException(13, "Invalid method signature supplied");
            if (ma.Write && ctx.Request.HttpMethod != "POST")
                throw new LfmException(6, "Invalid parameters - This method must be called with POST");

            Call call = new Call { Data = data, Params = nvc, BaseUrl = "http://" + ctx.Request.Url.Authority + "/" };
            SessionInfo session = nvc["sk"] == null ? null : data.Sessions.FirstOrDefault(s => s.Key == nvc["sk"] && s.ApiKey == app.ApiKey);
            if (session != null) call.User = data.FindUser(session.User);
            if (ma.NeedsSession && call.User == null)
                throw new LfmException(9, "Invalid session key - Please re-authenticate");

            try
            {
                return method.Value.Invoke(null, new object[] { call });
            }
            catch (TargetInvocationException ex)
            {
                if (ex.InnerException is LfmException) throw ex.InnerException;
                throw;
            }
        }

        /// <summary>md5 of the parameters sorted by name as name+value (without api_sig, format, callback), then the secret.</summary>
        public static string Signature(NameValueCollection nvc, string strSecret)
        {
            StringBuilder sb = new StringBuilder();
            foreach (string strKey in nvc.AllKeys.Where(k => k != "api_sig" && k != "format" && k != "callback").OrderBy(k => k, StringComparer.Ordinal))
                sb.Append(strKey).Append(nvc[strKey]);
            return Md5(sb + strSecret);
        }

        /// <summary>32 lower-case hex digits of the md5 of the text's UTF-8 bytes.</summary>
        public static string Md5(string strText)
        {
            using (MD5 md5 = MD5.Create())
            {
                return string.Concat(md5.ComputeHash(Encoding.UTF8.GetBytes(strText)).Select(b => b.ToString("x2")));
            }
        }
    }
}
