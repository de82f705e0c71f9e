using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using LastFmLib.API20;
using LastFmLib.API20.Types;
using MyMediaPlayer.Net;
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

        public LastFmServerFixture()
        {
            string strExe = Environment.GetEnvironmentVariable("LASTFM_SERVER_EXE");
            if (string.IsNullOrEmpty(strExe))
            {
                DirectoryInfo dir = new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory);
                while (dir != null && !Directory.Exists(Path.Combine(dir.FullName, "stubs", "LastFmServer", "bin")))
                    dir = dir.Parent;
                if (dir == null) throw new FileNotFoundException("LastFmServer.exe not built; set LASTFM_SERVER_EXE");
                strExe = Directory.GetFiles(Path.Combine(dir.FullName, "stubs", "LastFmServer", "bin"), "LastFmServer.exe", SearchOption.AllDirectories).OrderByDescending(f => File.GetLastWriteTime(f)).First();
            }

            TcpListener listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            int iPort = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();

            prcServer = new Process { StartInfo = new ProcessStartInfo("mono", "\"" + strExe + "\" " + iPort) { UseShellExecute = false, RedirectStandardOutput = true } };
            prcServer.OutputDataReceived += (s, e) => { if (e.Data != null) lock (lstOutput) lstOutput.Add(e.Data); };
            prcServer.Start();
            prcServer.BeginOutputReadLine();
            if (!Printed("Listening", 30000)) throw new TimeoutException("The Last.fm stand-in did not start: " + strExe);

            LastFmLib.General.Settings.BaseHost = new Uri("http://127.0.0.1:" + iPort + "/");
            Settings20.AuthData = new AuthData("0a1b2c3d4e5f60718293a4b5c6d7e8f9", "f9e8d7c6b5a4938271605f4e3d2c1b0a");
        }

        /// <summary>Whether the stand-in printed a line holding the text within the time.</summary>
        public bool Printed(string strText, int iMilliseconds)
        {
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

        private static Options DefaultLogin(string strPassword)
        {
            return new Options { LastFMUseDefaultLogin = true, LastFMUsername = "alice", LastFMPassword = strPassword };
        }

        [Fact]
        public void SubmitTrackScrobblesForTheUserSignedInWithTheStoredLogin()
        {
            LastFM lastFM = LastFM.SignIn(DefaultLogin("alice-pw"), null);

            Assert.NotNull(lastFM);
            lastFM.SubmitTrack("Mira Sol", "Neon Rain", 205, "Glass Garden", 0);
            Assert.True(server.Printed("scrobble alice: Mira Sol - Neon Rain", 5000));
        }

        [Fact]
        public void WrongStoredPasswordSignsNobodyIn()
        {
            Assert.Null(LastFM.SignIn(DefaultLogin("wrong-pw"), null));
            Assert.True(server.Printed("error 4:", 5000));
        }

        private static string WriteWave(int iSeconds)
        {
            // 8 kHz, 8 bit, mono silence
            string strPath = Path.Combine(Path.GetTempPath(), "ScrobbleTests" + Guid.NewGuid().ToString("N") + ".wav");
            int iData = 8000 * iSeconds;
            using (BinaryWriter bw = new BinaryWriter(File.Create(strPath)))
            {
                bw.Write(Encoding.ASCII.GetBytes("RIFF"));
                bw.Write(36 + iData);
                bw.Write(Encoding.ASCII.GetBytes("WAVEfmt "));
                bw.Write(16);
                bw.Write((short)1);
                bw.Write((short)1);
                bw.Write(8000);
                bw.Write(8000);
                bw.Write((short)1);
                bw.Write((short)8);
                bw.Write(Encoding.ASCII.GetBytes("data"));
                bw.Write(iData);
                bw.Write(new byte[iData]);
            }
            return strPath;
        }

        // Plays a track of the Now Playing list in frmMain, seeks to its end and lets the playback
        // timer see the end of the track.
        [Theory]
        [InlineData(31, true)]
        [InlineData(30, false)]
        public void OnlyATrackEndingAfterMoreThan30SecondsIsSubmitted(int iSeconds, bool bSubmitted)
        {
            string strFile = WriteWave(iSeconds);
            string strTitle = "Track of " + iSeconds + " s";
            try
            {
                using (frmMain frm = new frmMain())
                {
                    Func<string, object> get = strName => typeof(frmMain).GetField(strName, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(frm);
                    Action<string, object[]> call = (strName, args) => typeof(frmMain).GetMethod(strName, BindingFlags.Instance | BindingFlags.NonPublic, null, args.Select(a => a.GetType()).ToArray(), null).Invoke(frm, args);

                    typeof(frmMain).GetField("lastFM", BindingFlags.Instance | BindingFlags.NonPublic).SetValue(frm, LastFM.SignIn(DefaultLogin("alice-pw"), null));
                    ((ToolStripMenuItem)get("enableAudioscrobblingToolStripMenuItem")).Checked = true;
                    // Title, Artist, Time, Album, Filename
                    ((ListView)get("lstNowPlaying")).Items.Add(new ListViewItem(new[] { strTitle, "Quiet Engines", "00:" + iSeconds, "Fieldwork", strFile }));
                    typeof(frmMain).GetField("iCurrentNowPlayingIndexPlaying", BindingFlags.Instance | BindingFlags.NonPublic).SetValue(frm, 0);
                    call("PlayFile", new object[] { strFile });
                    TrackBar tbarPosition = (TrackBar)get("tbarPosition");
                    Assert.Equal(iSeconds, tbarPosition.Maximum);
                    tbarPosition.Value = tbarPosition.Maximum;
                    call("tbarPosition_Scroll", new object[] { tbarPosition, EventArgs.Empty });

                    call("tmrPlayback_Tick", new object[] { frm, EventArgs.Empty });

                    Assert.Equal(bSubmitted, server.Printed("scrobble alice: Quiet Engines - " + strTitle, bSubmitted ? 5000 : 1000));
                }
            }
            finally
            {
                File.Delete(strFile);
            }
        }
    }
}
