using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using MyMediaPlayer.Net.Databases;

namespace MyMediaPlayer.Net
{
    public partial class frmMain : Form
    {
        #region Library Methods

        /// <summary>
        /// Sizes the virtual library list to the number of tracks the search text matches; the
        /// rows are then fetched on demand.
        /// </summary>
        private void UpdateLibraryListSize()
        {
            TrackDataClassesDataContext dbTrackable = new TrackDataClassesDataContext();
            GetTotalTracksFilteredResult qCount = dbTrackable.GetTotalTracksFiltered(this.txtLibrarySearch.Text).SingleOrDefault();
            this.lstLibrary.VirtualListSize = Convert.ToInt32(qCount.TotalTracks);
        }

        /// <summary>
        /// Takes the selected range of the library list from the rows the list holds selected.
        /// Mono raises ItemSelectionChanged for each row of a shift-selection, not one range, and
        /// after a click a range deselection of the whole list while the rows stay selected.
        /// </summary>
        private void UpdateLibrarySelectionRange()
        {
            if (this.lstLibrary.SelectedIndices.Count > 0)
            {
                this.iLibrarySelectionStartIndex = this.lstLibrary.SelectedIndices.Cast<int>().Min();
                this.iLibrarySelectionEndIndex = this.lstLibrary.SelectedIndices.Cast<int>().Max();
            }
            else
            {
                this.iLibrarySelectionStartIndex = -1;
                this.iLibrarySelectionEndIndex = -1;
            }
        }

        /// <summary>
        /// Of the rows fetched for the selected range, those the list holds selected: a
        /// Ctrl-selection is not a range. With no row selected, the rows are kept as fetched.
        /// </summary>
        private IEnumerable<GetTracksFilteredResult> SelectedLibraryRows(IEnumerable<GetTracksFilteredResult> rows)
        {
            if (this.lstLibrary.SelectedIndices.Count == 0)
                return rows;
            HashSet<int> setSelected = new HashSet<int>(this.lstLibrary.SelectedIndices.Cast<int>());
            return rows.Where(row => setSelected.Contains((int)row.RowNumber - 1));
        }

        #endregion

        #region Library Events

        /// <summary>
        /// Imports the chosen folder and its subfolders in the background. The progress bar runs
        /// up to the number of files found, CalculateFilesInFolder's count.
        /// </summary>
        private void mnuMainAddFolderToLibrary_Click(object sender, EventArgs e)
        {
            if (!this.wrkAddFilesToLibrary.IsBusy && this.dlgCopyToFolder.ShowDialog() == DialogResult.OK)
            {
                this.iCurrentFilesToLibrary = 0;
                this.prgAddFilesToLibrary.Value = 0;
                this.prgAddFilesToLibrary.Maximum = CalculateFilesInFolder(this.dlgCopyToFolder.SelectedPath, true);
                this.wrkAddFilesToLibrary.RunWorkerAsync(this.dlgCopyToFolder.SelectedPath);
            }
        }

        private void wrkAddFilesToLibrary_DoWork(object sender, DoWorkEventArgs e)
        {
            // AddTrackToLibrary saves covers into the coverart folder beside the program, which
            // must exist for the save.
            Directory.CreateDirectory(Path.GetDirectoryName(GetCoverArtPath(String.Empty)));
            AddFilesFromFolderToLibrary((string)e.Argument, true);
        }

        /// <summary>
        /// The progress is the number of tracks added so far. Tracks listed by a playlist may lie
        /// outside the folder, so the count can pass the number of files found.
        /// </summary>
        private void wrkAddFilesToLibrary_ProgressChanged(object sender, ProgressChangedEventArgs e)
        {
            this.prgAddFilesToLibrary.Value = Math.Min(e.ProgressPercentage, this.prgAddFilesToLibrary.Maximum);
        }

        private void wrkAddFilesToLibrary_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            this.prgAddFilesToLibrary.Value = 0;
            // the cached rows may no longer be the ones at their indexes, and a list of the same
            // size is not redrawn by itself
            this.lstLibraryCache = null;
            UpdateLibraryListSize();
            this.lstLibrary.Invalidate();
        }

        #endregion
    }
}
