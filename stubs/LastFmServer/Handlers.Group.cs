// Stand-in for Last.fm's group calls: group.getMembers, group.getWeeklyChartList (the weeks since
// the group began) and the weekly artist, album and track charts, counted from the plays of the
// members who had joined by the end of the week (the latest week when none is asked for).
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;

namespace LastFmServer
{
    public static partial class Handlers
    {
        [Method("group.getMembers")]
        static object GroupGetMembers(Call call)
        {
            Group group = call.Data.FindGroup(call.Required("group"));
            return PagedElement(call, "members", group.Members, 50, m => UserElement(call, m.User), new XAttribute("for", group.Name));
        }

        [Method("group.getWeeklyChartList")]
        static object GroupGetWeeklyChartList(Call call)
        {
            Group group = call.Data.FindGroup(call.Required("group"));
            return new XElement("weeklychartlist", new XAttribute("group", group.Name),
                Data.ChartWeeks(group).Select(w => new XElement("chart", new XAttribute("from", SocialXml.UnixTime(w.Key)), new XAttribute("to", SocialXml.UnixTime(w.Value)))));
        }

        [Method("group.getWeeklyArtistChart")]
        static object GroupGetWeeklyArtistChart(Call call)
        {
            return GroupChart(call, "weeklyartistchart", t => t.Artist);
        }

        [Method("group.getWeeklyAlbumChart")]
        static object GroupGetWeeklyAlbumChart(Call call)
        {
            return GroupChart(call, "weeklyalbumchart", t => t.Album);
        }

        [Method("group.getWeeklyTrackChart")]
        static object GroupGetWeeklyTrackChart(Call call)
        {
            return GroupChart(call, "weeklytrackchart", t => t);
        }

        /// <summary>The chart of the from and to parameters, else of the latest week.</summary>
        static XElement GroupChart<T>(Call call, string strList, Func<Track, T> key)
        {
            Group group = call.Data.FindGroup(call.Required("group"));
            KeyValuePair<DateTime, DateTime> week = Data.ChartWeeks(group).LastOrDefault();
            if (call["from"] != null || call["to"] != null)
                week = new KeyValuePair<DateTime, DateTime>(SocialXml.FromUnixTime(call.Required("from")), SocialXml.FromUnixTime(call.Required("to")));
            IEnumerable<User> members = group.Members.Where(m => m.Joined < week.Value).Select(m => m.User);
            return new XElement(strList, new XAttribute("group", group.Name), new XAttribute("from", SocialXml.UnixTime(week.Key)), new XAttribute("to", SocialXml.UnixTime(week.Value)),
                SocialXml.Ranked(call, Data.Count(members, key)));
        }
    }
}
