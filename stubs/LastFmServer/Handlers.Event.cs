// Stand-in for Last.fm's event calls: event.getInfo (lineup, venue with its place, attendance),
// event.attend (the session's user's status), event.getShouts and event.shout (the shoutbox),
// event.share (to known users or e-mail addresses). Writes need a session.
using System;
using System.Xml.Linq;

namespace LastFmServer
{
    public static partial class Handlers
    {
        [Method("event.getInfo")]
        static object EventGetInfo(Call call)
        {
            return EventElement(call, call.Data.FindEvent(call.Required("event")));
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
            return ShoutsElement(call, ev.Shouts, new XAttribute("event", ev.Id));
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
            return ShareItem(call, call.Data.FindEvent(call.Required("event")));
        }
    }
}
