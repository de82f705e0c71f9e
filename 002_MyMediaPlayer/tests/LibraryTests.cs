/*
 * Tests the library queries on a database file made in a temporary folder, and the frmMain import
 * and play paths that fill and read it. The form's private members are reached by reflection:
 * Field reads a field, and Call invokes a non-public method such as an event handler. Import runs
 * the form's background worker and handles its posted callbacks until it completes, so the tests
 * see the finished library. WriteMp3 makes small tagged MP3 files for the import to read.
 */
using System;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using MyMediaPlayer.Net;
using MyMediaPlayer.Net.Databases;
using Xunit;

namespace MyMediaPlayer.Net.Tests
{
    /// <summary>
    /// The media library: its queries over a database made in a temp folder, and the import of
    /// frmMain that fills it.
    /// </summary>
    public class LibraryTests : IDisposable
    {
        /// <summary>
        /// A GUID-named folder for each test instance keeps each test's database apart.
        /// </summary>
        private readonly string strFolder = Path.Combine(Path.GetTempPath(), "LibraryTests" + Guid.NewGuid().ToString("N"));

        public LibraryTests()
        {
            Directory.CreateDirectory(strFolder);
            // DatabaseFile is set on the type, so it is set before any data context is made, and
            // each test points it at its own file.
            TrackDataClassesDataContext.DatabaseFile = Path.Combine(strFolder, "library.db3");
        }

        public void Dispose()
        {
            Directory.Delete(strFolder, true);
        }

        [Fact]
        public void QueriesNumberRowsFromOneAndFilterTitleArtistOrAlbum()
        {
            // Title, Artist, Album, Genre; stored as AddTrackToLibrary stores a track
            string[][] tracks = {
                new[] { "Banjo", "Cy", "Reed", "Folk" },
                new[] { "Song", "Ann", "Pop", "Rock" },
                new[] { "Tune", "Bo", "Grand", "Jazz" },
                new[] { "Beat", "Dee", "Club", "Dance" },
                new string[] { null, null, null, null } };
            foreach (string[] t in tracks)
            {
                TrackDataClassesDataContext dataContext = new TrackDataClassesDataContext();
                // The all-null row gets the file name ".mp3", because concatenating null with a
                // string gives the string.
                dataContext.Tracks.InsertOnSubmit(new Track { Title = t[0], Artist = t[1], Album = t[2], Genre = t[3], Filename = t[0] + ".mp3" });
                dataContext.SubmitChanges();
            }

            TrackDataClassesDataContext db = new TrackDataClassesDataContext();
            // ordered by artist: (untagged), Ann Song, Bo Tune, Cy Banjo, Dee Beat
            Assert.Equal(new[] { "Song", "Tune" }, db.GetTracks(2, 3).Select(r => r.Title));
            // Both bounds are inclusive row numbers, and RowNumber counts from 1 over the whole
            // ordered list, so rows 2 and 3 are numbered 2 and 3.
            Assert.Equal(new long?[] { 2, 3 }, db.GetTracks(2, 3).Select(r => r.RowNumber));
            // A range past the end returns only the rows that exist, so 4 to 9 gives rows 4 and 5,
            // Cy Banjo and Dee Beat.
            Assert.Equal(new[] { "Banjo.mp3", "Beat.mp3" }, db.GetTracks(4, 9).Select(r => r.Filename));
            // the empty search lists every track in the same order as GetTracks
            Assert.Equal(db.GetTracks(1, 5).Select(r => r.Title), db.GetTracksFiltered(1, 5, "").Select(r => r.Title));
            // The empty search counts the untagged row too, giving 5.
            Assert.Equal(5, db.GetTotalTracksFiltered("").Single().TotalTracks);

            // "an": artist Ann, album Grand, title Banjo; not the genre Dance
            Assert.Equal(3, db.GetTotalTracksFiltered("an").Single().TotalTracks);
            // Matching ignores case, since "Ann" counts for "an". The matches in artist order are
            // Ann Song, Bo Tune and Cy Banjo, so the filtered row 2 is Tune, numbered within the
            // filtered list.
            Assert.Equal(new[] { "Tune" }, db.GetTracksFiltered(2, 2, "an").Select(r => r.Title));
            Assert.Equal(new long?[] { 2 }, db.GetTracksFiltered(2, 2, "an").Select(r => r.RowNumber));
            Assert.Equal(0, db.GetTotalTracksFiltered("zz").Single().TotalTracks);
        }

        [Fact]
        public void AddTrackToLibrarySkipsATrackAlreadyThere()
        {
            string strFirst = WriteMp3(Path.Combine(strFolder, "first.mp3"), "Same", "Ann");
            string strCopy = WriteMp3(Path.Combine(strFolder, "copy.mp3"), "Same", "Ann");
            // the same title by another artist is another song
            string strOther = WriteMp3(Path.Combine(strFolder, "other.mp3"), "Same", "Bo");
            // a tag without an album matches a row without one
            string strNoAlbum = WriteMp3(Path.Combine(strFolder, "noalbum.mp3"), "Same", "Ann", null);

            using (frmMain frm = new frmMain())
            {
                // copy.mp3 repeats the title, artist and album of first.mp3 and is skipped, while
                // other.mp3 differs in artist and is added. noalbum.mp3 is added once; its second
                // call is skipped because a row without an album now matches it.
                Call(frm, "AddTrackToLibrary", strFirst);
                Call(frm, "AddTrackToLibrary", strCopy);
                Call(frm, "AddTrackToLibrary", strOther);
                Call(frm, "AddTrackToLibrary", strNoAlbum);
                Call(frm, "AddTrackToLibrary", strNoAlbum);

                // The names are sorted in memory after ToList, so the comparison does not depend
                // on the database's order.
                Assert.Equal(new[] { strFirst, strNoAlbum, strOther }, new TrackDataClassesDataContext().Tracks.Select(t => t.Filename).ToList().OrderBy(s => s));
                // iCurrentFilesToLibrary is expected to count only the tracks added, three out of
                // five calls.
                Assert.Equal(3, Field(frm, "iCurrentFilesToLibrary"));
            }
        }

        [Fact]
        public void ImportOfAFolderReadsItsPlaylistAndSubfolderOnce()
        {
            string strImport = Path.Combine(strFolder, "import");
            Directory.CreateDirectory(Path.Combine(strImport, "sub"));
            Directory.CreateDirectory(Path.Combine(strFolder, "outside"));
            WriteMp3(Path.Combine(strImport, "a.mp3"), "A", "Ann");
            WriteMp3(Path.Combine(strImport, "sub", "b.mp3"), "B", "Bo");
            // reached only through the playlist, by a path relative to it
            WriteMp3(Path.Combine(strFolder, "outside", "c.mp3"), "C", "Cy");
            File.WriteAllText(Path.Combine(strImport, "list.m3u"), "../outside/c.mp3\n");
            WriteMp3(Path.Combine(strFolder, "outside", "d.mp3"), "D", "Di");
            // The SMIL playlist is read too, and its audio src is also relative to it.
            File.WriteAllText(Path.Combine(strImport, "list.smi"), "<smil><body><seq><audio src=\"../outside/d.mp3\"/></seq></body></smil>\n");

            using (frmMain frm = new frmMain())
            {
                Import(frm, strImport);
                // The second import finds every track already stored and must add nothing.
                Import(frm, strImport);

                // Each title appears once: the file in the folder, the one in sub, and the two
                // reached only through the playlists.
                Assert.Equal(new[] { "A", "B", "C", "D" }, new TrackDataClassesDataContext().Tracks.Select(t => t.Title).ToList().OrderBy(s => s));
                // After the import, the virtual list size matches the four stored rows.
                Assert.Equal(4, ((ListView)Field(frm, "lstLibrary")).VirtualListSize);
            }
        }

        [Fact]
        public void EnqueueAndPlayTakeExactlyTheCtrlSelectedRowsOfTheSearch()
        {
            string strImport = Path.Combine(strFolder, "import");
            Directory.CreateDirectory(strImport);
            // all tracks: Al B, Ann A, Anna C, Annie D; searching "ann": Ann A, Anna C, Annie D
            string strA = WriteMp3(Path.Combine(strImport, "a.mp3"), "A", "Ann");
            WriteMp3(Path.Combine(strImport, "b.mp3"), "B", "Al");
            WriteMp3(Path.Combine(strImport, "c.mp3"), "C", "Anna");
            string strD = WriteMp3(Path.Combine(strImport, "d.mp3"), "D", "Annie");

            using (frmMain frm = new frmMain())
            {
                Import(frm, strImport);
                ListView lstLibrary = (ListView)Field(frm, "lstLibrary");
                // Asking for rows 0 to 3 before searching fills the form's cache with unfiltered
                // rows, and the assertion below expects the search not to show them.
                Call(frm, "lstLibrary_CacheVirtualItems", null, new CacheVirtualItemsEventArgs(0, 3));
                object txtLibrarySearch = Field(frm, "txtLibrarySearch");
                // txtLibrarySearch is read as object, so its Text is set through its runtime type.
                txtLibrarySearch.GetType().GetProperty("Text").SetValue(txtLibrarySearch, "ann", null);
                // Pressing Return runs the search.
                Call(frm, "txtLibrarySearch_KeyDown", null, new KeyEventArgs(Keys.Return));
                Assert.Equal(3, lstLibrary.VirtualListSize);
                // the rows cached before the search are not shown for it
                Assert.Equal("A", lstLibrary.Items[0].Text);
                // the list on screen raises its selection events
                Assert.NotEqual(IntPtr.Zero, lstLibrary.Handle);
                // Indices 0 and 2 of the search results are Ann A and Annie D; Anna C at index 1
                // stays unselected.
                lstLibrary.SelectedIndices.Add(0);
                lstLibrary.SelectedIndices.Add(2);

                Call(frm, "enqueueToolStripMenuItem_Click", null, EventArgs.Empty);
                // Enqueue adds the two selected tracks and Play adds them again, so the
                // now-playing list is expected to hold each twice, in selection order.
                Call(frm, "playToolStripMenuItem1_Click", null, EventArgs.Empty);

                ListView lstNowPlaying = (ListView)Field(frm, "lstNowPlaying");
                // Column 4 of a now-playing row holds the file path.
                Assert.Equal(new[] { strA, strD, strA, strD }, lstNowPlaying.Items.Cast<ListViewItem>().Select(i => i.SubItems[4].Text));
            }
        }

        [Fact]
        public void PlayShowsTheLengthOfTheTrackItPlays()
        {
            string strImport = Path.Combine(strFolder, "import");
            Directory.CreateDirectory(strImport);
            WriteMp3(Path.Combine(strImport, "a.mp3"), "A", "Ann");

            using (frmMain frm = new frmMain())
            {
                Import(frm, strImport);
                ListView lstLibrary = (ListView)Field(frm, "lstLibrary");
                Assert.NotEqual(IntPtr.Zero, lstLibrary.Handle);
                lstLibrary.SelectedIndices.Add(0);

                Call(frm, "playToolStripMenuItem1_Click", null, EventArgs.Empty);

                ListView lstNowPlaying = (ListView)Field(frm, "lstNowPlaying");
                // The length column, index 2, is expected to show 1 for the frames WriteMp3
                // writes.
                Assert.Equal("1", lstNowPlaying.Items[0].SubItems[2].Text);
                // Play is expected to leave the form marked as playing.
                Assert.True((bool)Field(frm, "bIsPlaying"));
            }
        }

        /// <summary>
        /// Runs the import on the form's worker, as its menu item does, and waits for its end. The
        /// worker's progress and end are run here, on the form's thread, as its message loop would.
        /// </summary>
        private static void Import(frmMain frm, string strImport)
        {
            BackgroundWorker wrk = (BackgroundWorker)Field(frm, "wrkAddFilesToLibrary");
            bool bDone = false;
            Exception error = null;
            // Storing e.Error lets a failed import fail the test instead of passing unnoticed.
            RunWorkerCompletedEventHandler handler = (sender, e) => { error = e.Error; bDone = true; };
            PostedCalls calls = new PostedCalls();

            // The handler is attached before the worker starts, so the completion is not missed.
            // It is removed afterwards, so a second Import on the same form does not run this
            // call's handler.
            wrk.RunWorkerCompleted += handler;
            calls.Start(() => wrk.RunWorkerAsync(strImport));
            calls.RunUntil(() => bDone);
            wrk.RunWorkerCompleted -= handler;
            // Asserting bDone turns a return from RunUntil without completion into a failure.
            Assert.True(bDone);
            Assert.Null(error);
        }

        private static object Field(object o, string strName)
        {
            // Both public and non-public instance fields are searched. A misspelled name makes
            // GetField return null, so the GetValue call throws.
            return o.GetType().GetField(strName, BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic).GetValue(o);
        }

        private static void Call(object o, string strName, params object[] args)
        {
            // Only non-public instance methods are found, which matches the form's private
            // handlers. Invoke wraps an exception thrown by the method in a
            // TargetInvocationException.
            o.GetType().GetMethod(strName, BindingFlags.Instance | BindingFlags.NonPublic).Invoke(o, args);
        }

        /// <summary>
        /// An MP3 of silent frames behind an ID3v2.3 tag with title, artist and album; a null album
        /// leaves out its frame.
        /// </summary>
        private static string WriteMp3(string strFile, string strTitle, string strArtist, string strAlbum = "Album")
        {
            MemoryStream tag = new MemoryStream();
            // Frames whose value is null are filtered out, which is how a null album leaves out
            // TALB.
            foreach (string[] frame in new[] { new[] { "TIT2", strTitle }, new[] { "TPE1", strArtist }, new[] { "TALB", strAlbum } }.Where(f => f[1] != null))
            {
                // The leading zero byte is the text encoding byte, and the frame size counts it.
                byte[] text = Encoding.ASCII.GetBytes("\0" + frame[1]);
                tag.Write(Encoding.ASCII.GetBytes(frame[0]), 0, 4);
                // Four big-endian size bytes with only the last one set, then two zero flag bytes,
                // which fits these short texts.
                tag.Write(new byte[] { 0, 0, 0, (byte)text.Length, 0, 0 }, 0, 6);
                tag.Write(text, 0, text.Length);
            }
            tag.Write(new byte[32], 0, 32);

            using (BinaryWriter bw = new BinaryWriter(File.Create(strFile)))
            {
                bw.Write(Encoding.ASCII.GetBytes("ID3"));
                // Version 3.0 and no flags, then four size bytes of which only the last is used.
                // Because ID3v2 sizes use seven bits per byte, this holds while the tag stays
                // under 128 bytes.
                bw.Write(new byte[] { 3, 0, 0, 0, 0, 0, (byte)tag.Length });
                bw.Write(tag.ToArray());
                // Forty identical frames follow the tag, so the file has audio after it.
                for (int i = 0; i < 40; i++)
                {
                    bw.Write(new byte[] { 0xFF, 0xFB, 0x90, 0x64 });
                    bw.Write(new byte[413]);
                }
            }
            return strFile;
        }
    }
}
