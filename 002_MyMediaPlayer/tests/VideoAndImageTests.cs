/*
 * Tests video details, the video player control, the main window's image views and the image
 * download manager, using files made in a fresh temporary folder for each test instance. Videos
 * come from an ffmpeg test pattern, images from blank bitmaps, and a text file with a video
 * extension stands for an unplayable file. Private fields and methods of the main form are reached
 * through reflection. The download test installs PostedCalls as the synchronization context so
 * that the completion event comes back to the test thread.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using MyMediaPlayer.Net;
using MyUtils;
using Xunit;

namespace MyMediaPlayer.Net.Tests
{
    /// <summary>
    /// Video details and playback through the DirectShowLib stand-in, and the image views of the main window. The
    /// videos are made with ffmpeg; the tests that make controls run under xvfb-run.
    /// </summary>
    public class VideoAndImageTests : IDisposable
    {
        /// <summary>
        /// xUnit makes a new instance for each test, so each test gets its own folder, and Dispose
        /// removes it together with everything in it.
        /// </summary>
        private readonly string strDir = Path.Combine(Path.GetTempPath(), "mmp_video_" + Guid.NewGuid().ToString("N"));

        public VideoAndImageTests()
        {
            Directory.CreateDirectory(strDir);
        }

        public void Dispose()
        {
            Directory.Delete(strDir, true);
        }

        // A 160x120 test pattern lasting 3.5 seconds.
        private string MakeVideo(string strName)
        {
            string strFilename = Path.Combine(strDir, strName);
            // Ten frames a second for 3.5 seconds; errors are the only output, and -y overwrites
            // an existing file.
            ProcessStartInfo psi = new ProcessStartInfo("ffmpeg",
                "-v error -y -f lavfi -i testsrc=size=160x120:rate=10 -t 3.5 -c:v mpeg4 \"" + strFilename + "\"");
            psi.UseShellExecute = false;
            using (Process p = Process.Start(psi))
            {
                p.WaitForExit();
                // A nonzero exit means ffmpeg failed, and the test stops here rather than reading
                // a file that may be missing.
                Assert.Equal(0, p.ExitCode);
            }
            return strFilename;
        }

        private string MakeFakeVideo()
        {
            string strFilename = Path.Combine(strDir, "fake.avi");
            File.WriteAllText(strFilename, "not a video");
            return strFilename;
        }

        private string MakeImage(string strName, ImageFormat format)
        {
            string strFilename = Path.Combine(strDir, strName);
            using (Bitmap bmp = new Bitmap(40, 30))
            {
                bmp.Save(strFilename, format);
            }
            return strFilename;
        }

        [Fact]
        public void GetVideoDetails_ReadsDurationAndSize_AndGivesEmptyDetailsForNonVideo()
        {
            VideoDetails details = VideoUtils.GetVideoDetails(MakeVideo("clip.mp4"));
            // The clip lasts 3.5 s and the expected duration is 3, so only whole seconds are kept.
            Assert.Equal(3, details.Duration);
            Assert.Equal(160, details.Width);
            Assert.Equal(120, details.Height);

            // A file named as a video that holds none, and a picture, which has no stream to play.
            foreach (string strFilename in new string[] { MakeFakeVideo(), MakeImage("still.png", ImageFormat.Png) })
            {
                // Neither file throws; both give zero for every field.
                details = VideoUtils.GetVideoDetails(strFilename);
                Assert.Equal(0, details.Duration);
                Assert.Equal(0, details.Width);
                Assert.Equal(0, details.Height);
            }
        }

        [Fact]
        public void VideoPlayer_PauseToggles_SeekMovesPosition_AndNonVideoLoadsNothing()
        {
            using (ctlVideoPlayer player = new ctlVideoPlayer())
            {
                player.PlayFile(MakeVideo("clip.mp4"));
                Assert.True(player.IsPlaying);
                Assert.Equal(3, player.VideoLength);

                // As btnPlay_Click does it: Pause() then read IsPlaying.
                player.Pause();
                Assert.False(player.IsPlaying);
                // A seek while paused moves the position without starting playback; after 300 ms
                // it still reads 2.
                player.VideoPosition = 2;
                Thread.Sleep(300);
                Assert.Equal(2, player.VideoPosition);

                player.Pause();
                Assert.True(player.IsPlaying);
                player.VideoPosition = 1;
                // Playback has resumed, so 1.1 s after seeking to 1 the position reads 2 in whole
                // seconds.
                Thread.Sleep(1100);
                Assert.Equal(2, player.VideoPosition);

                player.Stop();
                Assert.False(player.IsPlaying);
                // Stop both halts playback and puts the position back to 0.
                Assert.Equal(0, player.VideoPosition);

                // A file that cannot be played leaves nothing loaded, and Pause() does nothing.
                player.PlayFile(MakeFakeVideo());
                player.Pause();
                Assert.False(player.IsPlaying);
                Assert.Equal(0, player.VideoLength);
            }
        }

        // Images added to Now Playing go to the details view; the filmstrip is built from the
        // details when it is shown and takes the files added while it shows, and so do the thumbnails.
        [Fact]
        public void ImagesGoToTheDetails_AndToTheFilmstripOrThumbnailsShown()
        {
            // One PNG and one JPEG, so both formats are covered.
            string[] files = { MakeImage("a.png", ImageFormat.Png), MakeImage("b.jpg", ImageFormat.Jpeg) };

            using (frmMain frm = new frmMain())
            {
                Func<string, object> get = strName => typeof(frmMain).GetField(strName, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(frm);
                Action<string> add = strFilename => typeof(frmMain).GetMethod("AddFileToNowPlaying", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(frm, new object[] { strFilename });
                // Returns the file names of the thumbnail items inside a view's single
                // FlowLayoutPanel; Single throws if the view holds none or several.
                Func<string, string[]> tiles = strView => ((Control)get(strView)).Controls.OfType<FlowLayoutPanel>().Single().Controls.Cast<ctlThumbnailItem>().Select(item => item.Filename).ToArray();

                // a.png is added before the filmstrip is shown and b.jpg after, so the filmstrip
                // must both build from the details and follow later additions.
                add(files[0]);
                ((ToolStripMenuItem)get("filmstripToolStripMenuItem")).PerformClick();
                add(files[1]);
                // The fifth column of the details view holds each file's full path.
                Assert.Equal(files, ((ctlImgDetailsView)get("ctlImgDetailsView")).Items.Cast<ListViewItem>().Select(lvi => lvi.SubItems[4].Text));
                Assert.Equal(files, tiles("ctlImgFilmstripView"));
                // The thumbnail view has not been shown yet, so it holds no items.
                Assert.Empty(tiles("ctlImgThumbnailView"));

                ((ToolStripMenuItem)get("thumbnailToolStripMenuItem")).PerformClick();
                // Choosing the thumbnail view puts that control into the Now Playing tab, where it
                // then lists both files.
                Assert.Same(get("ctlImgThumbnailView"), ((NETXP.Controls.Docking.TabPage)get("tabNowPlaying")).Control);
                Assert.Equal(files, tiles("ctlImgThumbnailView"));
            }
        }

        [Fact]
        public void ImageDownloadManager_TellsOfAFailedDownload()
        {
            ImageDownloadManager downloads = new ImageDownloadManager();
            AsyncCompletedEventArgs args = null;
            downloads.DownloadFinished += (sender, e) => args = e;
            PostedCalls calls = new PostedCalls();

            // The download starts under PostedCalls, so its completion is posted there; the source
            // is a file URI to a missing file, which makes the download fail.
            calls.Start(() => downloads.Add(new Uri(Path.Combine(strDir, "missing.jpg")).AbsoluteUri, Path.Combine(strDir, "photo.jpg")));
            // Runs posted calls until the event handler has stored its arguments, or until 30 s
            // pass with nothing posted.
            calls.RunUntil(() => args != null);

            Assert.NotNull(args);
            // A failed download still raises DownloadFinished, carrying the failure in Error.
            Assert.NotNull(args.Error);
        }
    }
}
