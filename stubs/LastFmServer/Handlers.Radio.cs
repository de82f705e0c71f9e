// Stand-in for Last.fm radio over API 2.0: radio.tune and radio.getPlaylist (an xspf playlist of
// the tuned station), and the stream URLs the playlists of both protocols hand out, whose GET
// answers a short tone as WAV and marks the track as streamed to the session of the cookie.
using System;
using System.IO;
using System.Net;
using System.Text;
using System.Xml.Linq;

namespace LastFmServer
{
    public static partial class Handlers
    {
        static readonly XNamespace xspf = "http://xspf.org/ns/0/";

        [Method("radio.tune", NeedsSession = true, Write = true)]
        static object RadioTune(Call call)
        {
            RadioSession rs = call.Data.FindRadioSession(call["sk"]);
            if (rs == null)
            {
                rs = new RadioSession { Key = call["sk"], User = call.User.Name };
                call.Data.RadioSessions.Add(rs);
            }
            call.Data.Tune(rs, call.Required("station"));
            return new XElement("station",
                new XElement("type", rs.StationType),
                new XElement("name", rs.StationName),
                new XElement("url", call.BaseUrl + "listen/" + rs.StationPath),
                new XElement("supportsdiscovery", rs.SupportsDiscovery ? 1 : 0));
        }

        [Method("radio.getPlaylist", NeedsSession = true)]
        static object RadioGetPlaylist(Call call)
        {
            RadioSession rs = call.Data.FindRadioSession(call["sk"]);
            if (rs == null || rs.Tracks == null) throw new LfmException(25, "Radio Not Found - Tune a station first");
            return Xspf(call.Data, rs, call.BaseUrl, call["discovery"] == "1");
        }

        /// <summary>An xspf playlist of the station's next tracks, located on this server.</summary>
        static XElement Xspf(Data data, RadioSession rs, string strBaseUrl, bool bDiscovery)
        {
            XElement xTrackList = new XElement(xspf + "trackList");
            foreach (int iId in data.HandOut(rs, bDiscovery))
            {
                Track track = data.RadioStreams[iId];
                xTrackList.Add(new XElement(xspf + "track",
                    new XElement(xspf + "location", strBaseUrl + "radio/stream/" + iId + ".wav"),
                    new XElement(xspf + "title", track.Name),
                    new XElement(xspf + "identifier", iId),
                    new XElement(xspf + "album", track.Album == null ? "" : track.Album.Name),
                    new XElement(xspf + "creator", track.Artist.Name),
                    new XElement(xspf + "duration", track.Duration * 1000)));
            }
            return new XElement(xspf + "playlist", new XAttribute("version", 1),
                new XElement(xspf + "title", rs.StationName), new XElement(xspf + "creator", "Last.fm"), xTrackList);
        }

        /// <summary>radio/stream/ID.wav: one second of a 440 Hz tone, 8 kHz 16-bit mono.</summary>
        [Route("/radio/stream/")]
        static void RadioStream(HttpListenerContext ctx, Data data)
        {
            int iId;
            bool bFound;
            lock (data)
            {
                bFound = int.TryParse(Path.GetFileNameWithoutExtension(ctx.Request.Url.AbsolutePath), out iId) && iId >= 0 && iId < data.RadioStreams.Count;
                string strCookie = ctx.Request.Headers["Cookie"] ?? "";
                RadioSession rs = strCookie.StartsWith("session=") ? data.FindRadioSession(strCookie.Substring(8)) : null;
                if (bFound && rs != null) rs.Streamed = data.RadioStreams[iId];
            }
            if (!bFound)
            {
                ctx.Response.StatusCode = 404;
                ctx.Response.Close();
                return;
            }

            const int iRate = 8000;
            MemoryStream ms = new MemoryStream();
            BinaryWriter bw = new BinaryWriter(ms);
            bw.Write(Encoding.ASCII.GetBytes("RIFF"));
            bw.Write(36 + iRate * 2);
            bw.Write(Encoding.ASCII.GetBytes("WAVEfmt "));
            bw.Write(16);
            bw.Write((short)1);
            bw.Write((short)1);
            bw.Write(iRate);
            bw.Write(iRate * 2);
            bw.Write((short)2);
            bw.Write((short)16);
            bw.Write(Encoding.ASCII.GetBytes("data"));
            bw.Write(iRate * 2);
            // The body is one second of tone whatever the track or its duration, while Last.fm
            // streamed each track's own audio as MP3.
            for (int i = 0; i < iRate; i++)
                bw.Write((short)(8000 * Math.Sin(2 * Math.PI * 440 * i / iRate)));
            bw.Flush();
            Answer(ctx, "audio/wav", ms.ToArray());
        }

        static void Answer(HttpListenerContext ctx, string strContentType, byte[] bContent)
        {
            ctx.Response.ContentType = strContentType;
            ctx.Response.ContentLength64 = bContent.Length;
            ctx.Response.OutputStream.Write(bContent, 0, bContent.Length);
            ctx.Response.Close();
        }
    }
}
