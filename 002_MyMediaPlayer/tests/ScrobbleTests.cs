/*
 * Tests Last.fm sign-in and scrobbling against a local server process that one class fixture
 * starts for all tests in the class; the lines the server prints are the record of what it
 * received. The fixture finds the server executable, takes a free loopback port, waits for the
 * server to report that it is listening, and points both LastFmLib and the application settings at
 * that port. Each test then signs in, submits a track, or drives the main form through reflection,
 * and checks the outcome by polling the server's output with Printed. That output is kept for the
 * fixture's whole life, so a line printed during one test still matches in a later one.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Configuration;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Text;
using System.Threading;
using System.Web;
using System.Windows.Forms;
using LastFmLib.API20;
using LastFmLib.API20.Types;
using MyMediaPlayer.Net;
using Un4seen.Bass;
using Xunit;

namespace MyMediaPlayer.Net.Tests
{
    /// <summary>
    /// Starts the Last.fm stand-in (stubs/LastFmServer, found through LASTFM_SERVER_EXE or under
    /// stubs/LastFmServer/bin above the test assembly) on a free port, keeps what it prints and
    /// points LastFmLib at it with the seeded application.
    /// </summary>
    public class LastFmServerFixture : IDisposable
    {
        private readonly Process prcServer;
        private readonly List<string> lstOutput = new List<string>();

        /// <summary>
        /// The order matters: the server must print its ready line before any request is sent, and
        /// the settings are written only after the url encoding below has fixed which settings
        /// object is in use.
        /// </summary>
        public LastFmServerFixture()
        {
            string strExe = Environment.GetEnvironmentVariable("LASTFM_SERVER_EXE");
            if (string.IsNullOrEmpty(strExe))
            {
                DirectoryInfo dir = new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory);
                // Walks up from the test output folder until a folder holds
                // stubs/LastFmServer/bin, so the tests find the server from any build output
                // depth.
                while (dir != null && !Directory.Exists(Path.Combine(dir.FullName, "stubs", "LastFmServer", "bin")))
                    dir = dir.Parent;
                if (dir == null) throw new FileNotFoundException("LastFmServer.exe not built; set LASTFM_SERVER_EXE");
                // Several builds may lie under bin, for example per configuration; the one written
                // most recently is taken.
                strExe = Directory.GetFiles(Path.Combine(dir.FullName, "stubs", "LastFmServer", "bin"), "LastFmServer.exe", SearchOption.AllDirectories).OrderByDescending(f => File.GetLastWriteTime(f)).First();
            }

            // Binding to port 0 lets the system pick a free port; the listener is stopped at once
            // so the server can bind that same port.
            TcpListener listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            int iPort = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();

            // The server runs under mono with the port as its only argument; its standard output
            // is redirected so Printed can read it.
            prcServer = new Process { StartInfo = new ProcessStartInfo("mono", "\"" + strExe + "\" " + iPort) { UseShellExecute = false, RedirectStandardOutput = true } };
            // Data is null when the stream closes. The lock is needed because this handler runs on
            // a reader thread while Printed reads the list from the test thread.
            prcServer.OutputDataReceived += (s, e) => { if (e.Data != null) lock (lstOutput) lstOutput.Add(e.Data); };
            prcServer.Start();
            prcServer.BeginOutputReadLine();
            if (!Printed("Listening", 30000)) throw new TimeoutException("The Last.fm stand-in did not start: " + strExe);

            LastFmLib.General.Settings.BaseHost = new Uri("http://127.0.0.1:" + iPort + "/");
            Settings20.AuthData = new AuthData("0a1b2c3d4e5f60718293a4b5c6d7e8f9", "f93e95f97e0b7ac9193d927d06fb33f4");

            // The form's sign-in reads them from the program's settings (LastFM.LoadSettings), which
            // the test runner lacks: they are added to the runner's. Mono's System.Web takes the
            // settings over at the first url encoding that changes a text, as LastFmLib's requests
            // do, and hands out one set from then on: that is done first, so the set changed is kept.
            HttpUtility.UrlEncode("a b");
            NameValueCollection appSettings = ConfigurationManager.AppSettings;
            typeof(NameObjectCollectionBase).GetProperty("IsReadOnly", BindingFlags.Instance | BindingFlags.NonPublic).SetValue(appSettings, false, null);
            appSettings["LastFMBaseHost"] = LastFmLib.General.Settings.BaseHost.ToString();
            appSettings["LastFMApiKey"] = Settings20.AuthData.ApiKey;
            appSettings["LastFMApiSecret"] = Settings20.AuthData.Secret;
        }

        /// <summary>Whether the stand-in printed a line holding the text within the time.</summary>
        public bool Printed(string strText, int iMilliseconds)
        {
            // Polls every 50 ms and always checks at least once, so a time of 0 still finds a line
            // that is already there.
            Stopwatch sw = Stopwatch.StartNew();
            do
            {
                lock (lstOutput)
                {
                    if (lstOutput.Any(l => l.Contains(strText))) return true;
                }
                Thread.Sleep(50);
            } while (sw.ElapsedMilliseconds < iMilliseconds);
            return false;
        }

        public void Dispose()
        {
            // Kill would fail on a process that has already exited, so it is called only while the
            // server still runs.
            if (!prcServer.HasExited) prcServer.Kill();
            prcServer.Dispose();
        }
    }

    public class ScrobbleTests : IClassFixture<LastFmServerFixture>
    {
        private readonly LastFmServerFixture server;

        public ScrobbleTests(LastFmServerFixture fixture)
        {
            server = fixture;
        }

        /// <summary>
        /// The tests expect the server to accept alice with alice-pw and to refuse any other
        /// password.
        /// </summary>
        private static Options DefaultLogin(string strPassword)
        {
            return new Options { LastFMUseDefaultLogin = true, LastFMUsername = "alice", LastFMPassword = strPassword };
        }

        [Fact]
        public void SubmitTrackScrobblesForTheUserSignedInWithTheStoredLogin()
        {
            // A successful sign-in returns an instance; a refused one returns null, as the next
            // test shows.
            LastFM lastFM = LastFM.SignIn(DefaultLogin("alice-pw"), null);

            Assert.NotNull(lastFM);
            lastFM.SubmitTrack("Mira Sol", "Neon Rain", 205, "Glass Garden", 0);
            // The server prints one line per scrobble, naming the user followed by artist and
            // track.
            Assert.True(server.Printed("scrobble alice: Mira Sol - Neon Rain", 5000));
        }

        [Fact]
        public void WrongStoredPasswordSignsNobodyIn()
        {
            Assert.Null(LastFM.SignIn(DefaultLogin("wrong-pw"), null));
            // The refused sign-in shows up in the server output as a Last.fm error 4 line.
            Assert.True(server.Printed("error 4:", 5000));
        }

        [Fact]
        public void AFailedSignInSwitchesScrobblingOffAgain()
        {
            using (frmMain frm = new frmMain())
            {
                // Replaces the form's private options so that the sign-in started by checking the
                // menu item uses the wrong password.
                typeof(frmMain).GetField("options", BindingFlags.Instance | BindingFlags.NonPublic).SetValue(frm, DefaultLogin("wrong-pw"));
                ToolStripMenuItem item = (ToolStripMenuItem)typeof(frmMain).GetField("enableAudioscrobblingToolStripMenuItem", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(frm);

                // Setting Checked starts the sign-in; when it fails, the form unchecks the item
                // again before this line returns.
                item.Checked = true;

                Assert.False(item.Checked);
            }
        }

        /// <summary>
        /// An mp3 as ffmpeg writes it: ID3v2.3 texts ended by a NUL, then a LAME "Info" frame at
        /// 64 kbit/s counting the 128 kbit/s mono frames of the given seconds that follow it.
        /// </summary>
        private static string WriteMp3(string strTitle, int iSeconds)
        {
            string strPath = Path.Combine(Path.GetTempPath(), "ScrobbleTests" + Guid.NewGuid().ToString("N") + ".mp3");
            // Whole frames of 1152 samples at 44100 Hz, rounded down: 31 s gives 1367100 / 1152 =
            // 1186 frames, 30 s gives 1148.
            int iFrames = iSeconds * 44100 / 1152;
            MemoryStream msTag = new MemoryStream();
            foreach (string[] frame in new[] { new[] { "TIT2", strTitle }, new[] { "TPE1", "Quiet Engines" }, new[] { "TALB", "Fieldwork" } })
            {
                byte[] aryText = Encoding.ASCII.GetBytes(frame[1] + "\0");
                msTag.Write(Encoding.ASCII.GetBytes(frame[0]), 0, 4);
                // The three high bytes of the ID3v2.3 frame size, its low byte counting the text
                // plus the encoding byte, then two flag bytes and that encoding byte.
                msTag.Write(new byte[] { 0, 0, 0, (byte)(aryText.Length + 1), 0, 0, 0 }, 0, 7);
                msTag.Write(aryText, 0, aryText.Length);
            }
            using (BinaryWriter bw = new BinaryWriter(File.Create(strPath)))
            {
                // The tag size goes only into the last of the four size bytes, so it is right only
                // while the three frames stay under 128 bytes.
                bw.Write(new byte[] { (byte)'I', (byte)'D', (byte)'3', 3, 0, 0, 0, 0, 0, (byte)msTag.Length });
                bw.Write(msTag.ToArray());
                byte[] aryInfo = new byte[208];
                new byte[] { 0xFF, 0xFB, 0x50, 0xC4 }.CopyTo(aryInfo, 0);
                // Bass.InfoHeaderDuration finds "Info" here at 21, needs bit 0 of byte 28 set, and
                // reads the frame count from bytes 29 to 32.
                Encoding.ASCII.GetBytes("Info").CopyTo(aryInfo, 21);
                aryInfo[28] = 1;
                // Only the low two bytes of the count are written; the two above them stay zero.
                new[] { (byte)(iFrames >> 8), (byte)iFrames }.CopyTo(aryInfo, 31);
                bw.Write(aryInfo);
                byte[] aryFrame = new byte[417];
                new byte[] { 0xFF, 0xFB, 0x90, 0xC4 }.CopyTo(aryFrame, 0);
                for (int i = 0; i < iFrames; i++)
                    bw.Write(aryFrame);
            }
            return strPath;
        }

        // Plays a file of the Now Playing list in frmMain, lets its stream reach the end and the
        // playback timer see it.
        [Theory]
        [InlineData(31, true)]
        [InlineData(30, false)]
        [InlineData(32, false, true)]
        public void OnlyATrackEndingAfterMoreThan30SecondsIsSubmitted(int iSeconds, bool bSubmitted, bool bListCleared = false)
        {
            // The seconds are part of the title, so one case's scrobble line never matches the
            // assertions of another.
            string strTitle = "Track of " + iSeconds + " s";
            string strFile = WriteMp3(strTitle, iSeconds);
            try
            {
                using (frmMain frm = new frmMain())
                {
                    Func<string, object> get = strName => typeof(frmMain).GetField(strName, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(frm);
                    // The overload is chosen by each argument's runtime type, so no argument may
                    // be null.
                    Action<string, object[]> call = (strName, args) => typeof(frmMain).GetMethod(strName, BindingFlags.Instance | BindingFlags.NonPublic, null, args.Select(a => a.GetType()).ToArray(), null).Invoke(frm, args);

                    // The form is given a signed-in instance directly, and the menu item is then
                    // checked so scrobbling is on.
                    typeof(frmMain).GetField("lastFM", BindingFlags.Instance | BindingFlags.NonPublic).SetValue(frm, LastFM.SignIn(DefaultLogin("alice-pw"), null));
                    ((ToolStripMenuItem)get("enableAudioscrobblingToolStripMenuItem")).Checked = true;
                    call("AddFileToNowPlaying", new object[] { strFile });
                    ListView lstNowPlaying = (ListView)get("lstNowPlaying");
                    // The double-click handler plays the focused item, so focus is set first.
                    lstNowPlaying.Items[0].Focused = true;
                    call("lstNowPlaying_DoubleClick", new object[] { lstNowPlaying, EventArgs.Empty });
                    // The third column shows the length read back from the Info frame count; 1186
                    // frames display as 31.
                    Assert.Equal(iSeconds.ToString(), lstNowPlaying.Items[0].SubItems[2].Text);
                    int iStream = (int)get("iCurrentStream");
                    // Jumping to the stream's full length makes the track count as finished
                    // without waiting for it to play.
                    Bass.BASS_ChannelSetPosition(iStream, Bass.BASS_ChannelGetLength(iStream));
                    // The 32 s case clears the list before the timer runs and expects nothing to
                    // be submitted even though the track is long enough.
                    if (bListCleared)
                        call("clearToolStripMenuItem_Click", new object[] { frm, EventArgs.Empty });

                    // The timer tick is what notices the finished stream and decides whether to
                    // submit; 31 s is submitted and 30 s is not, so the bound is strictly more
                    // than 30.
                    call("tmrPlayback_Tick", new object[] { frm, EventArgs.Empty });

                    // the texts as the tag holds them, up to their terminators
                    Assert.Equal(bSubmitted, server.Printed("artist=Quiet Engines&track=" + strTitle + "&", bSubmitted ? 5000 : 1000));
                    // Submitted or not, a second pattern checks the album and the duration in
                    // seconds.
                    Assert.Equal(bSubmitted, server.Printed("&album=Fieldwork&duration=" + iSeconds + "&", 1000));
                }
            }
            finally
            {
                // Runs even when an assertion fails, so no temporary mp3 is left behind.
                File.Delete(strFile);
            }
        }
    }
}
