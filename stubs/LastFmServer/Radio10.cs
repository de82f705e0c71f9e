// Stand-in for Last.fm's radio protocol 1.0 (ws.audioscrobbler.com/radio/): the handshake checks
// the user's password hash and hands out a radio session; adjust.php tunes it to a lastfm://
// station; xspf.php hands out a playlist of it; np.php names the track last streamed to it.
// Answers are key=value lines as the 1.0 protocol has them.
using System;
using System.Net;
using System.Text;
using System.Xml.Linq;

namespace LastFmServer
{
    public static partial class Handlers
    {
        [Route("/radio/handshake.php")]
        static void Radio10Handshake(HttpListenerContext ctx, Data data)
        {
            string strText;
            lock (data)
            {
                User user = data.FindUser(ctx.Request.QueryString["username"] ?? "");
                if (user == null || !string.Equals(ctx.Request.QueryString["passwordmd5"], Program.Md5(user.Password), StringComparison.OrdinalIgnoreCase))
                {
                    strText = "session=FAILED\nmsg=Bad authentication\n";
                }
                else
                {
                    RadioSession rs = new RadioSession { Key = Guid.NewGuid().ToString("N"), User = user.Name };
                    data.RadioSessions.Add(rs);
                    // The handshake always sends subscriber=0 here, whatever the account, while
                    // Last.fm's service sent 1 for paying subscribers; base_url is the host and
                    // port that this request reached, so the client's later calls come back to
                    // this server.
                    strText = "session=" + rs.Key + "\nsubscriber=0\nbase_url=" + ctx.Request.Url.Authority + "\nbase_path=/radio\n";
                }
            }
            Answer(ctx, "text/plain; charset=utf-8", Encoding.UTF8.GetBytes(strText));
        }

        /// <summary>Errors: 1 not enough content, 4 station not available, 7 no such session.</summary>
        [Route("/radio/adjust.php")]
        static void Radio10Adjust(HttpListenerContext ctx, Data data)
        {
            string strText;
            lock (data)
            {
                RadioSession rs = data.FindRadioSession(ctx.Request.QueryString["session"]);
                try
                {
                    if (rs == null) strText = "response=FAILED\nerror=7\n";
                    else
                    {
                        data.Tune(rs, ctx.Request.QueryString["url"] ?? "");
                        strText = "response=OK\nurl=http://" + ctx.Request.Url.Authority + "/listen/" + rs.StationPath + "\nstationname=" + rs.StationName + "\n";
                    }
                }
                catch (LfmException ex)
                {
                    strText = "response=FAILED\nerror=" + (ex.Code == 20 ? 1 : 4) + "\n";
                }
            }
            Answer(ctx, "text/plain; charset=utf-8", Encoding.UTF8.GetBytes(strText));
        }

        [Route("/radio/xspf.php")]
        static void Radio10Playlist(HttpListenerContext ctx, Data data)
        {
            XElement xPlaylist = null;
            lock (data)
            {
                RadioSession rs = data.FindRadioSession(ctx.Request.QueryString["sk"]);
                if (rs != null && rs.Tracks != null) xPlaylist = Xspf(data, rs, "http://" + ctx.Request.Url.Authority + "/", ctx.Request.QueryString["discovery"] == "1");
            }
            if (xPlaylist == null) ctx.Response.StatusCode = 400;
            Answer(ctx, "text/xml; charset=utf-8", Encoding.UTF8.GetBytes(xPlaylist == null ? "No station tuned." : xPlaylist.ToString()));
        }

        [Route("/radio/np.php")]
        static void Radio10NowPlaying(HttpListenerContext ctx, Data data)
        {
            string strText;
            lock (data)
            {
                RadioSession rs = data.FindRadioSession(ctx.Request.QueryString["session"]);
                Track track = rs == null ? null : rs.Streamed;
                strText = track == null ? "streaming=false\n" :
                    "streaming=true\nartist=" + track.Artist.Name + "\ntrack=" + track.Name + "\nalbum=" + (track.Album == null ? "" : track.Album.Name) +
                    "\ntrackduration=" + track.Duration + "\nstation=" + rs.StationName + "\n";
            }
            Answer(ctx, "text/plain; charset=utf-8", Encoding.UTF8.GetBytes(strText));
        }
    }
}
