/*
 * Holds the main window's playback state and its menu, view and Now Playing handlers. Load reads
 * the options from the registry, sizes the library list and may sign in to Last.fm; FormClosing
 * writes the options back. PlayFile first stops whatever plays, a video or a BASS stream, and then
 * routes the file by its kind. Each view keeps its own playing-row index, -1 for none:
 * RemoveSelectedTracks shifts these through MoveIndexOnRemove, and SetView resets the index of any
 * view it rebuilds. Every handler here reads a Now Playing row's file path from SubItems[4].
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using Un4seen.Bass;
using MyUtils;

namespace MyMediaPlayer.Net
{
    public partial class frmMain : Form
    {
        #region Variables

        // Playing row of each view; -1 when nothing in that view plays.
        private int iCurrentNowPlayingIndexPlaying = -1;
        /// <summary>
        /// Album view needs two indexes: the album control, and the track within that control.
        /// </summary>
        private int iCurrentAlbumViewControlIndexPlaying = -1;
        private int iCurrentAlbumViewIndexPlaying = -1;
        private int iCurrentCoverArtIndexPlaying = -1;
        private int iCurrentArtistViewIndexPlaying = -1;

        // Audio stream being played; 0 when none.
        private int iCurrentStream = 0;
        /// <summary>
        /// Set only for audio streams; for video, the player's own IsPlaying is consulted instead.
        /// </summary>
        private bool bIsPlaying = false;
        // Files played lately, which shuffle passes over.
        private List<string> lstLastShuffle = new List<string>();
        // Whether the context menu was opened on a file.
        private bool bShowFileContext = false;

        // Library list: the rows cached for the virtual list, and the selection; -1 for none.
        private ListViewItem[] lstLibraryCache = null;
        private int iFirstLibraryCacheIndex = 0;
        private int iLibrarySelectionStartIndex = -1;
        private int iLibrarySelectionEndIndex = -1;
        private int iLibraryLastSelectedIndex = -1;
        /// <summary>
        /// Reset to 0 before each folder import starts.
        /// </summary>
        private int iCurrentFilesToLibrary = 0;
        private List<string> lstPlaylistsLoading = new List<string>();

        /// <summary>
        /// A single instance, created together with the form.
        /// </summary>
        private frmFindSong frmFindSong = new frmFindSong();
        /// <summary>
        /// Stays null until a sign-in returns a session; the scrobbling menu item depends on this.
        /// </summary>
        private LastFM lastFM = null;
        /// <summary>
        /// Null until Load has run; FormClosing reads it without checking for null.
        /// </summary>
        private Options options = null;

        #endregion

        public frmMain()
        {
            InitializeComponent();
            // BASS must be initialised before PlayFile creates a stream. Here it uses the default
            // device (-1) at 44100 Hz.
            Bass.BASS_Init(-1, 44100, BASSInit.BASS_DEVICE_DEFAULT, IntPtr.Zero);
        }

        /// <summary>
        /// Loads the options; the stored window place, size and view are used when they are to be
        /// remembered. With nothing stored the defaults of Options are kept.
        /// </summary>
        private void frmMain_Load(object sender, EventArgs e)
        {
            // LoadFromRegistry returns false when nothing is stored, and the defaults are then
            // used.
            OptionsManager optionsManager = new OptionsManager();
            if (optionsManager.LoadFromRegistry())
            {
                this.options = optionsManager.Options;
                if (this.options.RememberPositioningAndViews)
                {
                    // The bounds are set before the window is maximised, so the stored normal size
                    // is what a restore returns to.
                    this.Bounds = new Rectangle(this.options.WindowX, this.options.WindowY, this.options.WindowWidth, this.options.WindowHeight);
                    if (this.options.IsWindowMaximised)
                        this.WindowState = FormWindowState.Maximized;
                    // SetView also rebuilds the stored view and switches to the Now Playing tab.
                    SetView(this.options.MediaView);
                }
            }
            else
            {
                this.options = new Options();
            }

            // The list size depends on the current search text, which is usually empty at start,
            // so every track is counted.
            UpdateLibraryListSize();
            // Runs after the options are set, because the auto-login flag is read from them.
            LastFMAutoLogin();
        }

        private void frmMain_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Window place, size and view are written only when the user asked for them to be
            // remembered.
            if (this.options.RememberPositioningAndViews)
            {
                // The size to come back to is the normal one, even when maximised or minimised.
                Rectangle rcBounds = (this.WindowState == FormWindowState.Normal) ? this.Bounds : this.RestoreBounds;
                this.options.WindowX = rcBounds.X;
                this.options.WindowY = rcBounds.Y;
                this.options.WindowWidth = rcBounds.Width;
                this.options.WindowHeight = rcBounds.Height;
                this.options.IsWindowMaximised = (this.WindowState == FormWindowState.Maximized);
                this.options.MediaView = GetCurrentView();
            }
            // Saved on every close, so the other option changes persist even when positions are
            // not remembered.
            OptionsManager.SaveToRegistry(this.options);
        }

        /// <summary>
        /// Plays a file: a video in the video player, an image in the image views, anything else
        /// as an audio stream, with the position bar running over its length in seconds.
        /// </summary>
        private void PlayFile(string strFilename)
        {
            // Stop what plays now
            if (IsVideoPlaying())
                ctlVideoPlayer1.Stop();
            // The handle is freed and zeroed, so the later checks for 0 see that no audio stream
            // is open.
            if (this.iCurrentStream != 0)
            {
                Bass.BASS_StreamFree(this.iCurrentStream);
                this.iCurrentStream = 0;
            }
            // Resets the controls to the stopped state; if the new file fails to open, they stay
            // that way.
            this.tmrPlayback.Enabled = false;
            this.bIsPlaying = false;
            this.tbarPosition.Value = 0;
            this.btnPlay.Image = Image.FromStream(CommonUtils.GetEmbeddedFile("MyMediaPlayer.Net.Resources.play.gif"));

            // Shuffle passes over the files played lately: all of the list but one at most.
            this.lstLastShuffle.Add(strFilename);
            // The list is kept shorter than Now Playing. Example: with 3 rows and [a,b], adding c
            // gives 3 entries, so a is dropped, leaving [b,c]. With an empty Now Playing list, the
            // loop empties the list and then stops on the Count > 0 guard.
            while (this.lstLastShuffle.Count > 0 && this.lstLastShuffle.Count >= this.lstNowPlaying.Items.Count)
                this.lstLastShuffle.RemoveAt(0);

            // Video takes priority over the image test; a file that is neither is treated as
            // audio.
            if (FormatUtils.IsSupportedVideo(strFilename))
            {
                ctlVideoPlayer1.PlayFile(strFilename);
                DisplayVideo();
                this.tbarPosition.Maximum = ctlVideoPlayer1.VideoLength;
                this.tmrPlayback.Enabled = true;
                this.btnPlay.Image = Image.FromStream(CommonUtils.GetEmbeddedFile("MyMediaPlayer.Net.Resources.pause.gif"));
            }
            else if (FormatUtils.IsSupportedImage(strFilename))
            {
                // No timer or stream starts for an image, so the button keeps its play image.
                SetToImageView();
            }
            else
            {
                SetToAudioView();
                // Offset 0 and length 0 open the whole file; BASS_UNICODE marks the name as a
                // UTF-16 string. A result of 0 means the file could not be opened, and playback
                // then stays stopped.
                this.iCurrentStream = Bass.BASS_StreamCreateFile(strFilename, 0, 0, BASSFlag.BASS_UNICODE);
                if (this.iCurrentStream != 0)
                {
                    // The position bar counts whole seconds: a 215.6 s track gives a maximum of
                    // 216.
                    this.tbarPosition.Maximum = (int)Math.Round(Bass.BASS_ChannelBytes2Seconds(this.iCurrentStream, Bass.BASS_ChannelGetLength(this.iCurrentStream)));
                    // false means the stream starts from its current position, which for a fresh
                    // stream is the start.
                    Bass.BASS_ChannelPlay(this.iCurrentStream, false);
                    this.tmrPlayback.Enabled = true;
                    this.btnPlay.Image = Image.FromStream(CommonUtils.GetEmbeddedFile("MyMediaPlayer.Net.Resources.pause.gif"));
                    this.bIsPlaying = true;
                }
            }
        }

        #region Menu Events

        private void mnuMainPlayFile_Click(object sender, EventArgs e)
        {
            if (this.dlgPlayFile.ShowDialog() == DialogResult.OK)
            {
                // Each chosen file goes to AddFileToNowPlaying in the order the dialog returns
                // them.
                foreach (string strFilename in this.dlgPlayFile.FileNames)
                    AddFileToNowPlaying(strFilename);
            }
        }

        private void mnuMainPlayFolder_Click(object sender, EventArgs e)
        {
            if (this.dlgPlayFolder.ShowDialog() == DialogResult.OK)
            {
                // Counts files in subfolders too; a folder that yields 0 files adds nothing.
                if (CalculateFilesInFolder(this.dlgPlayFolder.SelectedPath, true) > 0)
                    AddFilesFromFolder(this.dlgPlayFolder.SelectedPath, true);
            }
        }

        /// <summary>
        /// Plays the selected row of the Now Playing list; with none, goes on with what is paused.
        /// </summary>
        private void mnuMainPlay_Click(object sender, EventArgs e)
        {
            // Only in Details view with a selection: the first selected row is focused and played
            // through the double-click path.
            if (this.tabNowPlaying.Control == this.lstNowPlaying && this.lstNowPlaying.SelectedItems.Count > 0)
            {
                this.lstNowPlaying.FocusedItem = this.lstNowPlaying.SelectedItems[0];
                this.lstNowPlaying_DoubleClick(this.lstNowPlaying, EventArgs.Empty);
            }
            else if (IsVideoPlaying() ? !this.ctlVideoPlayer1.IsPlaying : !this.bIsPlaying)
            {
                // Resumes through the play button's handler, which is reached only when nothing is
                // playing.
                this.btnPlay_Click(this.btnPlay, EventArgs.Empty);
            }
        }

        /// <summary>
        /// Stops and goes back to the start of the track; Play starts it again from there.
        /// </summary>
        private void mnuMainStop_Click(object sender, EventArgs e)
        {
            // The stream is stopped and rewound, not freed, so Play can start it again from
            // position 0.
            if (IsVideoPlaying())
            {
                this.ctlVideoPlayer1.Stop();
            }
            else if (this.iCurrentStream != 0)
            {
                Bass.BASS_ChannelStop(this.iCurrentStream);
                Bass.BASS_ChannelSetPosition(this.iCurrentStream, 0);
            }
            this.tmrPlayback.Enabled = false;
            this.tbarPosition.Value = 0;
            this.btnPlay.Image = Image.FromStream(CommonUtils.GetEmbeddedFile("MyMediaPlayer.Net.Resources.play.gif"));
            // The remaining steps run even when nothing was loaded, leaving the controls in the
            // stopped state.
            this.bIsPlaying = false;
        }

        private void mnuMainSelectAll_Click(object sender, EventArgs e)
        {
            // The list is virtual, so each index is selected one by one, and the range is set
            // directly rather than by the selection events.
            if (this.tabsViews.SelectedTab == this.tabLibrary)
            {
                for (int i = 0; i < this.lstLibrary.VirtualListSize; i++)
                    this.lstLibrary.SelectedIndices.Add(i);
                this.iLibrarySelectionStartIndex = 0;
                this.iLibrarySelectionEndIndex = this.lstLibrary.VirtualListSize - 1;
            }
            else
            {
                // Any view other than Library selects every Now Playing row.
                foreach (ListViewItem lvItem in this.lstNowPlaying.Items)
                    lvItem.Selected = true;
            }
        }

        private void mnuMainRemove_Click(object sender, EventArgs e)
        {
            RemoveSelectedTracks();
        }

        /// <summary>
        /// Removes the selected tracks, as Remove does, and deletes their files, once asked.
        /// </summary>
        private void mnuMainDelete_Click(object sender, EventArgs e)
        {
            // Files are deleted only after a Yes answer, and only after their rows are gone from
            // the lists.
            if (MessageBox.Show(this, "Delete the selected files from the disk?", this.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) == DialogResult.Yes)
            {
                foreach (string strFilename in RemoveSelectedTracks())
                    File.Delete(strFilename);
            }
        }

        /// <summary>
        /// Takes the selected tracks out of the view on show (the list, or the focused album) and
        /// out of the Now Playing list, keeping the playing indexes on the rows they named.
        /// Returns the files of the tracks.
        /// </summary>
        private List<string> RemoveSelectedTracks()
        {
            List<string> lstFiles = new List<string>();
            // In Details view the files come from the selected rows. The rows themselves are
            // removed by the Now Playing loop below.
            if (this.tabNowPlaying.Control == this.lstNowPlaying)
            {
                foreach (ListViewItem lvItem in this.lstNowPlaying.SelectedItems)
                    lstFiles.Add(lvItem.SubItems[4].Text);
            }
            else if (this.tabNowPlaying.Control == this.fpnlAlbumView)
            {
                // Controls and tracks are walked backwards, so RemoveAt never shifts an index that
                // is still to be visited.
                for (int iControl = this.fpnlAlbumView.Controls.Count - 1; iControl >= 0; iControl--)
                {
                    ctlAlbumItem ctlAlbum = (ctlAlbumItem)this.fpnlAlbumView.Controls[iControl];
                    // Only albums whose track list has focus give up their selected tracks.
                    if (!ctlAlbum.IsTracksFocused)
                        continue;
                    for (int iTrack = ctlAlbum.Tracks.Count - 1; iTrack >= 0; iTrack--)
                    {
                        if (!ctlAlbum.Tracks[iTrack].Selected)
                            continue;
                        lstFiles.Add(ctlAlbum.Tracks[iTrack].SubItems[4].Text);
                        ctlAlbum.Tracks.RemoveAt(iTrack);
                        // Only the playing album's track index is shifted; for other albums the
                        // playing index is unaffected.
                        if (iControl == this.iCurrentAlbumViewControlIndexPlaying)
                            this.iCurrentAlbumViewIndexPlaying = MoveIndexOnRemove(this.iCurrentAlbumViewIndexPlaying, iTrack);
                    }
                    // An album is never left without tracks.
                    if (ctlAlbum.Tracks.Count == 0)
                    {
                        // Removing an album control shifts the playing control index. Example:
                        // playing control 3 with control 1 removed becomes 2.
                        this.fpnlAlbumView.Controls.RemoveAt(iControl);
                        this.iCurrentAlbumViewControlIndexPlaying = MoveIndexOnRemove(this.iCurrentAlbumViewControlIndexPlaying, iControl);
                    }
                }
            }

            // Every Now Playing row whose file is in the list goes, including duplicate rows of
            // the same file and rows for tracks removed from album view.
            for (int i = this.lstNowPlaying.Items.Count - 1; i >= 0; i--)
            {
                if (lstFiles.Contains(this.lstNowPlaying.Items[i].SubItems[4].Text))
                {
                    this.lstNowPlaying.Items.RemoveAt(i);
                    this.iCurrentNowPlayingIndexPlaying = MoveIndexOnRemove(this.iCurrentNowPlayingIndexPlaying, i);
                }
            }
            return lstFiles;
        }

        /// <summary>
        /// The index of a row once the row at iRemoved is gone: -1 when it was that row.
        /// </summary>
        private static int MoveIndexOnRemove(int iIndex, int iRemoved)
        {
            // Examples: index 5 with row 2 removed gives 4; index 1 stays 1; -1 stays -1, since it
            // is below any removed row.
            if (iIndex == iRemoved)
                return -1;
            return (iIndex > iRemoved) ? iIndex - 1 : iIndex;
        }

        #endregion

        #region View Menu Events

        /// <summary>
        /// The view menu's items, in the order of View.
        /// </summary>
        private ToolStripMenuItem[] GetViewMenuItems()
        {
            // The order must match View, because SetView compares each position to (int)vwView and
            // the click handler casts the position back to View.
            return new ToolStripMenuItem[] { detailsToolStripMenuItem, albumToolStripMenuItem, coverArtToolStripMenuItem, artistToolStripMenuItem,
                                             videoDetailsToolStripMenuItem, imageDetailsToolStripMenuItem, filmstripToolStripMenuItem, thumbnailToolStripMenuItem };
        }

        private void viewToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // The clicked item's position in the array gives the View value.
            SetView((View)Array.IndexOf(GetViewMenuItems(), sender));
        }

        /// <summary>
        /// Checks the view's menu item alone and shows the view in the Now Playing tab, built
        /// anew from the Now Playing list (or from the image details for the image views).
        /// </summary>
        private void SetView(View vwView)
        {
            // Exactly one item ends up checked, the one at the view's position.
            ToolStripMenuItem[] aryViewItems = GetViewMenuItems();
            for (int i = 0; i < aryViewItems.Length; i++)
                aryViewItems[i].Checked = (i == (int)vwView);

            switch (vwView)
            {
                case View.Details:
                    this.tabNowPlaying.Control = this.lstNowPlaying;
                    break;
                case View.Album:
                    // Album, cover art, artist, filmstrip and thumbnail views are cleared and
                    // refilled on each switch, so their playing indexes no longer name a row and
                    // are reset.
                    this.fpnlAlbumView.Controls.Clear();
                    this.iCurrentAlbumViewControlIndexPlaying = -1;
                    this.iCurrentAlbumViewIndexPlaying = -1;
                    this.tabNowPlaying.Control = this.fpnlAlbumView;
                    PopulateAlbumView();
                    break;
                case View.CoverArt:
                    this.ctlCoverView.Clear();
                    this.iCurrentCoverArtIndexPlaying = -1;
                    this.tabNowPlaying.Control = this.ctlCoverView;
                    PopulateCoverView();
                    break;
                case View.Artist:
                    this.ctlArtistsView.Items.Clear();
                    this.iCurrentArtistViewIndexPlaying = -1;
                    this.tabNowPlaying.Control = this.ctlArtistsView;
                    PopulateArtistView();
                    break;
                case View.VideoDetails:
                    SetToVideoView();
                    break;
                case View.ImageDetails:
                    // Image details are shown as they stand, without a rebuild.
                    this.tabNowPlaying.Control = this.ctlImgDetailsView;
                    break;
                case View.Filmstrip:
                    this.ctlImgFilmstripView.Clear();
                    this.tabNowPlaying.Control = this.ctlImgFilmstripView;
                    PopulateFilmstrip();
                    break;
                case View.Thumbnail:
                    this.ctlImgThumbnailView.Clear();
                    this.tabNowPlaying.Control = this.ctlImgThumbnailView;
                    PopulateThumbnailView();
                    break;
            }
            // Every view, including video, ends with the Now Playing tab on show.
            this.tabsViews.SelectedTab = this.tabNowPlaying;
        }

        #endregion

        #region Now Playing Events

        private void lstNowPlaying_DoubleClick(object sender, EventArgs e)
        {
            // The old row is deselected before the index changes, and the new row is selected
            // after the file starts.
            if (this.lstNowPlaying.FocusedItem != null)
            {
                DeselectTrack(this.iCurrentNowPlayingIndexPlaying);
                this.iCurrentNowPlayingIndexPlaying = this.lstNowPlaying.FocusedItem.Index;
                PlayFile(this.lstNowPlaying.FocusedItem.SubItems[4].Text);
                SelectTrack(this.iCurrentNowPlayingIndexPlaying);
            }
        }

        private void ctlAlbum_PlayTrack(object sender, PlayTrackEventArgs args)
        {
            // A track whose file no longer exists is ignored, and the current playback goes on.
            if (File.Exists(args.Filename) == true)
            {
                // Both views lose their old highlight, because playing from an album supersedes a
                // row played from Now Playing.
                this.DeselectTrackInAlbumView(this.iCurrentAlbumViewControlIndexPlaying, this.iCurrentAlbumViewIndexPlaying);
                this.DeselectTrackInNowPlaying(this.iCurrentNowPlayingIndexPlaying);
                this.PlayFile(args.Filename);

                // The event supplies the control and track position within the album view.
                this.iCurrentAlbumViewControlIndexPlaying = args.ControlIndex;
                this.iCurrentAlbumViewIndexPlaying = args.TrackIndex;
                this.SelectTrack(this.iCurrentAlbumViewControlIndexPlaying, this.iCurrentAlbumViewIndexPlaying);
            }
        }

        private void ctlAlbum_NextTrack(object sender, EventArgs e)
        {
            this.PlayNextTrack();
        }

        private void ctlAlbum_PrevTrack(object sender, EventArgs e)
        {
            this.PlayPrevTrack();
        }

        private void ctlAlbum_FileContextMenuChanged(object sender, FileContextMenuChangedEventArgs args)
        {
            // Records whether the album control's context menu was opened over a file.
            this.bShowFileContext = args.ShowFileContextMenu;
        }

        private void ctlCoverView_GetCoverArtViewDataItems(object sender, GetCoverArtViewDataItemsEventArgs args)
        {
            // Column 3 is compared with the album name.
            args.DataItems = GetNowPlayingFiles(3, args.Album);
        }

        private void ctlArtistsView_GetArtistViewDataItems(object sender, GetArtistViewDataItemsEventArgs args)
        {
            // Column 1 is compared with the artist name.
            args.DataItems = GetNowPlayingFiles(1, args.Artist);
        }

        /// <summary>
        /// The files of the Now Playing rows whose column iColumn reads strValue, in list order.
        /// </summary>
        private List<string> GetNowPlayingFiles(int iColumn, string strValue)
        {
            List<string> lstFiles = new List<string>();
            foreach (ListViewItem lvItem in this.lstNowPlaying.Items)
            {
                // The comparison is exact and case-sensitive, so "ABBA" and "Abba" are different
                // values.
                if (lvItem.SubItems[iColumn].Text == strValue)
                    lstFiles.Add(lvItem.SubItems[4].Text);
            }
            return lstFiles;
        }

        private void ctlVideoDetailsView1_PlayVideo(object sender, PlayVideoEventArgs args)
        {
            // Videos picked in the video details view go through the same PlayFile path as
            // everything else.
            this.PlayFile(args.Filename);
        }

        #endregion
    }
}
