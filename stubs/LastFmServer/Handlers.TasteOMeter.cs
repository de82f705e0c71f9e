// Stand-in for Last.fm's tasteometer.compare: each side is a user (the user's plays per artist) or a
// comma separated list of artists (each weighs 1); the score is the cosine of the two sides' artist
// weights (0 to 1), the artists are those both sides have, by their weight on both (limit, 5).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Xml.Linq;

namespace LastFmServer
{
    public static partial class Handlers
    {
        [Method("tasteometer.compare")]
        static object TasteOMeterCompare(Call call)
        {
            Dictionary<Artist, int> side1 = TasteSide(call, "1"), side2 = TasteSide(call, "2");
            List<Artist> shared = side1.Keys.Where(side2.ContainsKey).OrderByDescending(a => side1[a] * side2[a]).ToList();
            double dNorm = Math.Sqrt(side1.Values.Sum(w => (double)w * w)) * Math.Sqrt(side2.Values.Sum(w => (double)w * w));
            double dScore = dNorm == 0 ? 0 : shared.Sum(a => (double)side1[a] * side2[a]) / dNorm;
            return new XElement("comparison",
                new XElement("input", new[] { "1", "2" }.Where(n => call["type" + n] == "user").Select(n => UserElement(call, call.Data.FindUser(call["value" + n])))),
                new XElement("result",
                    new XElement("score", dScore.ToString("0.########", CultureInfo.InvariantCulture)),
                    new XElement("artists", new XAttribute("matches", shared.Count), shared.Take(call.Int("limit", 5)).Select(a => ArtistRef(call, a)))));
        }

        /// <summary>The artists of side 1 or 2 (typeN, valueN) with their weights.</summary>
        static Dictionary<Artist, int> TasteSide(Call call, string strSide)
        {
            string strType = call.Required("type" + strSide), strValue = call.Required("value" + strSide);
            if (strType == "user")
                return Data.Count(new[] { call.Data.KnownUser(strValue) }, t => t.Artist).ToDictionary(t => t.Item, t => t.Plays);
            if (strType == "artists")
                return strValue.Split(',').Select(s => call.Data.FindArtist(s.Trim())).Where(a => a != null).Distinct().ToDictionary(a => a, a => 1);
            throw new LfmException(6, "Invalid parameters - type" + strSide + " must be user or artists here");
        }
    }
}
