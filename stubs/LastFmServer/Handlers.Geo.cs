// Stand-in for Last.fm's geo calls: geo.getEvents (the events in a city or country, or within a
// distance of a point, soonest first, a page of 10) and geo.getTopArtists / geo.getTopTracks
// (counted from the plays of the users of the country).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Xml.Linq;

namespace LastFmServer
{
    public static partial class Handlers
    {
        [Method("geo.getEvents")]
        static object GeoGetEvents(Call call)
        {
            IEnumerable<MusicEvent> events = call.Data.Events;
            string strLocation;
            if (call["lat"] != null)
            {
                double dLat = double.Parse(call["lat"], CultureInfo.InvariantCulture), dLong = double.Parse(call.Required("long"), CultureInfo.InvariantCulture);
                strLocation = call["lat"] + "," + call["long"];
                events = events.Where(e => Data.Km(dLat, dLong, e.Lat, e.Long) <= call.Int("distance", 50));
            }
            else
            {
                strLocation = call.Required("location");
                events = events.Where(e => string.Equals(e.City, strLocation, StringComparison.OrdinalIgnoreCase) || string.Equals(e.Country, strLocation, StringComparison.OrdinalIgnoreCase));
            }
            return PagedElement(call, "events", events.OrderBy(e => e.Start).ToList(), 10, e => EventElement(call, e), new XAttribute("location", strLocation));
        }

        [Method("geo.getTopArtists")]
        static object GeoGetTopArtists(Call call)
        {
            string strCountry = call.Required("country");
            return new XElement("topartists", new XAttribute("country", strCountry), SocialXml.Ranked(call, Data.Count(CountryUsers(call, strCountry), t => t.Artist)));
        }

        [Method("geo.getTopTracks")]
        static object GeoGetTopTracks(Call call)
        {
            string strCountry = call.Required("country");
            return new XElement("toptracks", new XAttribute("country", strCountry), SocialXml.Ranked(call, Data.Count(CountryUsers(call, strCountry), t => t)));
        }

        static IEnumerable<User> CountryUsers(Call call, string strCountry)
        {
            // A country that no seeded user has gives an empty list here, with no check that it
            // names a country; Last.fm answers an unknown country name with error 6 instead.
            return call.Data.Users.Where(u => string.Equals(u.Country, strCountry, StringComparison.OrdinalIgnoreCase));
        }
    }
}
