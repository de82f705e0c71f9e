/*
 * Tests for playlist reading and writing and for tag reading, using files built here byte by byte
 * in a temporary folder removed after each test. The playlist tests load text in each supported
 * format through PlaylistUtils.LoadPlaylist. They check the entries, save the list and load the
 * copy again. The tag tests assemble minimal ID3v2, MP4, FLAC, RIFF, AIFF, RealMedia, ASF and
 * APEv2 files from small byte helpers and pass them to TaggingUtils.LoadTag. They check the tag
 * class picked and the fields read, and that load failures give null.
 */
using System;
using System.IO;
using System.Linq;
using System.Text;
using MyUtils;
using Playlists;
using Tagging;
using Xunit;

namespace MyMediaPlayer.Net.Tests
{
    public class PlaylistAndTaggingTests : IDisposable
    {
        private readonly string strDir = Path.Combine(Path.GetTempPath(), "mmp-" + Guid.NewGuid().ToString("N"));

        public PlaylistAndTaggingTests() { Directory.CreateDirectory(strDir); }

        public void Dispose() { Directory.Delete(strDir, true); }

        #region Playlists

        // "file|title|seconds" for the formats that keep titles and lengths, else the file
        private static string Describe(MediaItem item)
        {
            // Only the Winamp and playlist-format items carry a title and length, so the other
            // item kinds compare by file name alone.
            WinampMediaItem w = item as WinampMediaItem;
            PlaylistFormatMediaItem p = item as PlaylistFormatMediaItem;
            if (w != null) return string.Format("{0}|{1}|{2}", w.Filename, w.Title, w.Duration);
            if (p != null) return string.Format("{0}|{1}|{2}", p.Filename, p.Title, p.Duration);
            return item.Filename;
        }

        private static string[] Describe(Playlist ply)
        {
            // Turns the list into strings so xUnit can compare whole lists and show the
            // difference.
            return Enumerable.Range(0, ply.Count).Select(i => Describe(ply[i])).ToArray();
        }

        [Theory]
        [InlineData(".m3u", true, "#EXTM3U\n#EXTINF:215,Song A\na.mp3\nsub/b c.mp3\n/music/c.mp3\n")]
        [InlineData(".txt", false, "a.mp3\nsub/b c.mp3\n/music/c.mp3\n")]
        [InlineData(".ram", false, "# made by hand\na.mp3\nsub/b c.mp3#start\n\n/music/c.mp3\n")]
        [InlineData(".pls", true, "[playlist]\nFile1=a.mp3\nTitle1=Song A\nLength1=215\nFile2=sub/b c.mp3\nFile3=/music/c.mp3\nNumberOfEntries=3\nVersion=2\nVersion=2\n")]
        [InlineData(".mpcpl", false, "MPCPLAYLIST\n1,type,0\n1,filename,a.mp3\n2,type,0\n2,filename,sub/b c.mp3\n3,type,0\n3,filename,/music/c.mp3\n")]
        [InlineData(".b4s", true, "<?xml version=\"1.0\" encoding='UTF-8' standalone=\"yes\"?>\n<WinampXML>\n<playlist num_entries=\"3\" label=\"Mix\">\n"
            + "<entry Playstring=\"file:a.mp3\"><Name>Song A</Name><Length>215000</Length></entry>\n"
            + "<entry Playstring=\"file:sub/b c.mp3\"/>\n<entry Playstring=\"file:/music/c.mp3\"/>\n</playlist>\n</WinampXML>\n")]
        [InlineData(".xspf", true, "<?xml version=\"1.0\" encoding=\"UTF-8\"?>\n<playlist version=\"1\" xmlns=\"http://xspf.org/ns/0/\"><trackList>\n"
            + "<track><location>a.mp3</location><title>Song A</title><creator>Artist</creator><duration>215000</duration></track>\n"
            + "<track><location>sub/b%20c.mp3</location></track>\n<track><location>file:///music/c.mp3</location></track>\n</trackList></playlist>\n")]
        [InlineData(".asx", true, "<ASX version=\"3.0\">\n<Title>Mix</Title>\n<Entry><Title>Song A</Title><Duration value=\"00:03:35\"/><Ref HREF=\"a.mp3\"/></Entry>\n"
            + "<Entry><Ref href=\"sub/b c.mp3\"/></Entry>\n<entry><ref href=\"/music/c.mp3\"/></entry>\n</ASX>\n")]
        [InlineData(".smil", false, "<smil xmlns=\"http://www.w3.org/2001/SMIL20/Language\"><head/><body><seq>\n"
            + "<audio src=\"a.mp3\"/><video src=\"sub/b c.mp3\"/><ref src=\"/music/c.mp3\"/>\n</seq></body></smil>\n")]
        [InlineData(".wpl", false, "<?wpl version=\"1.0\"?>\n<smil><head><title>Mix</title></head><body><seq>\n"
            + "<media src=\"a.mp3\"/><media src=\"sub/b c.mp3\"/><media src=\"/music/c.mp3\"/>\n</seq></body></smil>\n")]
        public void Playlist_LoadsItsFormat_AndSavesItBack(string strExt, bool bTitled, string strText)
        {
            string strFile = Path.Combine(strDir, "list" + strExt);
            File.WriteAllText(strFile, strText);
            // Titled formats give the first entry's title and 215 seconds and the others an empty
            // title and 0; untitled formats give bare paths.
            string[] expected = bTitled
                ? new[] { "a.mp3|Song A|215", "sub/b c.mp3||0", "/music/c.mp3||0" }
                : new[] { "a.mp3", "sub/b c.mp3", "/music/c.mp3" };

            // Each format keeps the length its own way; all must come to 215 seconds: 215000 ms in
            // .b4s and .xspf, 00:03:35 in .asx (3 × 60 + 35).
            Playlist ply = PlaylistUtils.LoadPlaylist(strFile);
            Assert.Equal(expected, Describe(ply));

            string strCopy = Path.Combine(strDir, "copy" + strExt);
            // Saving and loading again must give the same entries, so each writer has to produce
            // text its own reader accepts.
            ply.Save(strCopy);
            Assert.Equal(expected, Describe(PlaylistUtils.LoadPlaylist(strCopy)));
        }

        [Fact]
        public void Playlist_KeepsCommasOfPaths_AndSavesFilesBelowItsFolderRelativeToIt()
        {
            string strFile = Path.Combine(strDir, "list.mpcpl");
            // The first path lies under the playlist's folder and holds a comma, the field
            // separator of this format.
            File.WriteAllText(strFile, "MPCPLAYLIST\n1,filename," + Path.Combine(strDir, "sub", "Hello, World.mp3") + "\n2,filename,/music/c.mp3\n");
            Playlist ply = PlaylistUtils.LoadPlaylist(strFile);

            ply.Save(strFile);
            // After the save the path under the folder comes back relative and keeps its comma,
            // while the path outside stays absolute.
            Assert.Equal(new[] { "sub/Hello, World.mp3", "/music/c.mp3" }, Describe(PlaylistUtils.LoadPlaylist(strFile)));
            // The base path needs its trailing slash for the result to start at "sub".
            Assert.Equal("sub/Hello, World.mp3", StringUtils.GetRelativePath(strDir + "/", Path.Combine(strDir, "sub", "Hello, World.mp3")));
        }

        #endregion

        #region Tags

        /// <summary>
        /// Latin-1 maps each character below 256 to one byte, so the helpers below write exact
        /// bytes.
        /// </summary>
        private static readonly Encoding latin1 = Encoding.GetEncoding("iso-8859-1");

        private static byte[] Cat(params byte[][] parts) { return parts.SelectMany(b => b).ToArray(); }
        private static byte[] Text(string s) { return latin1.GetBytes(s); }
        private static byte[] LE(int i) { return BitConverter.GetBytes(i); }
        /// <summary>
        /// Big-endian over iBytes bytes, e.g. BE(120, 2) gives { 0, 120 }.
        /// </summary>
        private static byte[] BE(int i, int iBytes = 4) { return Enumerable.Range(0, iBytes).Select(n => (byte)(i >> (8 * (iBytes - 1 - n)))).ToArray(); }

        // MP4 atom, RIFF (little-endian size) and AIFF (big-endian size) chunks
        private static byte[] Atom(string strId, params byte[][] body) { byte[] b = Cat(body); return Cat(BE(b.Length + 8), Text(strId), b); }
        /// <summary>
        /// The size counts the data only; an odd length gets one zero pad byte, e.g. "T1\0" has
        /// size 3 and one pad byte.
        /// </summary>
        private static byte[] Riff(string strId, string s) { return Cat(Text(strId), LE(s.Length), Text(s), new byte[s.Length % 2]); }
        private static byte[] Aiff(string strId, string s) { return Cat(Text(strId), BE(s.Length), Text(s), new byte[s.Length % 2]); }
        /// <summary>
        /// Wraps the value in a "data" atom with two 4-byte fields of 1 and 0 before it.
        /// </summary>
        private static byte[] MP4Item(string strId, byte[] data) { return Atom(strId, Atom("data", BE(1), BE(0), data)); }
        /// <summary>
        /// The size counts the text plus the zero encoding byte; the 3 zero bytes are the two flag
        /// bytes and that encoding byte.
        /// </summary>
        private static byte[] ID3Frame(string strId, string s) { return Cat(Text(strId), BE(s.Length + 1), new byte[3], Text(s)); }
        /// <summary>
        /// Keeps 7 bits per byte, for sizes below 2^21: 130 becomes 0x102, so the bytes are 0, 0,
        /// 1, 2.
        /// </summary>
        private static byte[] Syncsafe(int i) { return BE((i & 0x7F) | (i & 0x3F80) << 1 | (i & 0x1FC000) << 2); }
        /// <summary>
        /// Unlike ID3Frame, the body, encoding byte included, is passed in.
        /// </summary>
        private static byte[] ID3v24Frame(string strId, params byte[][] body) { byte[] b = Cat(body); return Cat(Text(strId), Syncsafe(b.Length), new byte[2], b); }
        private static byte[] Vorbis(string s) { return Cat(LE(s.Length), Text(s)); }
        /// <summary>
        /// Value size, flags, NUL-terminated key, then the value in UTF-8.
        /// </summary>
        private static byte[] APEItem(string strKey, string s, int iFlags = 0) { byte[] v = Encoding.UTF8.GetBytes(s); return Cat(LE(v.Length), LE(iFlags), Text(strKey + "\0"), v); }
        private static byte[] UTF16(string s) { return Encoding.Unicode.GetBytes(s + "\0"); }
        /// <summary>
        /// Each string is preceded by its byte count as a 16-bit integer; two zero bytes sit
        /// between name and value length.
        /// </summary>
        private static byte[] WMAText(string strName, string s) { byte[] n = UTF16(strName), v = UTF16(s); return Cat(BitConverter.GetBytes((short)n.Length), n, new byte[2], BitConverter.GetBytes((short)v.Length), v); }

        private static byte[] MakeTaggedFile(string strExt)
        {
            switch (strExt)
            {
                case ".mp3":
                    // the album's text ends with its terminator, as ffmpeg writes them
                    byte[] frames = Cat(ID3Frame("TIT2", "T1"), ID3Frame("TPE1", "A1"), ID3Frame("TALB", "Al1\0"), ID3Frame("TRCK", "3/9"));
                    // The header is version 3 with no flags; the plain big-endian size works
                    // because 55 bytes of frames fit below 128.
                    return Cat(Text("ID3"), new byte[] { 3, 0, 0 }, BE(frames.Length), frames, new byte[] { 0xFF, 0xFB, 0x90, 0x00 }, new byte[64]); // no padding: the last frame ends the tag
                case ".m4a":
                    // Track, disc and tempo use binary data of 8, 6 and 2 bytes, the rest text.
                    byte[] ilst = Atom("ilst", MP4Item("©nam", Text("T1")), MP4Item("©ART", Text("A1")), MP4Item("©alb", Text("Al1")),
                        MP4Item("trkn", new byte[] { 0, 0, 0, 3, 0, 9, 0, 0 }), MP4Item("disk", new byte[] { 0, 0, 0, 1, 0, 2 }), MP4Item("tmpo", BE(120, 2)),
                        MP4Item("©day", Text("2004-05-01")), MP4Item("©wrt", Encoding.UTF8.GetBytes("Dvořák + Suk")), MP4Item("©gen", Text("Rock")));
                    // A "free" atom follows the item list inside "meta", so the reader must stop
                    // at ilst's own size.
                    byte[] meta = Atom("meta", BE(0), Atom("hdlr", BE(0), BE(0), Text("mdirappl"), new byte[9]), ilst, Atom("free", new byte[8]));
                    return Cat(Atom("ftyp", Text("M4A "), BE(0), Text("M4A mp42")), Atom("mdat", new byte[16]), Atom("moov", Atom("mvhd", new byte[100]), Atom("udta", meta)));
                case ".flac":
                    // Vendor string "test", then a count of 6 comments, each length-prefixed.
                    byte[] comments = Cat(Vorbis("test"), LE(6), Vorbis("TITLE=T1"), Vorbis("ARTIST=A1"), Vorbis("ALBUM=Al1"), Vorbis("ALBUMARTIST=AA1"), Vorbis("TRACKNUMBER=3/9"), Vorbis("DATE=2001-05-03"));
                    // A 34-byte zeroed first block is followed by the comment block with the
                    // last-block flag set.
                    return Cat(Text("fLaC"), new byte[] { 0 }, BE(34, 3), new byte[34], new byte[] { 0x84 }, BE(comments.Length, 3), comments); // the comments are the last block
                case ".wav":
                    byte[] info = Cat(Text("INFO"), Riff("INAM", "T1\0"), Riff("IART", "A1\0"), Riff("ICMT", "Rock + Roll\0"), Riff("ICRD", "2001\0"));
                    byte[] chunks = Cat(Text("WAVE"), Text("fmt "), LE(16), new byte[] { 1, 0, 1, 0, 0x40, 0x1F, 0, 0, 0x40, 0x1F, 0, 0, 1, 0, 8, 0 },
                        Riff("data", "\x80\x80\x80"), Text("LIST"), LE(info.Length), info); // an odd count of 8-bit samples, then the tag as the last chunk
                    return Cat(Text("RIFF"), LE(chunks.Length), chunks);
                case ".aiff":
                    // "Rock + Roll" has 11 bytes, so the annotation gets a pad byte; the zeroed
                    // COMM and SSND chunks follow the text chunks.
                    byte[] form = Cat(Text("AIFF"), Aiff("ANNO", "Rock + Roll"), Aiff("NAME", "T1"), Aiff("AUTH", "A1"), Aiff("COMM", new string('\0', 18)), Aiff("SSND", new string('\0', 8)));
                    return Cat(Text("FORM"), BE(form.Length), form);
                case ".ra":
                    // 33 is the content chunk's full length: 8 header bytes, 2, then four
                    // 2-byte-prefixed strings (T1, A1, an empty one and the 11-byte comment).
                    return Cat(Text(".RMF"), BE(18), new byte[10], Text("CONT"), BE(33), new byte[2], BE(2, 2), Text("T1"), BE(2, 2), Text("A1"), BE(0, 2), BE(11, 2), Text("Rock + Roll"));
                case ".wma":
                    // 24 bytes of id and size, five 16-bit lengths, then the two 6-byte UTF-16
                    // strings: 46 bytes in all.
                    byte[] desc = Cat(new Guid("75B22633-668E-11CF-A6D9-00AA0062CE6C").ToByteArray(), BitConverter.GetBytes(24L + 10 + 12),
                        BitConverter.GetBytes((short)6), BitConverter.GetBytes((short)6), new byte[6], UTF16("T1"), UTF16("A1"));
                    byte[] ext = Cat(BitConverter.GetBytes((short)2), WMAText("WM/Year", "2001-05-03"), WMAText("WM/BeatsPerMinute", "120.5"));
                    ext = Cat(new Guid("D2D0A440-E307-11D2-97F0-00A0C95EA850").ToByteArray(), BitConverter.GetBytes(24L + ext.Length), ext);
                    // The outer size is its own 30-byte header plus both children; the count of 2
                    // matches them.
                    return Cat(new Guid("75B22630-668E-11CF-A6D9-00AA0062CE6C").ToByteArray(), BitConverter.GetBytes(30L + desc.Length + ext.Length), LE(2), new byte[] { 1, 2 }, desc, ext);
                default:
                    // APEv2: items, then the footer; a .mpc here also ends with an ID3v1 tag
                    byte[] items = Cat(APEItem("Title", "T1"), APEItem("Artist", "A1"), APEItem("Album", "Al1"), APEItem("Track", "3/9"),
                        APEItem("Cover Art (Front)", "jpeg bytes", 2), APEItem("DISC", "1/2"), APEItem("Year", "2001"), APEItem("Genre", "Rock"),
                        APEItem("Comment", "C1"), APEItem("Composer", "Co1"), APEItem("Copyright", "(c)"), APEItem("Publisher", "P1"), APEItem("Subtitle", "S1"));
                    // The footer holds the items' size plus its own 32 bytes and an item count of
                    // 13, one per APEItem above.
                    byte[] footer = Cat(Text("APETAGEX"), LE(2000), LE(items.Length + 32), LE(13), LE(0), new byte[8]);
                    // The items sit between a "MAC " start and the footer; other extensions get no
                    // ID3v1.
                    return Cat(Text("MAC "), new byte[60], items, footer, strExt == ".mpc" ? Cat(Text("TAG"), new byte[125]) : new byte[0]);
            }
        }

        private string WriteFile(string strName, byte[] data)
        {
            string strFile = Path.Combine(strDir, strName);
            File.WriteAllBytes(strFile, data);
            return strFile;
        }

        [Theory]
        [InlineData(".mp3", "ID3v2|T1|A1|Al1|3/9")]
        [InlineData(".m4a", "MP4|T1|A1|Al1|3/9")]
        [InlineData(".flac", "FLAC|T1|A1|Al1|3/9")]
        [InlineData(".wav", "WAVE|T1|A1||0/0")]
        [InlineData(".aiff", "AIFF|T1|A1||0/0")]
        [InlineData(".ra", "RealAudio|T1|A1||0/0")]
        [InlineData(".wma", "WMA|T1|A1||0/0")]
        [InlineData(".ape", "APE|T1|A1|Al1|3/9")]
        [InlineData(".mpc", "APE|T1|A1|Al1|3/9")]
        public void LoadTag_ReadsTheTagOfEachKind(string strExt, string strExpected)
        {
            // The class name of the tag shows which reader the extension and content chose.
            Tag t = TaggingUtils.LoadTag(WriteFile("song" + strExt, MakeTaggedFile(strExt)));

            Assert.Equal(strExpected, string.Format("{0}|{1}|{2}|{3}|{4}/{5}", t.GetType().Name, t.Title, t.Artist, t.Album, t.TrackNum, t.NumTracks));
        }

        [Fact]
        public void LoadTag_ReadsTheFieldsTheLibraryTakesFromAPEAndMP4()
        {
            // .wv reaches the default branch, so it has the same APEv2 items as .ape but no ID3v1.
            APE ape = (APE)TaggingUtils.LoadTag(WriteFile("song.wv", MakeTaggedFile(".wv")));
            Assert.Equal("1/2 2001 Rock C1 Co1 (c) P1 S1", string.Join(" ", ape.DiscNum + "/" + ape.NumDiscs, ape.Year, ape.Genre, ape.Comments,
                ape.Composer, ape.Copyright, ape.Publisher, ape.TitleDescription));

            // a 6 byte "disk" and a 2 byte "tmpo" are read without losing the items after them; the year of a date; UTF-8 text
            MP4 mp4 = (MP4)TaggingUtils.LoadTag(WriteFile("song.m4a", MakeTaggedFile(".m4a")));
            Assert.Equal("1/2 120 2004 Dvořák + Suk Rock", string.Join(" ", mp4.DiscNum + "/" + mp4.NumDiscs, mp4.BPM, mp4.Year, mp4.Composer, mp4.Genre));
        }

        [Fact]
        public void LoadTag_ReadsTheFieldsTheLibraryTakesFromID3v2()
        {
            // v2.4: an extended header, syncsafe sizes, texts in UTF-8 and Latin-1, a picture of type Other larger than 127 bytes
            byte[] frames = Cat(ID3v24Frame("TIT2", new byte[] { 3 }, Encoding.UTF8.GetBytes("Café del Mar")), ID3v24Frame("TPE1", new byte[1], Text("Florence + the Machine")),
                ID3v24Frame("TIT1", new byte[1], Text("Chill")), ID3v24Frame("TCON", new byte[1], Text("Pop")), ID3v24Frame("COMM", new byte[] { 3 }, Encoding.UTF8.GetBytes("eng\0Remastered in Reykjavík")),
                ID3v24Frame("APIC", new byte[1], Text("image/png\0"), new byte[130]), ID3v24Frame("TALB", new byte[1], Text("Al1")));
            // Version 4 with the extended-header flag; the 6 bytes counted in its size are its
            // syncsafe size, a count of 1 flag byte and that zero flag byte.
            ID3v2 id3 = (ID3v2)TaggingUtils.LoadTag(WriteFile("v24.mp3", Cat(Text("ID3"), new byte[] { 4, 0, 0x40 }, Syncsafe(frames.Length + 6), Syncsafe(6), new byte[] { 1, 0 }, frames, new byte[68])));
            // TALB after the 141-byte picture is read only if frame sizes are decoded as syncsafe;
            // TIT1 must not become the genre.
            Assert.Equal("Café del Mar|Florence + the Machine|Al1|Pop|Remastered in Reykjavík", string.Join("|", id3.Title, id3.Artist, id3.Album, id3.Genre, id3.Comments));

            // a file cut off inside its tag gives the frames before the cut
            System.Threading.Tasks.Task<Tag> load = System.Threading.Tasks.Task.Run(() => TaggingUtils.LoadTag(WriteFile("cut.mp3", MakeTaggedFile(".mp3").Take(36).ToArray())));
            Assert.True(load.Wait(5000));
            Assert.Equal("T1|A1", load.Result.Title + "|" + load.Result.Artist);
        }

        [Fact]
        public void LoadTag_GivesNull_WhenNoTagCanBeRead()
        {
            // no tag in the file, no tag class for the extension, a file its reader fails on, no file
            Assert.Null(TaggingUtils.LoadTag(WriteFile("plain.mp3", Cat(new byte[] { 0xFF, 0xFB, 0x90, 0x00 }, new byte[400]))));
            // An Ogg file with no tag class for .ogg.
            Assert.Null(TaggingUtils.LoadTag(WriteFile("song.ogg", Cat(Text("OggS"), new byte[60]))));
            // A RealMedia start with nothing after it, which its reader fails on.
            Assert.Null(TaggingUtils.LoadTag(WriteFile("broken.ra", Text(".RMF\0"))));
            Assert.Null(TaggingUtils.LoadTag(Path.Combine(strDir, "missing.flac")));
        }

        [Fact]
        public void LoadTag_LetsGoOfAFileItCannotRead()
        {
            // a file cut short can be written again once its load has failed
            Assert.Null(TaggingUtils.LoadTag(WriteFile("cut.wma", MakeTaggedFile(".wma").Take(60).ToArray())));
            // Writing the same name again right after the failed load shows the file was closed.
            WriteFile("cut.wma", new byte[0]);
        }

        [Fact]
        public void LoadTag_ReadsYearsOfDatesAndEightBitTexts()
        {
            // a date, or the year alone, gives the year, a fractional BPM its whole part; a plus sign in 8-bit text stays one byte
            Assert.Equal(2001, ((WAVE)TaggingUtils.LoadTag(WriteFile("song.wav", MakeTaggedFile(".wav")))).RecordedDate.Year);
            foreach (string strExt in new[] { ".wav", ".aiff", ".ra" })
                Assert.Equal("Rock + Roll", TaggingUtils.LoadTag(WriteFile("song" + strExt, MakeTaggedFile(strExt))).Comments);
            // The FLAC date "2001-05-03" gives 2001.
            Assert.Equal(2001, TaggingUtils.LoadTag(WriteFile("song.flac", MakeTaggedFile(".flac"))).Year);
            WMA wma = (WMA)TaggingUtils.LoadTag(WriteFile("song.wma", MakeTaggedFile(".wma")));
            // The ASF year "2001-05-03" and tempo "120.5" come out as 2001 and 120.
            Assert.Equal("2001 120", wma.Year + " " + wma.BPM);
        }

        #endregion
    }
}
