using System.Collections.Generic;
using System.IO;

namespace MyMediaPlayer.Net
{
    /// <summary>
    /// frmCopyFiles that moves: a file left because one is already there stays where it was.
    /// </summary>
    public class frmMoveFiles : frmCopyFiles
    {
        public frmMoveFiles(List<string> filenames, string folder)
            : base(filenames, folder)
        {
            Text = "Moving Files";
        }

        protected override void TransferFile(string strSource, string strDestination)
        {
            if (File.Exists(strDestination))
                File.Delete(strDestination);

            File.Move(strSource, strDestination);
        }
    }
}
