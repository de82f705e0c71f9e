/*
 * Tests the copy, move and properties dialogs against real files in a temporary folder. Each copy
 * or move test fills a source folder and a target folder. It answers the form's AskFileExists hook
 * instead of a prompt, calls ProcessFiles directly, and then checks the file contents and the
 * names it was asked about. The properties tests read the rows of lvwProperties into a dictionary
 * from name to value.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using MyMediaPlayer.Net;
using Xunit;

namespace MyMediaPlayer.Net.Tests
{
    public class DialogTests : IDisposable
    {
        /// <summary>
        /// xUnit makes a new instance for each test, and the GUID gives each instance its own root
        /// folder.
        /// </summary>
        private readonly string strRoot = Path.Combine(Path.GetTempPath(), "DialogTests" + Guid.NewGuid().ToString("N"));
        private readonly string strSource;
        private readonly string strFolder;

        public DialogTests()
        {
            strSource = Directory.CreateDirectory(Path.Combine(strRoot, "source")).FullName;
            strFolder = Directory.CreateDirectory(Path.Combine(strRoot, "folder")).FullName;
        }

        public void Dispose()
        {
            // The recursive delete removes everything a test wrote, including files moved or
            // copied into the folder.
            Directory.Delete(strRoot, true);
        }

        /// <summary>
        /// The write time is set after writing, because writing stamps the current time; the
        /// overwrite-older answers compare these times.
        /// </summary>
        private static string Write(string strDir, string strName, string strText, DateTime dtWritten)
        {
            string strPath = Path.Combine(strDir, strName);
            File.WriteAllText(strPath, strText);
            File.SetLastWriteTimeUtc(strPath, dtWritten);
            return strPath;
        }

        // older.mp3 is older and larger in the folder than in the source, smaller.mp3 newer and
        // smaller, new.mp3 is not in the folder yet.
        [Theory]
        [InlineData(FileExistsStatus.DontOverwriteOnce, false, false, 2)]
        [InlineData(FileExistsStatus.DontOverwriteAll, false, false, 1)]
        [InlineData(FileExistsStatus.OverwriteOnce, true, true, 2)]
        [InlineData(FileExistsStatus.OverwriteAll, true, true, 1)]
        [InlineData(FileExistsStatus.OverwriteOlderOnce, true, false, 2)]
        [InlineData(FileExistsStatus.OverwriteOlderAll, true, false, 1)]
        [InlineData(FileExistsStatus.OverwriteSmallerOnce, false, true, 2)]
        [InlineData(FileExistsStatus.OverwriteSmallerAll, false, true, 1)]
        [InlineData(FileExistsStatus.Unknown, false, false, 2)]
        public void CopyAsksForEachExistingFileUnlessAnsweredForAllAndFollowsTheAnswer(FileExistsStatus fes, bool bOlderReplaced, bool bSmallerReplaced, int iAsks)
        {
            DateTime dtNow = DateTime.UtcNow;
            List<string> lstFiles = new List<string>
            {
                Write(strSource, "older.mp3", "source older", dtNow),
                Write(strSource, "smaller.mp3", "source smaller, the larger one", dtNow.AddDays(-2)),
                Write(strSource, "new.mp3", "source new", dtNow),
            };
            Write(strFolder, "older.mp3", "folder older, the larger one", dtNow.AddDays(-1));
            Write(strFolder, "smaller.mp3", "folder smaller", dtNow.AddDays(-1));

            List<string> lstAsked = new List<string>();
            using (frmCopyFiles frm = new frmCopyFiles(lstFiles, strFolder))
            {
                frm.AskFileExists = s => { lstAsked.Add(Path.GetFileName(s)); return fes; };
                frm.ProcessFiles();
            }

            // An "All" answer is asked only once, for older.mp3, and is then applied to
            // smaller.mp3 without asking. A "Once" answer, and Unknown, is asked for both files.
            // new.mp3 has no counterpart in the folder and is never asked about.
            Assert.Equal(new[] { "older.mp3", "smaller.mp3" }.Take(iAsks), lstAsked);
            Assert.Equal(bOlderReplaced ? "source older" : "folder older, the larger one", File.ReadAllText(Path.Combine(strFolder, "older.mp3")));
            Assert.Equal(bSmallerReplaced ? "source smaller, the larger one" : "folder smaller", File.ReadAllText(Path.Combine(strFolder, "smaller.mp3")));
            Assert.Equal("source new", File.ReadAllText(Path.Combine(strFolder, "new.mp3")));
            // Copying leaves every source in place, whatever the answer.
            Assert.True(lstFiles.All(File.Exists));
        }

        [Fact]
        public void MoveLeavesAFileNotOverwrittenInPlaceAndMovesTheRest()
        {
            DateTime dtNow = DateTime.UtcNow;
            string strKept = Write(strSource, "kept.mp3", "source kept", dtNow);
            string strMoved = Write(strSource, "moved.mp3", "source moved", dtNow);
            // Only kept.mp3 collides, so it is the only file that reaches AskFileExists.
            Write(strFolder, "kept.mp3", "folder kept", dtNow);

            using (frmMoveFiles frm = new frmMoveFiles(new List<string> { strKept, strMoved }, strFolder))
            {
                // Declining is expected to leave kept.mp3 in the source, while moved.mp3 leaves
                // the source folder.
                frm.AskFileExists = s => FileExistsStatus.DontOverwriteOnce;
                frm.ProcessFiles();
            }

            Assert.True(File.Exists(strKept));
            Assert.Equal("folder kept", File.ReadAllText(Path.Combine(strFolder, "kept.mp3")));
            Assert.False(File.Exists(strMoved));
            Assert.Equal("source moved", File.ReadAllText(Path.Combine(strFolder, "moved.mp3")));

            // Again with overwrite: the one left replaces the file there; a file already in the
            // folder is its own destination and stays.
            using (frmMoveFiles frm = new frmMoveFiles(new List<string> { strKept, Path.Combine(strFolder, "moved.mp3") }, strFolder))
            {
                // With overwrite, the kept.mp3 that was left behind now moves, and moved.mp3
                // already in the folder must keep its content.
                frm.AskFileExists = s => FileExistsStatus.OverwriteOnce;
                frm.ProcessFiles();
            }

            // kept.mp3 has now left the source and replaced the folder copy.
            Assert.False(File.Exists(strKept));
            Assert.Equal("source kept", File.ReadAllText(Path.Combine(strFolder, "kept.mp3")));
            Assert.Equal("source moved", File.ReadAllText(Path.Combine(strFolder, "moved.mp3")));
        }

        /// <summary>
        /// An mp3 file holding only an ID3v2.3 tag with the given text frames.
        /// </summary>
        private static string WriteMp3(string strPath, params string[] strFrames)
        {
            // Frames are built in memory first, so their total size is known for the header. Each
            // frame is a four-letter id, then a big-endian size that counts the encoding byte. Two
            // flag bytes and an encoding byte of 0 follow as three zeros, then the ASCII text.
            MemoryStream ms = new MemoryStream();
            for (int iFrame = 0; iFrame < strFrames.Length; iFrame += 2)
            {
                byte[] bText = Encoding.ASCII.GetBytes(strFrames[iFrame + 1]);
                ms.Write(Encoding.ASCII.GetBytes(strFrames[iFrame]), 0, 4);
                ms.Write(BitConverter.GetBytes(bText.Length + 1).Reverse().ToArray(), 0, 4);
                ms.Write(new byte[3], 0, 3);
                ms.Write(bText, 0, bText.Length);
            }
            // 32 zero bytes of padding follow the frames.
            ms.Write(new byte[32], 0, 32);

            byte[] bHeader = { (byte)'I', (byte)'D', (byte)'3', 3, 0, 0 };
            // The header is "ID3", version 3.0 and no flags, then the size as plain big-endian
            // bytes. ID3v2 sizes use seven bits per byte, so this holds only while the tag stays
            // under 128 bytes, which these few short frames do.
            File.WriteAllBytes(strPath, bHeader.Concat(BitConverter.GetBytes((int)ms.Length).Reverse()).Concat(ms.ToArray()).ToArray());
            return strPath;
        }

        [Fact]
        public void PropertiesOfAFileThatIsGoneLeaveItsSizeEmpty()
        {
            // No file is created at this path, so the dialog is opened on a missing file.
            string strGone = Path.Combine(strSource, "gone.mp3");

            Dictionary<string, string> dictRows;
            using (frmAudioProperties frm = new frmAudioProperties(strGone))
            {
                dictRows = frm.lvwProperties.Items.Cast<System.Windows.Forms.ListViewItem>().ToDictionary(l => l.SubItems[0].Text, l => l.SubItems[1].Text);
            }

            // Size is expected empty while Filename still shows the path.
            Assert.Equal("", dictRows["Size"]);
            Assert.Equal(strGone, dictRows["Filename"]);
        }

        [Fact]
        public void GroupPropertiesShowOnlyTheValuesAllFilesShare()
        {
            // Artist is the same in all three files. Album differs in the third, and titles and
            // tracks differ between files, so only Artist keeps its value.
            List<string> lstFiles = new List<string>
            {
                WriteMp3(Path.Combine(strSource, "1.mp3"), "TIT2", "One", "TPE1", "Band", "TALB", "Album", "TRCK", "1/2"),
                WriteMp3(Path.Combine(strSource, "2.mp3"), "TIT2", "Two", "TPE1", "Band", "TALB", "Album", "TRCK", "2/2"),
                WriteMp3(Path.Combine(strSource, "3.mp3"), "TIT2", "Three", "TPE1", "Band", "TALB", "Other", "TRCK", "2/2"),
            };

            Dictionary<string, string> dictRows;
            using (frmGroupAudioProperties frm = new frmGroupAudioProperties(lstFiles))
            {
                dictRows = frm.lvwProperties.Items.Cast<System.Windows.Forms.ListViewItem>().ToDictionary(l => l.SubItems[0].Text, l => l.SubItems[1].Text);
            }

            Assert.Equal("Band", dictRows["Artist"]);
            // The format shared by all three mp3 files is kept as well.
            Assert.Equal("MPEG 1 Layer 3", dictRows["Format"]);
            Assert.Equal("", dictRows["Title"]);
            Assert.Equal("", dictRows["Album"]);
            Assert.Equal("", dictRows["Track"]);
            // Filename differs per file and is blank too.
            Assert.Equal("", dictRows["Filename"]);
        }
    }
}
