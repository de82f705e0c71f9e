/*
 * Handles the playback queue and the media views of the main form: moving to the next, previous or
 * a random track, adding files to the Now Playing list, and building the album, cover, artist and
 * image views. Which view is active is read from tabNowPlaying.Control, and each audio view has
 * its own index field for the current track. Every navigation step calls DeselectTrack with the
 * old index, updates the index, calls PlayFile and then SelectTrack with the new index. Audio rows
 * keep the file path in column index 4, after Title, Artist, Time and Album, and the views are
 * rebuilt from those rows.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.IO;
using NETXP.Controls.Docking;
using MyUtils;
using Tagging;
using DirectShowLib;

namespace MyMediaPlayer.Net
{
    public partial class frmMain : Form
    {
        /// <summary>
        /// Moves to the following track in whichever audio view is showing, honouring the shuffle
        /// and repeat menu items. At the end of a list with repeat off, nothing changes and the
        /// current index stays on the last track.
        /// </summary>
        private void PlayNextTrack()
        {
            // Each branch uses only its own view's index field, so switching tabs does not carry
            // the position from one view to another.
            if (tabNowPlaying.Control == lstNowPlaying) // Now Playing
            {
                // A negative index stops the move, so Next does nothing until a track has been
                // started in this view.
                if (lstNowPlaying.Items.Count > 0 && iCurrentNowPlayingIndexPlaying >= 0)
                {
                    // With shuffle on, the direction is ignored and a random track is picked
                    // instead.
                    if (mnuMainShuffle.Checked)
                    {
                        PlayRandomTrack();
                    }
                    else
                    {
                        // Example: with 5 rows and index 3, 3 + 1 < 5 holds and row 4 plays; with
                        // index 4, 4 + 1 < 5 fails and the repeat check decides.
                        if (iCurrentNowPlayingIndexPlaying + 1 < lstNowPlaying.Items.Count)
                        {
                            // DeselectTrack must run before the increment, because it is passed
                            // the index of the track being left.
                            DeselectTrack(iCurrentNowPlayingIndexPlaying);
                            iCurrentNowPlayingIndexPlaying++;
                            // Column index 4 holds the file path; the other columns are display
                            // text.
                            string strCurrentTrack = lstNowPlaying.Items[iCurrentNowPlayingIndexPlaying].SubItems[4].Text;
                            PlayFile(strCurrentTrack);
                            SelectTrack(iCurrentNowPlayingIndexPlaying);
                        }
                        else
                        {
                            if (mnuMainRepeat.Checked)
                            {
                                DeselectTrack(iCurrentNowPlayingIndexPlaying);
                                // Repeat wraps from the last row back to row 0.
                                iCurrentNowPlayingIndexPlaying = 0;
                                string strCurrentTrack = lstNowPlaying.Items[0].SubItems[4].Text;
                                PlayFile(strCurrentTrack);
                                SelectTrack(iCurrentNowPlayingIndexPlaying);
                            }
                        }
                    }
                }
            }
            else if (tabNowPlaying.Control == fpnlAlbumView) // Album View
            {
                // Only the album control index is checked here, not the number of rows; both
                // indexes must point at an existing album control and track.
                if (iCurrentAlbumViewControlIndexPlaying >= 0)
                {
                    if (mnuMainShuffle.Checked)
                    {
                        PlayRandomTrack();
                    }
                    else
                    {
                        // First tries the next track inside the current album control.
                        if (iCurrentAlbumViewIndexPlaying + 1 < ((ctlAlbumItem)fpnlAlbumView.Controls[iCurrentAlbumViewControlIndexPlaying]).Tracks.Count)
                        {
                            DeselectTrack(iCurrentAlbumViewControlIndexPlaying, iCurrentAlbumViewIndexPlaying);
                            iCurrentAlbumViewIndexPlaying++;
                            ctlAlbumItem ctlView = (ctlAlbumItem)fpnlAlbumView.Controls[iCurrentAlbumViewControlIndexPlaying];
                            string strCurrentTrack = ctlView.Tracks[iCurrentAlbumViewIndexPlaying].SubItems[4].Text;
                            PlayFile(strCurrentTrack);
                            SelectTrack(iCurrentAlbumViewControlIndexPlaying, iCurrentAlbumViewIndexPlaying);
                        }
                        else
                        {
                            // Otherwise moves to the first track of the next album control, if one
                            // exists.
                            if (iCurrentAlbumViewControlIndexPlaying < fpnlAlbumView.Controls.Count - 1)
                            {
                                DeselectTrack(iCurrentAlbumViewControlIndexPlaying, iCurrentAlbumViewIndexPlaying);
                                iCurrentAlbumViewIndexPlaying = 0;
                                // Example: with 3 album controls, leaving the last track of
                                // control 1 gives control 2 and track 0; leaving the last track of
                                // control 2 falls through to the repeat check.
                                iCurrentAlbumViewControlIndexPlaying++;
                                ctlAlbumItem ctlView = (ctlAlbumItem)fpnlAlbumView.Controls[iCurrentAlbumViewControlIndexPlaying];
                                string strCurrentTrack = ctlView.Tracks[iCurrentAlbumViewIndexPlaying].SubItems[4].Text;
                                PlayFile(strCurrentTrack);
                                SelectTrack(iCurrentAlbumViewControlIndexPlaying, iCurrentAlbumViewIndexPlaying);
                            }
                            else
                            {
                                // With repeat on, the last track of the last album wraps to track
                                // 0 of album control 0.
                                if (mnuMainRepeat.Checked)
                                {
                                    DeselectTrack(iCurrentAlbumViewControlIndexPlaying, iCurrentAlbumViewIndexPlaying);
                                    iCurrentAlbumViewIndexPlaying = 0;
                                    iCurrentAlbumViewControlIndexPlaying = 0;
                                    ctlAlbumItem ctlView = (ctlAlbumItem)fpnlAlbumView.Controls[iCurrentAlbumViewControlIndexPlaying];
                                    string strCurrentTrack = ctlView.Tracks[iCurrentAlbumViewIndexPlaying].SubItems[4].Text;
                                    PlayFile(strCurrentTrack);
                                    SelectTrack(iCurrentAlbumViewControlIndexPlaying, iCurrentAlbumViewIndexPlaying);
                                }
                            }
                        }
                    }
                }
            }
            else if (tabNowPlaying.Control == ctlCoverView) // Cover Art
            {
                // The cover view keeps one flat track list, so a single index is enough.
                if (ctlCoverView.Tracks.Count > 0 && iCurrentCoverArtIndexPlaying >= 0)
                {
                    if (mnuMainShuffle.Checked)
                    {
                        PlayRandomTrack();
                    }
                    else
                    {
                        if (iCurrentCoverArtIndexPlaying + 1 < ctlCoverView.Tracks.Count)
                        {
                            // The first argument is fixed at 0 here because this view has no album
                            // controls.
                            DeselectTrack(0, iCurrentCoverArtIndexPlaying);
                            iCurrentCoverArtIndexPlaying++;
                            string strCurrentTrack = ctlCoverView.Tracks[iCurrentCoverArtIndexPlaying].SubItems[4].Text;
                            PlayFile(strCurrentTrack);
                            SelectTrack(0, iCurrentCoverArtIndexPlaying);
                        }
                        else
                        {
                            if (mnuMainRepeat.Checked)
                            {
                                DeselectTrack(0, iCurrentCoverArtIndexPlaying);
                                // Wraps to the first track when repeat is on.
                                iCurrentCoverArtIndexPlaying = 0;
                                string strCurrentTrack = ctlCoverView.Tracks[0].SubItems[4].Text;
                                PlayFile(strCurrentTrack);
                                SelectTrack(0, iCurrentCoverArtIndexPlaying);
                            }
                        }
                    }
                }
            }
            else if (tabNowPlaying.Control == ctlArtistsView) // Artist View
            {
                // The artist view follows the same single-list pattern as the cover view, with its
                // own index field.
                if (ctlArtistsView.Tracks.Count > 0 && iCurrentArtistViewIndexPlaying >= 0)
                {
                    if (mnuMainShuffle.Checked)
                    {
                        PlayRandomTrack();
                    }
                    else
                    {
                        if (iCurrentArtistViewIndexPlaying + 1 < ctlArtistsView.Tracks.Count)
                        {
                            // The outer index is again fixed at 0 for this flat list.
                            DeselectTrack(0, iCurrentArtistViewIndexPlaying);
                            iCurrentArtistViewIndexPlaying++;
                            string strCurrentTrack = ctlArtistsView.Tracks[iCurrentArtistViewIndexPlaying].SubItems[4].Text;
                            PlayFile(strCurrentTrack);
                            SelectTrack(0, iCurrentArtistViewIndexPlaying);
                        }
                        else
                        {
                            if (mnuMainRepeat.Checked)
                            {
                                DeselectTrack(0, iCurrentArtistViewIndexPlaying);
                                iCurrentArtistViewIndexPlaying = 0;
                                string strCurrentTrack = ctlArtistsView.Tracks[0].SubItems[4].Text;
                                PlayFile(strCurrentTrack);
                                SelectTrack(0, iCurrentArtistViewIndexPlaying);
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Mirror of PlayNextTrack going backwards: it steps to the prior track, falls back to the
        /// prior album in album view, and wraps to the end only when repeat is on.
        /// </summary>
        private void PlayPrevTrack()
        {
            if (tabNowPlaying.Control == lstNowPlaying) // Now Playing
            {
                if (lstNowPlaying.Items.Count > 0 && iCurrentNowPlayingIndexPlaying >= 0)
                {
                    if (mnuMainShuffle.Checked)
                    {
                        PlayRandomTrack();
                    }
                    else
                    {
                        // Example: at index 0, 0 - 1 >= 0 fails, so without repeat nothing
                        // happens; with repeat and 5 rows, index becomes 4.
                        if (iCurrentNowPlayingIndexPlaying - 1 >= 0)
                        {
                            // The old index is deselected before it is decremented.
                            DeselectTrack(iCurrentNowPlayingIndexPlaying);
                            iCurrentNowPlayingIndexPlaying--;
                            string strCurrentTrack = lstNowPlaying.Items[iCurrentNowPlayingIndexPlaying].SubItems[4].Text;
                            PlayFile(strCurrentTrack);
                            SelectTrack(iCurrentNowPlayingIndexPlaying);
                        }
                        else
                        {
                            if (mnuMainRepeat.Checked)
                            {
                                DeselectTrack(iCurrentNowPlayingIndexPlaying);
                                // Repeat wraps from the first row to the last row, Count - 1.
                                iCurrentNowPlayingIndexPlaying = lstNowPlaying.Items.Count - 1;
                                string strCurrentTrack = lstNowPlaying.Items[iCurrentNowPlayingIndexPlaying].SubItems[4].Text;
                                PlayFile(strCurrentTrack);
                                SelectTrack(iCurrentNowPlayingIndexPlaying);
                            }
                        }
                    }
                }
            }
            else if (tabNowPlaying.Control == fpnlAlbumView) // Album View
            {
                if (iCurrentAlbumViewControlIndexPlaying >= 0)
                {
                    if (mnuMainShuffle.Checked)
                    {
                        PlayRandomTrack();
                    }
                    else
                    {
                        // First tries the prior track within the current album control.
                        if (iCurrentAlbumViewIndexPlaying - 1 >= 0)
                        {
                            DeselectTrack(iCurrentAlbumViewControlIndexPlaying, iCurrentAlbumViewIndexPlaying);
                            iCurrentAlbumViewIndexPlaying--;
                            ctlAlbumItem ctlView = (ctlAlbumItem)fpnlAlbumView.Controls[iCurrentAlbumViewControlIndexPlaying];
                            string strCurrentTrack = ctlView.Tracks[iCurrentAlbumViewIndexPlaying].SubItems[4].Text;
                            PlayFile(strCurrentTrack);
                            SelectTrack(iCurrentAlbumViewControlIndexPlaying, iCurrentAlbumViewIndexPlaying);
                        }
                        else
                        {
                            // Otherwise moves to the last track of the prior album control.
                            if (iCurrentAlbumViewControlIndexPlaying - 1 >= 0)
                            {
                                DeselectTrack(iCurrentAlbumViewControlIndexPlaying, iCurrentAlbumViewIndexPlaying);
                                iCurrentAlbumViewControlIndexPlaying--;
                                ctlAlbumItem ctlView = (ctlAlbumItem)fpnlAlbumView.Controls[iCurrentAlbumViewControlIndexPlaying];
                                // Example: moving back from track 0 of control 2, when control 1
                                // holds 4 tracks, lands on control 1 track 3.
                                iCurrentAlbumViewIndexPlaying = ctlView.Tracks.Count - 1;
                                string strCurrentTrack = ctlView.Tracks[iCurrentAlbumViewIndexPlaying].SubItems[4].Text;
                                PlayFile(strCurrentTrack);
                                SelectTrack(iCurrentAlbumViewControlIndexPlaying, iCurrentAlbumViewIndexPlaying);
                            }
                            else
                            {
                                if (mnuMainRepeat.Checked)
                                {
                                    DeselectTrack(iCurrentAlbumViewControlIndexPlaying, iCurrentAlbumViewIndexPlaying);
                                    // At the first track of the first album with repeat on, jumps
                                    // to the last track of the last album control.
                                    iCurrentAlbumViewControlIndexPlaying = fpnlAlbumView.Controls.Count - 1;
                                    ctlAlbumItem ctlView = (ctlAlbumItem)fpnlAlbumView.Controls[iCurrentAlbumViewControlIndexPlaying];
                                    iCurrentAlbumViewIndexPlaying = ctlView.Tracks.Count - 1;
                                    string strCurrentTrack = ctlView.Tracks[iCurrentAlbumViewIndexPlaying].SubItems[4].Text;
                                    PlayFile(strCurrentTrack);
                                    SelectTrack(iCurrentAlbumViewControlIndexPlaying, iCurrentAlbumViewIndexPlaying);
                                }
                            }
                        }
                    }
                }
            }
            else if (tabNowPlaying.Control == ctlCoverView) // Cover Art
            {
                if (ctlCoverView.Tracks.Count > 0 && iCurrentCoverArtIndexPlaying >= 0)
                {
                    if (mnuMainShuffle.Checked)
                    {
                        PlayRandomTrack();
                    }
                    else
                    {
                        // Same backwards step for the cover view's single list.
                        if (iCurrentCoverArtIndexPlaying - 1 >= 0)
                        {
                            DeselectTrack(0, iCurrentCoverArtIndexPlaying);
                            iCurrentCoverArtIndexPlaying--;
                            string strCurrentTrack = ctlCoverView.Tracks[iCurrentCoverArtIndexPlaying].SubItems[4].Text;
                            PlayFile(strCurrentTrack);
                            SelectTrack(0, iCurrentCoverArtIndexPlaying);
                        }
                        else
                        {
                            if (mnuMainRepeat.Checked)
                            {
                                DeselectTrack(0, iCurrentCoverArtIndexPlaying);
                                // Wraps to the last cover-view track when repeat is on.
                                iCurrentCoverArtIndexPlaying = ctlCoverView.Tracks.Count - 1;
                                string strCurrentTrack = ctlCoverView.Tracks[iCurrentCoverArtIndexPlaying].SubItems[4].Text;
                                PlayFile(strCurrentTrack);
                                SelectTrack(0, iCurrentCoverArtIndexPlaying);
                            }
                        }
                    }
                }
            }
            else if (tabNowPlaying.Control == ctlArtistsView) // Artist View
            {
                if (ctlArtistsView.Tracks.Count > 0 && iCurrentArtistViewIndexPlaying >= 0)
                {
                    if (mnuMainShuffle.Checked)
                    {
                        PlayRandomTrack();
                    }
                    else
                    {
                        // Same backwards step for the artist view's single list.
                        if (iCurrentArtistViewIndexPlaying - 1 >= 0)
                        {
                            DeselectTrack(0, iCurrentArtistViewIndexPlaying);
                            iCurrentArtistViewIndexPlaying--;
                            string strCurrentTrack = ctlArtistsView.Tracks[iCurrentArtistViewIndexPlaying].SubItems[4].Text;
                            PlayFile(strCurrentTrack);
                            SelectTrack(0, iCurrentArtistViewIndexPlaying);
                        }
                        else
                        {
                            if (mnuMainRepeat.Checked)
                            {
                                DeselectTrack(0, iCurrentArtistViewIndexPlaying);
                                // Wraps to the last artist-view track when repeat is on.
                                iCurrentArtistViewIndexPlaying = ctlArtistsView.Tracks.Count - 1;
                                string strCurrentTrack = ctlArtistsView.Tracks[iCurrentArtistViewIndexPlaying].SubItems[4].Text;
                                PlayFile(strCurrentTrack);
                                SelectTrack(0, iCurrentArtistViewIndexPlaying);
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Picks and plays a random track in the Now Playing, cover or artist view. File paths
        /// found in lstLastShuffle are avoided when possible. Only those three views have a branch
        /// here.
        /// </summary>
        private void PlayRandomTrack()
        {
            if (tabNowPlaying.Control == lstNowPlaying) // Now Playing
            {
                if (lstNowPlaying.Items.Count > 0)
                {
                    // Deselects the current track before the index is replaced by the random pick.
                    DeselectTrack(iCurrentNowPlayingIndexPlaying);
                    Random rnd = new Random();
                    int iIndex = 0;
                    // Draws up to 100 indexes and stops at the first track whose path is not in
                    // lstLastShuffle.
                    for(int x = 0;x < 100;x++) // try 100 times
                    {
                        // Random.Next's upper bound is exclusive, so the result is always a valid
                        // row index from 0 to Count - 1.
                        iIndex = rnd.Next(0, lstNowPlaying.Items.Count);
                        if (!lstLastShuffle.Contains(lstNowPlaying.Items[iIndex].SubItems[4].Text))
                            break;
                    }
                    // If all 100 draws hit paths already in lstLastShuffle, the last draw is used
                    // anyway, so a track always plays.
                    iCurrentNowPlayingIndexPlaying = iIndex;
                    string strCurrentTrack = lstNowPlaying.Items[iCurrentNowPlayingIndexPlaying].SubItems[4].Text;
                    PlayFile(strCurrentTrack);
                    SelectTrack(iCurrentNowPlayingIndexPlaying);
                }
            }
            else if (tabNowPlaying.Control == ctlCoverView) // Cover Art
            {
                if (ctlCoverView.Tracks.Count > 0)
                {
                    // Same choice loop as above, applied to the cover view's track list and its
                    // own index.
                    DeselectTrack(0, iCurrentCoverArtIndexPlaying);
                    Random rnd = new Random();
                    int iIndex = 0;
                    for (int x = 0; x < 100; x++) // try 100 times
                    {
                        iIndex = rnd.Next(0, ctlCoverView.Tracks.Count);
                        if (!lstLastShuffle.Contains(ctlCoverView.Tracks[iIndex].SubItems[4].Text))
                            break;
                    }
                    iCurrentCoverArtIndexPlaying = iIndex;
                    string strCurrentTrack = ctlCoverView.Tracks[iCurrentCoverArtIndexPlaying].SubItems[4].Text;
                    PlayFile(strCurrentTrack);
                    SelectTrack(0, iCurrentCoverArtIndexPlaying);
                }
            }
            else if (tabNowPlaying.Control == ctlArtistsView) // Artist View
            {
                if (ctlArtistsView.Tracks.Count > 0)
                {
                    // Same choice loop for the artist view's track list.
                    DeselectTrack(0, iCurrentArtistViewIndexPlaying);
                    Random rnd = new Random();
                    int iIndex = 0;
                    for (int x = 0; x < 100; x++) // try 100 times
                    {
                        iIndex = rnd.Next(0, ctlArtistsView.Tracks.Count);
                        if (!lstLastShuffle.Contains(ctlArtistsView.Tracks[iIndex].SubItems[4].Text))
                            break;
                    }
                    iCurrentArtistViewIndexPlaying = iIndex;
                    string strCurrentTrack = ctlArtistsView.Tracks[iCurrentArtistViewIndexPlaying].SubItems[4].Text;
                    PlayFile(strCurrentTrack);
                    SelectTrack(0, iCurrentArtistViewIndexPlaying);
                }
            }
        }

        #region Album View Methods

        /// <summary>
        /// Adds one audio file as a row under its album's control in the album panel, creating that
        /// control the first time an album name appears. Returns the new row, or null when no tag
        /// could be loaded.
        /// </summary>
        private ListViewItem AddFileToAlbumView(string strFilename)
        {
            // Without a tag the file is left out of the album view and the caller receives null.
            Tag t = TaggingUtils.LoadTag(strFilename);
            if (t != null)
            {
                // Search if there is an entry with this album
                ctlAlbumItem ctlView = null;
                // The foreach casts every child of the panel to ctlAlbumItem, so the panel must
                // hold only album controls.
                foreach (ctlAlbumItem ctl in fpnlAlbumView.Controls)
                {
                    // Albums are grouped by exact, case-sensitive string equality of the Album
                    // tag.
                    if (ctl.Album == t.Album)
                    {
                        ctlView = ctl;
                        break;
                    }
                }
                if (ctlView == null)
                {
                    // A new control is set up only for an album name not yet on the panel.
                    ctlView = new ctlAlbumItem();
                    ctlView.Album = t.Album;

                    // The cover comes from MP4 or ID3v2 tag art when present; any other case uses
                    // the embedded default image.
                    if (t is MP4)
                    {
                        MP4 mp4 = (MP4)t;
                        if (mp4.Cover != null)
                            ctlView.Cover = mp4.Cover;
                        else
                            ctlView.Cover = System.Drawing.Image.FromStream(CommonUtils.GetEmbeddedFile("MyMediaPlayer.Net.Resources.cover.jpg"));
                    }
                    else if (t is ID3v2)
                    {
                        ID3v2 id3 = (ID3v2)t;
                        if (id3.Cover != null)
                            ctlView.Cover = id3.Cover;
                        else
                            ctlView.Cover = System.Drawing.Image.FromStream(CommonUtils.GetEmbeddedFile("MyMediaPlayer.Net.Resources.cover.jpg"));
                    }
                    else
                    {
                        // Tag types other than MP4 and ID3v2 always get the default cover.
                        ctlView.Cover = System.Drawing.Image.FromStream(CommonUtils.GetEmbeddedFile("MyMediaPlayer.Net.Resources.cover.jpg"));
                    }

                    // Add to panel
                    fpnlAlbumView.Controls.Add(ctlView);
                    // Set width
                    ctlView.Width = fpnlAlbumView.Width - 24;
                    // Add tracks events
                    ctlView.PlayTrack += new PlayTrackDelegate(ctlAlbum_PlayTrack);
                    // The handlers are attached only when the control is created, so each album
                    // control is subscribed once.
                    ctlView.NextTrack += new EventHandler(ctlAlbum_NextTrack);
                    ctlView.PrevTrack += new EventHandler(ctlAlbum_PrevTrack);
                    ctlView.FileContextMenuChanged += new FileContextMenuChangedDelegate(ctlAlbum_FileContextMenuChanged);
                }

                // Add track
                // Title, Artist, Time, Album, Filename
                ListViewItem lvOut = ctlView.Tracks.Add(t.Title);
                // Columns follow the same order as Now Playing, so column index 4 is the path that
                // navigation reads.
                lvOut.SubItems.Add(t.Artist);
                // The Time column starts as "Unknown"; PopulateAlbumView copies the real value
                // from the Now Playing row.
                lvOut.SubItems.Add("Unknown");
                lvOut.SubItems.Add(t.Album);
                lvOut.SubItems.Add(strFilename);
                // The row is returned so callers can fill in columns that the tag does not supply.
                return lvOut;
            }
            return null;
        }

        #endregion

        #region Now Playing Methods

        /// <summary>
        /// Routes a file by type. Audio goes into the Now Playing list and, if it is on show, into
        /// the current audio view. Images always go to the details view, and also to the filmstrip
        /// or thumbnail view if that one is on show. Videos go to the video details view. Other
        /// files are ignored.
        /// </summary>
        private void AddFileToNowPlaying(string strFilename)
        {
            // Files are routed by the audio, image and video checks in turn; a file that passes
            // none of them is ignored.
            if (FormatUtils.IsSupportedAudio(strFilename))
            {
                // If the tag loads, the row uses tag values; otherwise only .cda paths are still
                // added.
                Tag t = TaggingUtils.LoadTag(strFilename);
                if (t != null)
                {
                    // Title, Artist, Time, Album, Filename
                    ListViewItem lvNew = new ListViewItem();
                    lvNew.Text = t.Title;
                    lvNew.SubItems.Add(t.Artist);
                    lvNew.SubItems.Add("Unknown");
                    lvNew.SubItems.Add(t.Album);
                    lvNew.SubItems.Add(strFilename);
                    // The row is added to Now Playing before any view, so the list stays the
                    // source for rebuilding the views.
                    lstNowPlaying.Items.Add(lvNew);

                    // Adding to views
                    if (tabNowPlaying.Control == fpnlAlbumView)
                        AddFileToAlbumView(strFilename);
                    else if (tabNowPlaying.Control == ctlCoverView)
                        AddFileToCoverView(strFilename);
                    else if (tabNowPlaying.Control == ctlArtistsView)
                        AddFileToArtistView(t.Artist);
                }
                else if (strFilename.EndsWith(".cda"))
                {
                    // Title, Artist, Time, Album, Filename
                    ListViewItem lvNew = new ListViewItem();
                    // A .cda file without a tag gets its file name as title and fixed placeholder
                    // text for artist and album. It is not added to any other view.
                    lvNew.Text = Path.GetFileNameWithoutExtension(strFilename);
                    lvNew.SubItems.Add("Unknown Artist");
                    lvNew.SubItems.Add("Unknown");
                    lvNew.SubItems.Add("Unknown Album");
                    lvNew.SubItems.Add(strFilename);
                    lstNowPlaying.Items.Add(lvNew); 
                }
            }
            else if (FormatUtils.IsSupportedImage(strFilename))
            {
                // Images always go to the details list, which PopulateFilmstrip and
                // PopulateThumbnailView later read from.
                ctlImgDetailsView.Add(strFilename);
                if (tabNowPlaying.Control == ctlImgFilmstripView)
                {
                    AddFileToFilmstrip(strFilename);
                }
                else if (tabNowPlaying.Control == ctlImgThumbnailView)
                {
                    AddFileToThumbnailView(strFilename);
                }
            }
            else if (FormatUtils.IsSupportedVideo(strFilename))
                ctlVideoDetailsView1.Add(strFilename);
        }        

        /// <summary>
        /// Adds every file in a folder through AddFileToNowPlaying, descending into subfolders only
        /// when bRecurse is true.
        /// </summary>
        private void AddFilesFromFolder(string strFolder, bool bRecurse)
        {
            // GetFileSystemEntries returns both files and folders, so each entry is tested below.
            string[] files = Directory.GetFileSystemEntries(strFolder);
            foreach(string file in files)
            {
                // With bRecurse false, a folder fails this test and then fails File.Exists, so it
                // is skipped.
                if (Directory.Exists(file) && bRecurse)
                    AddFilesFromFolder(file, bRecurse);
                else if(File.Exists(file))
                    AddFileToNowPlaying(file);
            }
        }

        /// <summary>
        /// Counts files in a folder and, when bRecurse is true, in all its subfolders. The count
        /// includes every file, not only supported media.
        /// </summary>
        private int CalculateFilesInFolder(string strFolder, bool bRecurse)
        {
            int files = 0;
            string[] f = Directory.GetFiles(strFolder);
            files += f.Length;
            // Example: 3 files at the top and 2 in one subfolder give 5 when recursing and 3
            // otherwise.
            if(bRecurse)
            {
                string[] s = Directory.GetDirectories(strFolder);
                foreach(string d in s)
                    files += CalculateFilesInFolder(d, bRecurse);
            }
            return files;
        }

        /// <summary>
        /// Rebuilds the album view from the Now Playing rows, reloading each file's tag.
        /// </summary>
        private void PopulateAlbumView()
        {
            foreach (ListViewItem l in lstNowPlaying.Items)
            {
                // Get file info and update album/artist view
                ListViewItem v = AddFileToAlbumView(l.SubItems[4].Text);
                // Rows whose tag no longer loads, such as .cda entries, return null and are
                // skipped.
                if (v != null)
                {
                    // Copies the Time column (index 2), which AddFileToAlbumView sets to
                    // "Unknown".
                    v.SubItems[2].Text = l.SubItems[2].Text;
                }
            }
        }

        #endregion

        #region Cover Art Methods

        /// <summary>
        /// Adds a cover item for the file's album when no item with that album name exists yet. No
        /// per-track data is stored here.
        /// </summary>
        private void AddFileToCoverView(string strFilename)
        {
            // Files without a tag add nothing.
            Tag t = TaggingUtils.LoadTag(strFilename);
            if (t != null)
            {
                ctlCoverArtItem ctlView = null;
                // Search for an item with the same cover art
                foreach (ctlCoverArtItem ctl in ctlCoverView.Items)
                {
                    // Grouping uses exact string equality on the album name, the same rule the
                    // album view uses.
                    if (ctl.Album == t.Album)
                    {
                        ctlView = ctl;
                        break;
                    }
                }
                // Create new item if there isn't any
                if (ctlView == null)
                {
                    ctlView = new ctlCoverArtItem();
                    ctlView.Album = t.Album;
                    // The artist shown for an album comes from the first file seen with that album
                    // name.
                    ctlView.Artist = t.Artist;

                    if (t is MP4)
                    {
                        MP4 mp4 = (MP4)t;
                        if (mp4.Cover != null)
                            ctlView.Cover = mp4.Cover;
                        else
                            ctlView.Cover = System.Drawing.Image.FromStream(CommonUtils.GetEmbeddedFile("MyMediaPlayer.Net.Resources.cover.jpg"));
                    }
                    else if (t is ID3v2)
                    {
                        ID3v2 id3 = (ID3v2)t;
                        if (id3.Cover != null)
                            ctlView.Cover = id3.Cover;
                        else
                            ctlView.Cover = System.Drawing.Image.FromStream(CommonUtils.GetEmbeddedFile("MyMediaPlayer.Net.Resources.cover.jpg"));
                    }
                    else
                    {
                        ctlView.Cover = System.Drawing.Image.FromStream(CommonUtils.GetEmbeddedFile("MyMediaPlayer.Net.Resources.cover.jpg"));
                    }


                    // Add to panel
                    ctlCoverView.Items.Add(ctlView);
                }
            }
        }

        /// <summary>
        /// Rebuilds the cover view from the Now Playing rows, using their Album (index 3) and
        /// Artist (index 1) columns rather than fresh tags.
        /// </summary>
        private void PopulateCoverView()
        {
            foreach (ListViewItem l in lstNowPlaying.Items)
            {
                // Get file info and update album/artist view
                ctlCoverArtItem ctlView = null;
                // Search for an item with the same cover art
                foreach (ctlCoverArtItem ctl in ctlCoverView.Items)
                {
                    // Because the Album column is used, untagged .cda rows all share their
                    // placeholder album and get a single item.
                    if (ctl.Album == l.SubItems[3].Text)
                    {
                        ctlView = ctl;
                        break;
                    }
                }
                // Create new item if there isn't any
                if (ctlView == null)
                {
                    // A tag is loaded only for the first row of each new album, to find its cover
                    // art.
                    ctlView = new ctlCoverArtItem();
                    ctlView.Album = l.SubItems[3].Text;
                    ctlView.Artist = l.SubItems[1].Text;

                    // Column index 4 supplies the path for the tag load.
                    Tag t = TaggingUtils.LoadTag(l.SubItems[4].Text);
                    // If the tag fails to load, no Cover is assigned before the item is added.
                    if (t != null)
                    {
                        if (t is MP4)
                        {
                            MP4 mp4 = (MP4)t;
                            if (mp4.Cover != null)
                                ctlView.Cover = mp4.Cover;
                            else
                                ctlView.Cover = System.Drawing.Image.FromStream(CommonUtils.GetEmbeddedFile("MyMediaPlayer.Net.Resources.cover.jpg"));
                        }
                        else if (t is ID3v2)
                        {
                            ID3v2 id3 = (ID3v2)t;
                            if (id3.Cover != null)
                                ctlView.Cover = id3.Cover;
                            else
                                ctlView.Cover = System.Drawing.Image.FromStream(CommonUtils.GetEmbeddedFile("MyMediaPlayer.Net.Resources.cover.jpg"));
                        }
                        else
                        {
                            ctlView.Cover = System.Drawing.Image.FromStream(CommonUtils.GetEmbeddedFile("MyMediaPlayer.Net.Resources.cover.jpg"));
                        }
                    }

                    // Add to panel
                    ctlCoverView.Items.Add(ctlView);
                }
            }
        }

        #endregion

        #region Artist View Methods

        /// <summary>
        /// Adds one artist item per distinct name, so repeated calls for the same artist do
        /// nothing.
        /// </summary>
        private void AddFileToArtistView(string strArtist)
        {
            bool bFound = false;
            foreach (ctlArtistItem ctlView in ctlArtistsView.Items)
            {
                // Matching is exact and case-sensitive.
                if (ctlView.Artist == strArtist)
                {
                    bFound = true;
                    break;
                }
            }
            if (!bFound)
            {
                ctlArtistItem ctlView = new ctlArtistItem();
                ctlView.Artist = strArtist;

                // The photo path is the artists folder next to the executable, plus the artist
                // name and .jpg; for an artist named A the file is artists\A.jpg.
                string strArtistCoverFile = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "artists", string.Format("{0}.jpg", strArtist));
                if (File.Exists(strArtistCoverFile))
                    ctlView.ArtistPhoto = System.Drawing.Image.FromFile(strArtistCoverFile);
                else
                    ctlView.ArtistPhoto = System.Drawing.Image.FromStream(CommonUtils.GetEmbeddedFile("MyMediaPlayer.Net.Resources.cover.jpg"));

                // If no photo file exists, the embedded default image is used.
                ctlArtistsView.Items.Add(ctlView);
            }
        }

        /// <summary>
        /// Rebuilds the artist view from the Artist column (index 1) of the Now Playing rows.
        /// </summary>
        private void PopulateArtistView()
        {
            // Collects distinct names in first-seen order, so each artist appears once whatever
            // the number of tracks.
            List<string> lstArtists = new List<string>();
            foreach (ListViewItem l in lstNowPlaying.Items)
            {
                // Get file info and update album/artist view
                if (!lstArtists.Contains(l.SubItems[1].Text))
                    lstArtists.Add(l.SubItems[1].Text);
            }
            // This loop does not check ctlArtistsView.Items for existing entries, unlike
            // AddFileToArtistView.
            foreach (string strArtist in lstArtists)
            {
                ctlArtistItem ctlView = new ctlArtistItem();
                ctlView.Artist = strArtist;

                string strArtistCoverFile = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "artists", string.Format("{0}.jpg", strArtist));
                if (File.Exists(strArtistCoverFile))
                    ctlView.ArtistPhoto = System.Drawing.Image.FromFile(strArtistCoverFile);
                else
                    ctlView.ArtistPhoto = System.Drawing.Image.FromStream(CommonUtils.GetEmbeddedFile("MyMediaPlayer.Net.Resources.cover.jpg"));

                ctlArtistsView.Items.Add(ctlView);
            }
            // Calculate artists view display all photos
            ctlArtistsView.DisplayAllArtists();
        }

        #endregion

        #region Images Filmstrip Methods

        /// <summary>
        /// Adds one image path to the filmstrip view.
        /// </summary>
        private void AddFileToFilmstrip(string strFilename)
        {
            ctlImgFilmstripView.Add(strFilename);
        }

        /// <summary>
        /// Fills the filmstrip from the image details list, which AddFileToNowPlaying fills for
        /// every image.
        /// </summary>
        private void PopulateFilmstrip()
        {
            foreach (ListViewItem lvItem in ctlImgDetailsView.Items)
            {
                // Column index 4 of each details row is read as the image path.
                string strFilename = lvItem.SubItems[4].Text;
                AddFileToFilmstrip(strFilename);
            }
        }

        #endregion

        #region Images Thumbnails View Methods

        /// <summary>
        /// Adds one image path to the thumbnail view.
        /// </summary>
        private void AddFileToThumbnailView(string strFilename)
        {
            ctlImgThumbnailView.Add(strFilename);
        }

        /// <summary>
        /// Fills the thumbnail view from the same details rows that PopulateFilmstrip reads.
        /// </summary>
        private void PopulateThumbnailView()
        {
            foreach (ListViewItem lvItem in ctlImgDetailsView.Items)
            {
                string strFilename = lvItem.SubItems[4].Text;
                AddFileToThumbnailView(strFilename);
            }
        }

        #endregion

        #region Library Methods

        /// <summary>
        /// Imports a folder into the library, handling the files in the folder first and then each
        /// subfolder when bRecurse is true.
        /// </summary>
        private void AddFilesFromFolderToLibrary(string strFolder, bool bRecurse)
        {
            // GetFiles returns files only, so no folder test is needed in the loop.
            string[] files = Directory.GetFiles(strFolder);
            foreach (string file in files)
            {
                // Playlist files are imported as playlists; every other file goes to
                // AddTrackToLibrary without a media-type check here.
                if (PlaylistUtils.IsPlaylistFormat(file))
                    AddPlaylistToLibrary(file);
                else
                    AddTrackToLibrary(file);
            }
            // Recursion happens after the current folder's files, so parent-folder files are added
            // before those of subfolders.
            if(bRecurse)
            {
                string[] dirs = Directory.GetDirectories(strFolder);
                foreach(string dir in dirs)
                    AddFilesFromFolderToLibrary(dir, bRecurse);
            }
        }


        #endregion
    }
}
