// Stand-in for Last.fm's sign-in: auth.getToken, auth.getSession, auth.getMobileSession and the
// permission page (www.last.fm/api/auth/) where a GET grants a token for the first seeded user.
using System;
using System.Linq;
using System.Net;
using System.Text;
using System.Xml.Linq;

namespace LastFmServer
{
    public static partial class Handlers
    {
        static readonly TimeSpan tsTokenLifetime = TimeSpan.FromMinutes(60);

        [Method("auth.getToken", Signed = true)]
        static object AuthGetToken(Call call)
        {
            Token token = new Token { Value = Guid.NewGuid().ToString("N"), ApiKey = call["api_key"], Created = DateTime.Now };
            call.Data.Tokens.Add(token);
            return new XElement("token", token.Value);
        }

        [Method("auth.getSession", Signed = true)]
        static object AuthGetSession(Call call)
        {
            Token token = call.Data.Tokens.FirstOrDefault(t => t.Value == call.Required("token") && t.ApiKey == call["api_key"]);
            if (token == null) throw new LfmException(4, "Invalid authentication token supplied");
            if (token.Used || DateTime.Now - token.Created > tsTokenLifetime) throw new LfmException(15, "This token has expired");
            if (token.User == null) throw new LfmException(14, "This token has not been authorized");
            token.Used = true;
            return NewSession(call, token.User);
        }

        [Method("auth.getMobileSession", Signed = true, Write = true)]
        static object AuthGetMobileSession(Call call)
        {
            string strUser = call.Required("username");
            User user = call.Data.FindUser(strUser);
            if (user == null || call.Required("authToken") != Program.Md5(strUser + Program.Md5(user.Password)))
                throw new LfmException(4, "Invalid authentication token supplied");
            return NewSession(call, user.Name);
        }

        static XElement NewSession(Call call, string strUser)
        {
            SessionInfo session = new SessionInfo { Key = Guid.NewGuid().ToString("N"), User = strUser, ApiKey = call["api_key"] };
            call.Data.Sessions.Add(session);
            // Subscriber is always 0 here, whatever the account. Last.fm reports the user's real
            // subscriber status.
            return new XElement("session", new XElement("name", session.User), new XElement("key", session.Key), new XElement("subscriber", 0));
        }

        /// <summary>The permission page: a GET with api_key and token grants the token for the first seeded user.</summary>
        [Route("/api/auth/")]
        static void AuthGrant(HttpListenerContext ctx, Data data)
        {
            string strText;
            lock (data)
            {
                Application app = data.Applications.FirstOrDefault(a => a.ApiKey == ctx.Request.QueryString["api_key"]);
                Token token = data.Tokens.FirstOrDefault(t => t.Value == ctx.Request.QueryString["token"] && !t.Used);
                if (app == null || token == null || token.ApiKey != app.ApiKey)
                {
                    ctx.Response.StatusCode = 400;
                    strText = "Invalid application or token.";
                }
                else
                {
                    // Nobody signs in and nobody confirms. Any GET with a matching api_key and an
                    // unused token binds the token to data.Users[0]. On Last.fm, the signed-in
                    // user has to approve the application on this page.
                    token.User = data.Users[0].Name;
                    strText = token.User + " granted " + app.Name + " access to the account.";
                }
            }
            Console.WriteLine("  " + strText);
            byte[] bPage = Encoding.UTF8.GetBytes("<html><body><p>" + WebUtility.HtmlEncode(strText) + "</p></body></html>");
            ctx.Response.ContentType = "text/html; charset=utf-8";
            ctx.Response.OutputStream.Write(bPage, 0, bPage.Length);
            ctx.Response.Close();
        }
    }
}
