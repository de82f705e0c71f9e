/*
 * Tests for the main window of the media player, run against a real frmMain. Each test gets a
 * fresh temporary folder and library database. A static constructor moves the Mono registry store
 * to a temporary folder shared by the whole class. Private members are reached through reflection
 * helpers: Call runs a method, Get reads a field, Set writes one and Menu clicks a menu item.
 * Tests fill Now Playing with generated MP3s, then drive playback or switch views and check the
 * marked rows, the playing indices and the trackbar.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Text;
using System.Windows.Forms;
using MyMediaPlayer.Net;
using Microsoft.Win32;
using Un4seen.Bass;
using Xunit;

namespace MyMediaPlayer.Net.Tests
{
    /// <summary>
    /// Drives the real main window (never shown unless a test needs Load and closing) over small
    /// tagged MP3 files made here: next, previous, repeat and shuffle in the list and album views,
    /// the move at the end of a track, and the options kept in the registry. Run under xvfb-run.
    /// </summary>
    public class MainFormTests : IDisposable
    {
        /// <summary>
        /// Static, so every test in the class and the second window in the restart test share one
        /// store, which that test later checks exists.
        /// </summary>
        private static readonly string strRegistry = Path.Combine(Path.GetTempPath(), "MainFormTests-registry-" + Guid.NewGuid().ToString("N"));
        /// <summary>
        /// Per instance: xUnit builds a new object for each test, so each test gets its own folder
        /// of MP3s and its own database.
        /// </summary>
        private readonly string strFolder = Path.Combine(Path.GetTempPath(), "MainFormTests-" + Guid.NewGuid().ToString("N"));
        private readonly frmMain frm;

        /// <summary>
        /// Runs once, before the first frmMain is built, so the window's registry reads and writes
        /// never reach the user's real store.
        /// </summary>
        static MainFormTests()
        {
            // Mono keeps the registry in files under the home folder: the tests keep theirs apart.
            typeof(Registry).Assembly.GetType("Microsoft.Win32.KeyHandler").GetField("user_store", BindingFlags.Static | BindingFlags.NonPublic).SetValue(null, strRegistry);
        }

        /// <summary>
        /// The database path is set before the window is built, because frmMain may open its
        /// library as it is constructed.
        /// </summary>
        public MainFormTests()
        {
            Directory.CreateDirectory(strFolder);
            MyMediaPlayer.Net.Databases.TrackDataClassesDataContext.DatabaseFile = Path.Combine(strFolder, "library.db3");
            frm = new frmMain();
        }

        /// <summary>
        /// The window is disposed before the folder is deleted, so nothing it still holds in the
        /// folder is in the way.
        /// </summary>
        public void Dispose()
        {
            frm.Dispose();
            Directory.Delete(strFolder, true);
        }

        #region Helpers

        /// <summary>
        /// An MP3 of silent 128 kbit/s frames behind an ID3v2.3 tag with title, artist and album.
        /// </summary>
        private string MakeMp3(string strName, string strTitle, string strArtist, string strAlbum, int iSeconds)
        {
            // Each frame is built as a 4-character id, a 4-byte size of text length + 1, two zero
            // flag bytes, a zero text-encoding byte, then the ASCII text.
            MemoryStream msFrames = new MemoryStream();
            foreach (KeyValuePair<string, string> kv in new Dictionary<string, string> { { "TIT2", strTitle }, { "TPE1", strArtist }, { "TALB", strAlbum } })
            {
                byte[] aryText = Encoding.ASCII.GetBytes(kv.Value);
                msFrames.Write(Encoding.ASCII.GetBytes(kv.Key), 0, 4);
                msFrames.Write(new byte[] { 0, 0, 0, (byte)(aryText.Length + 1), 0, 0, 0 }, 0, 7);
                msFrames.Write(aryText, 0, aryText.Length);
            }
            msFrames.Write(new byte[16], 0, 16); // padding
            string strFilename = Path.Combine(strFolder, strName);
            using (FileStream fs = File.Create(strFilename))
            {
                // The tag size goes in the last header byte only, so the frames plus the 16
                // padding bytes must stay under 128 bytes; for "A One", "Ann", "Album A" that is
                // 16 + 14 + 18 + 16 = 64.
                fs.Write(new byte[] { (byte)'I', (byte)'D', (byte)'3', 3, 0, 0, 0, 0, 0, (byte)msFrames.Length }, 0, 10);
                msFrames.WriteTo(fs);
                // 417-byte frames, MPEG-1 layer III, 128 kbit/s, 44.1 kHz
                byte[] aryFrame = new byte[417];
                aryFrame[0] = 0xFF; aryFrame[1] = 0xFB; aryFrame[2] = 0x90; aryFrame[3] = 0x44;
                // At 128 kbit/s a second is 16000 bytes, so 3 seconds gives 48000 / 417 = 115
                // whole frames; integer division drops the remainder.
                for (int i = 0; i < iSeconds * 16000 / 417; i++)
                    fs.Write(aryFrame, 0, aryFrame.Length);
            }
            return strFilename;
        }

        /// <summary>
        /// Picks the first non-public instance method with this name and argument count; overloads
        /// with the same count are not told apart. Errors thrown inside come back wrapped by
        /// Invoke.
        /// </summary>
        private object Call(string strMethod, params object[] aryArgs)
        {
            foreach (MethodInfo mi in typeof(frmMain).GetMethods(BindingFlags.Instance | BindingFlags.NonPublic))
            {
                if (mi.Name == strMethod && mi.GetParameters().Length == aryArgs.Length)
                    return mi.Invoke(frm, aryArgs);
            }
            throw new MissingMethodException(strMethod);
        }

        /// <summary>
        /// Static form taking the window, so a test can read fields of a second frmMain; a missing
        /// field name fails with a null dereference.
        /// </summary>
        private static T Get<T>(frmMain f, string strField)
        {
            return (T)typeof(frmMain).GetField(strField, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(f);
        }

        private T Get<T>(string strField)
        {
            return Get<T>(frm, strField);
        }

        private void Set(string strField, object value)
        {
            typeof(frmMain).GetField(strField, BindingFlags.Instance | BindingFlags.NonPublic).SetValue(frm, value);
        }

        /// <summary>Two albums of two tracks each, by two artists, in the Now Playing list.</summary>
        private void AddTwoAlbums()
        {
            // Tracks 0–1 share the first artist and album, tracks 2–3 the second, with lengths of
            // 3, 4, 3 and 5 seconds.
            Call("AddFileToNowPlaying", MakeMp3("a1.mp3", "A One", "Ann", "Album A", 3));
            Call("AddFileToNowPlaying", MakeMp3("a2.mp3", "A Two", "Ann", "Album A", 4));
            Call("AddFileToNowPlaying", MakeMp3("b1.mp3", "B One", "Bob", "Album B", 3));
            Call("AddFileToNowPlaying", MakeMp3("b2.mp3", "B Two", "Bob", "Album B", 5));
        }

        private void PlayListRow(int iRow)
        {
            // The double-click handler plays the focused row, so focus is set on the row rather
            // than selecting it.
            ListView lst = Get<ListView>("lstNowPlaying");
            lst.Items[iRow].Focused = true;
            Call("lstNowPlaying_DoubleClick", lst, EventArgs.Empty);
        }

        /// <summary>The playing row of the list, checked against the one bold row.</summary>
        private int ListPlaying()
        {
            // Besides returning the index, asserts that exactly that row is drawn bold and no
            // other.
            int iPlaying = Get<int>("iCurrentNowPlayingIndexPlaying");
            foreach (ListViewItem lvItem in Get<ListView>("lstNowPlaying").Items)
                Assert.Equal(lvItem.Index == iPlaying, lvItem.Font.Bold);
            return iPlaying;
        }

        private string AlbumPlaying()
        {
            // Formatted as album control index, a slash and track index, e.g. "1/0" for the first
            // track of the second album.
            return Get<int>("iCurrentAlbumViewControlIndexPlaying") + "/" + Get<int>("iCurrentAlbumViewIndexPlaying");
        }

        private void Menu(string strItem)
        {
            Get<ToolStripMenuItem>(strItem).PerformClick();
        }

        #endregion

        [Fact]
        public void PlayFolderFillsTheListAndAnEmptyFolderAddsNothing()
        {
            // An empty subfolder first, so the assertion checks that a folder with no files adds
            // no rows.
            Directory.CreateDirectory(Path.Combine(strFolder, "empty"));
            Call("AddFilesFromFolder", Path.Combine(strFolder, "empty"), true);
            Assert.Empty(Get<ListView>("lstNowPlaying").Items);

            string strFile = MakeMp3("x.mp3", "Song", "Singer", "Record", 3);
            Call("AddFilesFromFolder", strFolder, true);
            ListViewItem lvItem = Get<ListView>("lstNowPlaying").Items[0];
            // Before playing, the length column reads "Unknown"; the path column holds the full
            // file path.
            Assert.Equal(new[] { "Song", "Singer", "Unknown", "Record", strFile }, new[] { lvItem.Text, lvItem.SubItems[1].Text, lvItem.SubItems[2].Text, lvItem.SubItems[3].Text, lvItem.SubItems[4].Text });

            PlayListRow(0);
            // Playing fills in the length in seconds and sets the trackbar maximum to it, 3 for
            // this file.
            Assert.Equal("3", lvItem.SubItems[2].Text);
            Assert.Equal(3, Get<TrackBar>("tbarPosition").Maximum);
            Assert.True(Get<bool>("bIsPlaying"));
        }

        [Fact]
        public void NextAndPreviousInTheListStopAtTheEndsUnlessRepeat()
        {
            AddTwoAlbums();
            PlayListRow(0);
            // Three steps from row 0 reach the last row, 3; the fourth step stays there while
            // repeat is off.
            Call("PlayNextTrack");
            Call("PlayNextTrack");
            Call("PlayNextTrack");
            Assert.Equal(3, ListPlaying());
            Call("PlayNextTrack");
            Assert.Equal(3, ListPlaying());
            // Repeat on: next from the last row wraps to 0 and previous from 0 wraps back to 3.
            Menu("mnuMainRepeat");
            Call("PlayNextTrack");
            Assert.Equal(0, ListPlaying());
            Call("PlayPrevTrack");
            Assert.Equal(3, ListPlaying());
            // The menu item toggles, so a second click turns repeat off; four steps back from 3 go
            // 2, 1, 0 and then stay at 0.
            Menu("mnuMainRepeat");
            Call("PlayPrevTrack");
            Call("PlayPrevTrack");
            Call("PlayPrevTrack");
            Call("PlayPrevTrack");
            Assert.Equal(0, ListPlaying());
        }

        [Fact]
        public void NextAndPreviousInTheAlbumViewCrossAlbums()
        {
            AddTwoAlbums();
            Menu("albumToolStripMenuItem");
            FlowLayoutPanel fpnl = Get<FlowLayoutPanel>("fpnlAlbumView");
            Assert.Equal(2, fpnl.Controls.Count);
            ctlAlbumItem ctlAlbum = (ctlAlbumItem)fpnl.Controls[0];
            // Starts the second track of the first album control directly through the album's
            // event handler, as a click inside the album would.
            Call("ctlAlbum_PlayTrack", ctlAlbum, new PlayTrackEventArgs(ctlAlbum.Tracks[1].SubItems[4].Text, 0, 1));
            Assert.True(ctlAlbum.Tracks[1].Font.Bold);

            // Next from the last track of one album moves to the first track of the next and moves
            // the bold mark to it.
            Call("PlayNextTrack");
            Assert.Equal("1/0", AlbumPlaying());
            Assert.False(ctlAlbum.Tracks[1].Font.Bold);
            Assert.True(((ctlAlbumItem)fpnl.Controls[1]).Tracks[0].Font.Bold);
            // Two more steps: 1/0 to 1/1, then no move at the end of the last album.
            Call("PlayNextTrack");
            Call("PlayNextTrack");
            Assert.Equal("1/1", AlbumPlaying());
            // With repeat, next wraps to 0/0 and previous wraps back to 1/1; two more steps back
            // cross albums, 1/0 then 0/1.
            Menu("mnuMainRepeat");
            Call("PlayNextTrack");
            Assert.Equal("0/0", AlbumPlaying());
            Call("PlayPrevTrack");
            Assert.Equal("1/1", AlbumPlaying());
            Call("PlayPrevTrack");
            Call("PlayPrevTrack");
            Assert.Equal("0/1", AlbumPlaying());
        }

        [Fact]
        public void AlbumViewCommandsActOnTheTrackSelectedThereAfterTheListHadTheFocus()
        {
            AddTwoAlbums();
            // The window is shown because Focus only takes effect on a visible control; the list
            // holds the focus before the view changes.
            frm.Show();
            Get<ListView>("lstNowPlaying").Focus();
            Menu("albumToolStripMenuItem");
            ctlAlbumItem ctlAlbum = (ctlAlbumItem)Get<FlowLayoutPanel>("fpnlAlbumView").Controls[1];
            // Selects the first track of the second album and gives its inner list the focus
            // through its private lstTracks field.
            ctlAlbum.Tracks[0].Selected = true;
            ((ListView)typeof(ctlAlbumItem).GetField("lstTracks", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(ctlAlbum)).Select();

            // Remove must act on the album list's selection, not on the Now Playing list: one
            // track leaves the album and the list drops from 4 rows to 3.
            Menu("mnuMainRemove");
            Assert.Equal(new[] { "B Two" }, new[] { ctlAlbum.Tracks[0].Text });
            Assert.Equal(3, Get<ListView>("lstNowPlaying").Items.Count);

            ctlAlbum.Tracks[0].Selected = true;
            Call("propertiesToolStripMenuItem_Click", null, EventArgs.Empty);
            // The properties window is taken as the most recently opened form.
            Form frmProperties = Application.OpenForms[Application.OpenForms.Count - 1];
            Assert.Equal("b2.mp3 Properties", frmProperties.Text);
            frmProperties.Close();
        }

        [Fact]
        public void ShufflePassesOverTheTracksPlayedLately()
        {
            AddTwoAlbums();
            Menu("mnuMainShuffle");
            // Starts on row 2, so the set starts with it.
            PlayListRow(2);
            HashSet<int> setPlayed = new HashSet<int> { 2 };
            for (int i = 0; i < 3; i++)
            {
                Call("PlayNextTrack");
                // Three steps after the first track reach all four rows only if no row repeats
                // before every row has played once.
                setPlayed.Add(ListPlaying());
            }
            // Every track once before any comes again
            Assert.Equal(4, setPlayed.Count);
        }

        [Fact]
        public void EndOfTrackMovesOnAndStopsAfterTheLast()
        {
            AddTwoAlbums();
            PlayListRow(2);
            // The stream handle comes from the form so the test can move it to its very end, as if
            // the track had run out.
            int iStream = Get<int>("iCurrentStream");
            Bass.BASS_ChannelSetPosition(iStream, Bass.BASS_ChannelGetLength(iStream));
            // One timer tick sees the ended stream and starts row 3, whose length of 5 seconds
            // becomes the trackbar maximum.
            Call("tmrPlayback_Tick", null, EventArgs.Empty);
            Assert.Equal(3, ListPlaying());
            Assert.Equal(5, Get<TrackBar>("tbarPosition").Maximum);
            Assert.True(Get<bool>("bIsPlaying"));

            // The handle is read again because the next track opened a new stream.
            iStream = Get<int>("iCurrentStream");
            Bass.BASS_ChannelSetPosition(iStream, Bass.BASS_ChannelGetLength(iStream));
            // At the end of the last row, with repeat off, playback stops: the flag clears, the
            // timer stops and row 3 stays marked.
            Call("tmrPlayback_Tick", null, EventArgs.Empty);
            Assert.Equal(3, ListPlaying());
            Assert.False(Get<bool>("bIsPlaying"));
            Assert.False(Get<Timer>("tmrPlayback").Enabled);
        }

        [Fact]
        public void CoverAndArtistViewsAskTheFormForTheirTracks()
        {
            AddTwoAlbums();
            // The cover view lists one item per album, and its track list holds the first album's
            // tracks.
            Menu("coverArtToolStripMenuItem");
            ctlCoverView ctlCover = Get<ctlCoverView>("ctlCoverView");
            Assert.Equal(2, ctlCover.Items.Count);
            Assert.Equal(new[] { "A One", "A Two" }, new[] { ctlCover.Tracks[0].Text, ctlCover.Tracks[1].Text });

            Menu("artistToolStripMenuItem");
            ctlArtistsView ctlArtists = Get<ctlArtistsView>("ctlArtistsView");
            Assert.Equal(2, ctlArtists.Items.Count);
            // Clicking the second artist item, through the protected OnClick, fills the track list
            // with that artist's two tracks.
            typeof(Control).GetMethod("OnClick", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(ctlArtists.Items[1], new object[] { EventArgs.Empty });
            Assert.Equal(new[] { "B One", "B Two" }, new[] { ctlArtists.Tracks[0].Text, ctlArtists.Tracks[1].Text });
        }

        [Fact]
        public void ArtistViewShowsThePhotoOfTheArtistsFolderBesideTheProgram()
        {
            // The photo folder is beside the running program, not in the test folder; bMade
            // records whether this test created it, so only then is it deleted.
            string strArtists = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "artists");
            bool bMade = !Directory.Exists(strArtists);
            string strPhoto = Path.Combine(Directory.CreateDirectory(strArtists).FullName, "Bob.jpg");
            using (Bitmap bmp = new Bitmap(7, 5))
                bmp.Save(strPhoto, System.Drawing.Imaging.ImageFormat.Jpeg);
            try
            {
                AddTwoAlbums();
                Menu("artistToolStripMenuItem");
                ctlArtistsView ctlArtists = Get<ctlArtistsView>("ctlArtistsView");
                // Only the second artist has a 7 by 5 photo, so the first artist's item must show
                // a picture of another size.
                Assert.NotEqual(new Size(7, 5), ((ctlArtistItem)ctlArtists.Items[0]).ArtistPhoto.Size);
                Assert.Equal(new Size(7, 5), ((ctlArtistItem)ctlArtists.Items[1]).ArtistPhoto.Size);
            }
            finally
            {
                // Cleanup runs even when an assert fails, so the photo does not leak into later
                // runs.
                File.Delete(strPhoto);
                if (bMade)
                    Directory.Delete(strArtists);
            }
        }

        [Fact]
        public void WindowPlaceSizeAndViewComeBackOnTheNextStart()
        {
            // The window is shown so that Load reads the stored options and closing writes them.
            frm.Show();
            // Nothing stored: the list is shown
            Assert.Same(Get<ListView>("lstNowPlaying"), Get<NETXP.Controls.Docking.TabPage>("tabNowPlaying").Control);
            // Bounds and the cover view chosen here must come back on the next start.
            frm.Bounds = new Rectangle(40, 30, 700, 500);
            Menu("coverArtToolStripMenuItem");
            // Close stores the options; the test's Dispose later disposes the closed window.
            frm.Close();

            // A second window, built in the same process, reads what the first one stored in the
            // redirected registry.
            using (frmMain frmAgain = new frmMain())
            {
                frmAgain.Show();
                Assert.Equal(new Rectangle(40, 30, 700, 500), frmAgain.Bounds);
                Assert.True(Get<ToolStripMenuItem>(frmAgain, "coverArtToolStripMenuItem").Checked);
                Assert.Same(Get<ctlCoverView>(frmAgain, "ctlCoverView"), Get<NETXP.Controls.Docking.TabPage>(frmAgain, "tabNowPlaying").Control);
                frmAgain.Close();
            }
            // The window's writes went to the redirected store, not the user's registry.
            Assert.True(Directory.Exists(strRegistry));
        }

        [Fact]
        public void StoredPasswordsComeBackButAreNotKeptAsPlainText()
        {
            // Saves through the static method and reads the raw registry value to check that the
            // plain text is not in it.
            OptionsManager.SaveToRegistry(new Options { LastFMPassword = "alice-pw" });
            using (RegistryKey rk = Registry.CurrentUser.OpenSubKey(@"Software\MyMediaPlayer.Net\Last.fm"))
                Assert.DoesNotContain("alice-pw", (string)rk.GetValue("LastFMPassword"));
            // Loads through a new manager, so the password is read back from the registry.
            OptionsManager optionsManager = new OptionsManager();
            bool bLoaded = optionsManager.LoadFromRegistry();
            // The key tree is deleted before the asserts, so a failing assert does not leave
            // options behind for the other tests.
            Registry.CurrentUser.DeleteSubKeyTree(@"Software\MyMediaPlayer.Net");
            Assert.True(bLoaded);
            Assert.Equal("alice-pw", optionsManager.Options.LastFMPassword);
        }
    }
}
