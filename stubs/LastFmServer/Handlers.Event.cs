// Stand-in for Last.fm's event calls: event.getInfo (lineup, venue with its place, attendance),
// event.attend (the session's user's status), event.getShouts and event.shout (the shoutbox),
// event.share (to known users or e-mail addresses). Writes need a session.
using System;
using System.Linq;
using System.Xml.Linq;

namespace LastFmServer
{
    public static partial class Handlers
    {
        static readonly XNamespace geoPos = "http://www.w3.org/2003/01/geo/wgs84_pos#";

        [Method("event.getInfo")]
        static object EventGetInfo(Call call)
        {
            return EventXml(call, call.Data.FindEvent(call.Required("event")));
        }

        /// <summary>An event element; attendance counts the users attending (status 0).</summary>
        static XElement EventXml(Call call, MusicEvent ev)
        {
            return new XElement("event",
                new XElement("id", ev.Id),
                new XElement("title", ev.Title),
                new XElement("artists", ev.Artists.Select(a => new XElement("artist", a)), new XElement("headliner", ev.Headliner)),
                new XElement("venue",
                    new XElement("name", ev.Venue),
                    new XElement("location", new XElement("city", ev.City), new XElement("country", ev.Country),
                        new XElement(geoPos + "point", new XAttribute(XNamespace.Xmlns + "geo", geoPos), new XElement(geoPos + "lat", ev.Lat), new XElement(geoPos + "long", ev.Long)))),
                new XElement("startDate", SocialXml.Date(ev.Start)),
                new XElement("description", ev.Description),
                new XElement("attendance", ev.Attendance.Values.Count(s => s == 0)),
                new XElement("reviews", 0),
                new XElement("url", SocialXml.Url(call, "event", ev.Id.ToString())));
        }

        [Method("event.attend", NeedsSession = true, Write = true)]
        static object EventAttend(Call call)
        {
            MusicEvent ev = call.Data.FindEvent(call.Required("event"));
            int iStatus;
            if (!int.TryParse(call.Required("status"), out iStatus) || iStatus < 0 || iStatus > 2)
                throw new LfmException(6, "Invalid parameters - status must be 0, 1 or 2");
            ev.Attendance[call.User.Name] = iStatus;
            return null;
        }

        [Method("event.getShouts")]
        static object EventGetShouts(Call call)
        {
            MusicEvent ev = call.Data.FindEvent(call.Required("event"));
            return SocialXml.Paged(new XElement("shouts", new XAttribute("event", ev.Id)), call, 50, ev.Shouts,
                s => new XElement("shout", new XElement("body", s.Body), new XElement("author", s.Author), new XElement("date", SocialXml.Date(s.Date))));
        }

        [Method("event.shout", NeedsSession = true, Write = true)]
        static object EventShout(Call call)
        {
            MusicEvent ev = call.Data.FindEvent(call.Required("event"));
            ev.Shouts.Insert(0, new ShoutPost { Author = call.User.Name, Body = call.Required("message"), Date = DateTime.UtcNow });
            return null;
        }

        /// <summary>Up to 10 recipients, each a user of the service or an e-mail address.</summary>
        [Method("event.share", NeedsSession = true, Write = true)]
        static object EventShare(Call call)
        {
            call.Data.FindEvent(call.Required("event"));
            string[] recipients = call.Required("recipient").Split(',').Select(r => r.Trim()).ToArray();
            if (recipients.Length > 10 || recipients.Any(r => !r.Contains("@") && call.Data.FindUser(r) == null))
                throw new LfmException(6, "Invalid parameters - Invalid recipient");
            return null;
        }
    }
}
