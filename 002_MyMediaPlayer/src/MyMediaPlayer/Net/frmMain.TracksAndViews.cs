/*
 * Adds audio files and playlists to the track library database and keeps the player's views in
 * step with playback. AddTrackToLibrary reads a file's tag, skips it when FindLibraryTrack finds a
 * row with the same title, artist and album, saves any cover art through GetCoverArtPath, measures
 * duration with a decode-only BASS stream, then inserts the row and reports the running count
 * through wrkAddFilesToLibrary. AddPlaylistToLibrary feeds each listed file into that path, using
 * lstPlaylistsLoading to stop recursive loops. The remaining methods bold or unbold tracks in
 * whichever view the Now Playing tab shows, and switch between audio, image and video views. They
 * also drive play and pause through iCurrentStream and bIsPlaying, and IsVideoPlaying infers video
 * mode from the toolbar height that DisplayVideo and HideVideo set.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Un4seen.Bass;
using MyMediaPlayer.Net.Databases;
using MyUtils;
using Playlists;
using Tagging;

namespace MyMediaPlayer.Net
{
    public partial class frmMain : Form
    {
        /// <summary>
        /// Reads the file's tag and, when it is not null and no track with the same title, artist
        /// and album exists, inserts a Track row carrying the tag fields, cover art, duration and
        /// path. The MP4, ID3v2 and APE branches copy the extra fields those tag types expose; any
        /// other tag falls through to the common fields. A file with no readable tag is ignored.
        /// </summary>
        private void AddTrackToLibrary (string strFilename)
        {
            Tag tag = TaggingUtils.LoadTag(strFilename);

            if (tag != null)
            {
                if (tag is MP4)
                {
                    MP4 tagMP4 = (MP4)tag;

                    // Each branch creates its own data context, so the duplicate lookup and the
                    // insert below use the same context, and SubmitChanges writes only this one
                    // new track.
                    TrackDataClassesDataContext dataContext = new TrackDataClassesDataContext();
                    // The duplicate check runs before any cover or stream work, so a file already
                    // in the library costs no image save and no stream opening.
                    Track track = FindLibraryTrack(dataContext, tag);

                    if (track == null)
                    {
                        track = new Track();
                        track.Artist = tagMP4.Artist;
                        track.Album = tagMP4.Album;
                        track.Title = tagMP4.Title;
                        track.AlbumArtist = tagMP4.AlbumArtist;
                        track.TrackNum = tagMP4.TrackNum;
                        track.NumTracks = tagMP4.NumTracks;
                        track.DiscNum = tagMP4.DiscNum;
                        track.NumDiscs = tagMP4.NumDiscs;
                        track.Genre = tagMP4.Genre;
                        track.Year = tagMP4.Year;
                        track.Comments = tagMP4.Comments;
                        track.Composer = tagMP4.Composer;
                        track.Copyright = tagMP4.Copyright;
                        track.EncodedBy = tagMP4.EncodedBy;
                        track.BPM = tagMP4.BPM;
                        track.Description = tagMP4.Description;
                        track.Lyrics = tagMP4.Lyrics;
                        // The cover is saved as a JPEG named after the album, so tracks of the
                        // same album share one file, and a newer track's cover replaces an older
                        // one. When GetCoverArtPath returns null, the cover is simply not saved.
                        if (tagMP4.Cover != null)
                        {
                            string strCoverPath = GetCoverArtPath(tagMP4.Album);
                            if (strCoverPath != null)
                                tagMP4.Cover.Save(strCoverPath, ImageFormat.Jpeg);
                        }
                        // The stream is opened for decoding only, so it is never played.
                        // BASS_UNICODE is set because the path is passed as a .NET string. A
                        // return of 0 means BASS could not open the file; Duration then stays
                        // unset, but the row is still inserted.
                        int stream = Bass.BASS_StreamCreateFile(strFilename, 0, 0, BASSFlag.BASS_UNICODE | BASSFlag.BASS_STREAM_DECODE);
                        if (stream != 0)
                        {
                            // The length in bytes is turned into seconds and rounded to whole
                            // seconds, so 215.6 s is stored as 216. The stream is freed right
                            // away, so each file leaves no open handle behind.
                            track.Duration = (int)Math.Round(Bass.BASS_ChannelBytes2Seconds(stream, Bass.BASS_ChannelGetLength(stream)));
                            Bass.BASS_StreamFree(stream);
                            stream = 0;
                        }
                        track.Filename = strFilename;

                        dataContext.Tracks.InsertOnSubmit(track);
                        dataContext.SubmitChanges();
                        // The counter only grows when a row is actually inserted, so duplicates
                        // and files without a tag do not advance it. The running count, not a
                        // percentage, is passed as the worker's progress value.
                        this.iCurrentFilesToLibrary++;
                        this.wrkAddFilesToLibrary.ReportProgress(this.iCurrentFilesToLibrary);
                    }
                }
                else if (tag is ID3v2)
                {
                    ID3v2 tagID3v2 = (ID3v2)tag;

                    TrackDataClassesDataContext dataContext = new TrackDataClassesDataContext();
                    Track track = FindLibraryTrack(dataContext, tag);

                    if (track == null)
                    {
                        track = new Track();
                        track.Artist = tagID3v2.Artist;
                        track.Album = tagID3v2.Album;
                        track.Title = tagID3v2.Title;
                        track.TrackNum = tagID3v2.TrackNum;
                        track.NumTracks = tagID3v2.NumTracks;
                        track.DiscNum = tagID3v2.DiscNum;
                        track.NumDiscs = tagID3v2.NumDiscs;
                        track.Genre = tagID3v2.Genre;
                        track.Year = tagID3v2.Year;
                        track.Comments = tagID3v2.Comments;
                        track.Composer = tagID3v2.Composer;
                        track.Copyright = tagID3v2.CopyrightWebPage;
                        track.EncodedBy = tagID3v2.EncodedBy;
                        track.Description = tagID3v2.TitleDescription;
                        if (tagID3v2.Cover != null)
                        {
                            string strCoverPath = GetCoverArtPath(tagID3v2.Album);
                            if (strCoverPath != null)
                                tagID3v2.Cover.Save(strCoverPath, ImageFormat.Jpeg);
                        }
                        int stream = Bass.BASS_StreamCreateFile(strFilename, 0, 0, BASSFlag.BASS_UNICODE | BASSFlag.BASS_STREAM_DECODE);
                        if (stream != 0)
                        {
                            track.Duration = (int)Math.Round(Bass.BASS_ChannelBytes2Seconds(stream, Bass.BASS_ChannelGetLength(stream)));
                            Bass.BASS_StreamFree(stream);
                            stream = 0;
                        }
                        track.Filename = strFilename;

                        dataContext.Tracks.InsertOnSubmit(track);
                        dataContext.SubmitChanges();
                        this.iCurrentFilesToLibrary++;
                        this.wrkAddFilesToLibrary.ReportProgress(this.iCurrentFilesToLibrary);
                    }
                }
                else if (tag is APE)
                {
                    APE tagAPE = (APE)tag;

                    TrackDataClassesDataContext dataContext = new TrackDataClassesDataContext();
                    Track track = FindLibraryTrack(dataContext, tag);

                    if (track == null)
                    {
                        track = new Track();
                        track.Artist = tagAPE.Artist;
                        track.Album = tagAPE.Album;
                        track.Title = tagAPE.Title;
                        track.TrackNum = tagAPE.TrackNum;
                        track.NumTracks = tagAPE.NumTracks;
                        track.DiscNum = tagAPE.DiscNum;
                        track.NumDiscs = tagAPE.NumDiscs;
                        track.Genre = tagAPE.Genre;
                        track.Year = tagAPE.Year;
                        track.Comments = tagAPE.Comments;
                        track.Composer = tagAPE.Composer;
                        track.Copyright = tagAPE.Copyright;
                        // Only the APE branch fills Publisher. This branch saves no cover art.
                        track.Publisher = tagAPE.Publisher;
                        track.Description = tagAPE.TitleDescription;
                        int stream = Bass.BASS_StreamCreateFile(strFilename, 0, 0, BASSFlag.BASS_UNICODE | BASSFlag.BASS_STREAM_DECODE);
                        if (stream != 0)
                        {
                            track.Duration = (int)Math.Round(Bass.BASS_ChannelBytes2Seconds(stream, Bass.BASS_ChannelGetLength(stream)));
                            Bass.BASS_StreamFree(stream);
                            stream = 0;
                        }
                        track.Filename = strFilename;

                        dataContext.Tracks.InsertOnSubmit(track);
                        dataContext.SubmitChanges();
                        this.iCurrentFilesToLibrary++;
                        this.wrkAddFilesToLibrary.ReportProgress(this.iCurrentFilesToLibrary);
                    }
                }
                else
                {
                    // Any other tag type fills only the common fields, so disc numbers, composer
                    // and cover art are left unset.
                    TrackDataClassesDataContext dataContext = new TrackDataClassesDataContext();
                    Track track = FindLibraryTrack(dataContext, tag);

                    if (track == null)
                    {
                        track = new Track();
                        track.Artist = tag.Artist;
                        track.Album = tag.Album;
                        track.Title = tag.Title;
                        track.TrackNum = tag.TrackNum;
                        track.NumTracks = tag.NumTracks;
                        track.Genre = tag.Genre;
                        track.Year = tag.Year;
                        track.Comments = tag.Comments;
                        int stream = Bass.BASS_StreamCreateFile(strFilename, 0, 0, BASSFlag.BASS_UNICODE | BASSFlag.BASS_STREAM_DECODE);
                        if (stream != 0)
                        {
                            track.Duration = (int)Math.Round(Bass.BASS_ChannelBytes2Seconds(stream, Bass.BASS_ChannelGetLength(stream)));
                            Bass.BASS_StreamFree(stream);
                            stream = 0;
                        }
                        track.Filename = strFilename;

                        dataContext.Tracks.InsertOnSubmit(track);
                        dataContext.SubmitChanges();
                        this.iCurrentFilesToLibrary++;
                        this.wrkAddFilesToLibrary.ReportProgress(this.iCurrentFilesToLibrary);
                    }
                }
            }
        }

        /// <summary>
        /// The library's row with the tag's title, artist and album, or null: a track counts as
        /// already in the library when a row has the same title, artist and album, where a field
        /// that the tag leaves empty (null) matches a row whose field is empty too.
        /// </summary>
        private static Track FindLibraryTrack(TrackDataClassesDataContext dataContext, Tag tag)
        {
            // SingleOrDefault throws when more than one row matches. The insert path keeps at most
            // one row per title, artist and album, because it only inserts after this lookup
            // returns null.
            return dataContext.Tracks.SingleOrDefault(t => Equals(t.Title, tag.Title) && Equals(t.Artist, tag.Artist) && Equals(t.Album, tag.Album));
        }

        /// <summary>
        /// Builds the path of the album's cover file in a coverart folder beside the executable.
        /// For example, album "Abbey Road" gives that folder plus "Abbey Road.jpg". GetFullPath
        /// resolves ".." segments, so a name such as "..\x" that lands outside the folder fails the
        /// prefix test and yields null. The test ignores case, matching how Windows compares paths.
        /// </summary>
        private static string GetCoverArtPath (string strAlbum)
        {
            string strCoverDir = Path.GetFullPath(StringUtils.MakeDir(Path.GetDirectoryName(Application.ExecutablePath)) + @"coverart\");
            string strPath = Path.GetFullPath(strCoverDir + String.Format("{0}.jpg", strAlbum));

            if (!strPath.StartsWith(strCoverDir, StringComparison.OrdinalIgnoreCase))
                return null;

            return strPath;
        }

        /// <summary>
        /// Adds every existing file listed in the playlist. Entries that are themselves playlists
        /// are loaded recursively; a playlist already being loaded, listed by itself directly or
        /// through others, is skipped.
        /// </summary>
        private void AddPlaylistToLibrary (string strPlaylist)
        {
            Playlist playlist = PlaylistUtils.LoadPlaylist(strPlaylist);
            // The full path is the key for loop detection, so the same playlist reached through
            // different relative paths is still recognised.
            string strFullPath = Path.GetFullPath(strPlaylist);

            if (playlist != null && !this.lstPlaylistsLoading.Contains(strFullPath))
            {
                // The path is added before the entries are read and removed after them. The set
                // therefore holds only the chain of playlists currently open, so a playlist listed
                // twice side by side is loaded each time, while one that lists an ancestor of
                // itself is skipped.
                this.lstPlaylistsLoading.Add(strFullPath);
                for (int i = 0; i < playlist.Count; i++)
                {
                    string strTrack = playlist[i].Filename;

                    // An entry with no colon is treated as relative and prefixed with the
                    // playlist's folder as returned by StringUtils.MakeDir. A rooted entry without
                    // a drive, such as "\Music\a.mp3", has no colon and is prefixed too.
                    if (strTrack.IndexOf(":") < 0)
                        strTrack = String.Format(@"{0}{1}", StringUtils.MakeDir(Path.GetDirectoryName(strPlaylist)), strTrack);

                    // Entries whose file does not exist are skipped without notice.
                    if (File.Exists(strTrack))
                    {
                        if (PlaylistUtils.IsPlaylistFormat(strTrack))
                            this.AddPlaylistToLibrary(strTrack);
                        else
                            this.AddTrackToLibrary(strTrack);
                    }
                }
                this.lstPlaylistsLoading.Remove(strFullPath);
            }
        }

        /// <summary>
        /// Marks the Now Playing list item as current by scrolling it into view and making it bold.
        /// An index outside the list does nothing.
        /// </summary>
        private void SelectTrack (int iIndex)
        {
            if (iIndex >= 0 && iIndex < this.lstNowPlaying.Items.Count)
            {
                this.lstNowPlaying.EnsureVisible(iIndex);
                this.lstNowPlaying.Items[iIndex].Font = new Font(this.lstNowPlaying.Items[iIndex].Font.FontFamily, this.lstNowPlaying.Items[iIndex].Font.Size, FontStyle.Bold);

                // When the duration column still reads "Unknown" and a stream is open, the column
                // is filled from the current stream's length, rounded to whole seconds. This
                // assumes the item being selected is the one whose stream is loaded.
                if (this.iCurrentStream != 0 && this.lstNowPlaying.Items[iIndex].SubItems[2].Text == "Unknown")
                    this.lstNowPlaying.Items[iIndex].SubItems[2].Text = StringUtils.GetSmallTimeFormat((long)Math.Round(Bass.BASS_ChannelBytes2Seconds(this.iCurrentStream, Bass.BASS_ChannelGetLength(this.iCurrentStream))));
            }
        }

        /// <summary>
        /// Does the same for whichever control the Now Playing tab shows. In album view the first
        /// index picks the album item and the second picks its track; cover and artist views use
        /// only the track index. If the tab shows any other control, nothing happens.
        /// </summary>
        private void SelectTrack (int iControlIndex, int iTrackIndex)
        {
            if (tabNowPlaying.Control == this.fpnlAlbumView)
            {
                if (iControlIndex >= 0 && iControlIndex < this.fpnlAlbumView.Controls.Count)
                {
                    ctlAlbumItem ctlAlbum = (ctlAlbumItem)this.fpnlAlbumView.Controls[iControlIndex];
                    if (ctlAlbum != null)
                    {
                        ctlAlbum.Tracks[iTrackIndex].EnsureVisible();
                        ctlAlbum.Tracks[iTrackIndex].Font = new Font(ctlAlbum.Tracks[iTrackIndex].Font.FontFamily, ctlAlbum.Tracks[iTrackIndex].Font.Size, FontStyle.Bold);

                        if (this.iCurrentStream != 0 && ctlAlbum.Tracks[iTrackIndex].SubItems[2].Text == "Unknown")
                            ctlAlbum.Tracks[iTrackIndex].SubItems[2].Text = StringUtils.GetSmallTimeFormat((long)Math.Round(Bass.BASS_ChannelBytes2Seconds(this.iCurrentStream, Bass.BASS_ChannelGetLength(this.iCurrentStream))));
                    }
                }
            }
            else if (tabNowPlaying.Control == this.ctlCoverView)
            {
                if (iTrackIndex >= 0 && iTrackIndex < this.ctlCoverView.Tracks.Count)
                {
                    this.ctlCoverView.Tracks[iTrackIndex].EnsureVisible();
                    this.ctlCoverView.Tracks[iTrackIndex].Font = new Font(this.ctlCoverView.Tracks[iTrackIndex].Font.FontFamily, this.ctlCoverView.Tracks[iTrackIndex].Font.Size, FontStyle.Bold);

                    if (this.iCurrentStream != 0 && this.ctlCoverView.Tracks[iTrackIndex].SubItems[2].Text == "Unknown")
                        this.ctlCoverView.Tracks[iTrackIndex].SubItems[2].Text = StringUtils.GetSmallTimeFormat((long)Math.Round(Bass.BASS_ChannelBytes2Seconds(this.iCurrentStream, Bass.BASS_ChannelGetLength(this.iCurrentStream))));
                }
            }
            else if (tabNowPlaying.Control == this.ctlArtistsView)
            {
                if (iTrackIndex >= 0 && iTrackIndex < this.ctlArtistsView.Tracks.Count)
                {
                    this.ctlArtistsView.Tracks[iTrackIndex].EnsureVisible();
                    this.ctlArtistsView.Tracks[iTrackIndex].Font = new Font(this.ctlArtistsView.Tracks[iTrackIndex].Font.FontFamily, this.ctlArtistsView.Tracks[iTrackIndex].Font.Size, FontStyle.Bold);

                    if (this.iCurrentStream != 0 && this.ctlArtistsView.Tracks[iTrackIndex].SubItems[2].Text == "Unknown")
                        this.ctlArtistsView.Tracks[iTrackIndex].SubItems[2].Text = StringUtils.GetSmallTimeFormat((long)Math.Round(Bass.BASS_ChannelBytes2Seconds(this.iCurrentStream, Bass.BASS_ChannelGetLength(this.iCurrentStream))));
                }
            }
        }

        /// <summary>
        /// Returns the item to regular weight. An index outside the list is ignored, so a caller
        /// can pass an index that is no longer valid.
        /// </summary>
        private void DeselectTrack (int iIndex)
        {
            if (iIndex >= 0 && iIndex < this.lstNowPlaying.Items.Count)
                this.lstNowPlaying.Items[iIndex].Font = new Font(this.lstNowPlaying.Items[iIndex].Font.FontFamily, this.lstNowPlaying.Items[iIndex].Font.Size, FontStyle.Regular);
        }

        /// <summary>
        /// Acts only on the view shown now. If the view changed after a track was bolded, the bold
        /// stays in the old view; the DeselectTrackIn methods below reach a given view directly.
        /// </summary>
        private void DeselectTrack (int iControlIndex, int iTrackIndex)
        {
            if (tabNowPlaying.Control == this.fpnlAlbumView)
            {
                if (iControlIndex >= 0 && iControlIndex < this.fpnlAlbumView.Controls.Count)
                {
                    ctlAlbumItem ctlAlbum = (ctlAlbumItem)this.fpnlAlbumView.Controls[iControlIndex];
                    if (ctlAlbum != null && iTrackIndex >= 0 && iTrackIndex < ctlAlbum.Tracks.Count)
                        ctlAlbum.Tracks[iTrackIndex].Font = new Font(ctlAlbum.Tracks[iTrackIndex].Font.FontFamily, ctlAlbum.Tracks[iTrackIndex].Font.Size, FontStyle.Regular);
                }
            }
            else if (tabNowPlaying.Control == this.ctlCoverView)
            {
                if (iTrackIndex >= 0 && iTrackIndex < this.ctlCoverView.Tracks.Count)
                    this.ctlCoverView.Tracks[iTrackIndex].Font = new Font(this.ctlCoverView.Tracks[iTrackIndex].Font.FontFamily, this.ctlCoverView.Tracks[iTrackIndex].Font.Size, FontStyle.Regular);
            }
            else if (tabNowPlaying.Control == this.ctlArtistsView)
            {
                if (iTrackIndex >= 0 && iTrackIndex < this.ctlArtistsView.Tracks.Count)
                    this.ctlArtistsView.Tracks[iTrackIndex].Font = new Font(this.ctlArtistsView.Tracks[iTrackIndex].Font.FontFamily, this.ctlArtistsView.Tracks[iTrackIndex].Font.Size, FontStyle.Regular);
            }
        }

        /// <summary>
        /// Unlike DeselectTrack(int iIndex), the methods from here on name their target view, and
        /// each acts on that view whatever control the Now Playing tab shows.
        /// </summary>
        private void DeselectTrackInNowPlaying (int iIndex)
        {
            if (iIndex >= 0 && iIndex < this.lstNowPlaying.Items.Count)
                this.lstNowPlaying.Items[iIndex].Font = new Font(this.lstNowPlaying.Items[iIndex].Font.FontFamily, this.lstNowPlaying.Items[iIndex].Font.Size, FontStyle.Regular);
        }

        private void DeselectTrackInAlbumView (int iControlIndex, int iTrackIndex)
        {
            if (iControlIndex >= 0 && iControlIndex < this.fpnlAlbumView.Controls.Count)
            {
                ctlAlbumItem ctlAlbum = (ctlAlbumItem)this.fpnlAlbumView.Controls[iControlIndex];
                if (ctlAlbum != null && iTrackIndex >= 0 && iTrackIndex < ctlAlbum.Tracks.Count)
                    ctlAlbum.Tracks[iTrackIndex].Font = new Font(ctlAlbum.Tracks[iTrackIndex].Font.FontFamily, ctlAlbum.Tracks[iTrackIndex].Font.Size, FontStyle.Regular);
            }
        }

        private void DeselectTrackInCoverArt (int iControlIndex, int iTrackIndex)
        {
            if (iTrackIndex >= 0 && iTrackIndex < this.ctlCoverView.Tracks.Count)
                ctlCoverView.Tracks[iTrackIndex].Font = new Font(this.ctlCoverView.Tracks[iTrackIndex].Font.FontFamily, this.ctlCoverView.Tracks[iTrackIndex].Font.Size, FontStyle.Regular);
        }

        private void DeselectTrackInArtistView (int iControlIndex, int iTrackIndex)
        {
            if (iTrackIndex >= 0 && iTrackIndex < this.ctlArtistsView.Tracks.Count)
                ctlArtistsView.Tracks[iTrackIndex].Font = new Font(this.ctlArtistsView.Tracks[iTrackIndex].Font.FontFamily, this.ctlArtistsView.Tracks[iTrackIndex].Font.Size, FontStyle.Regular);
        }

        /// <summary>
        /// Keeps the current audio view if the tab already shows one of the four; otherwise, such
        /// as after image or video view, it falls back to the details list. The video panel is
        /// hidden first.
        /// </summary>
        private void SetToAudioView()
        {
            HideVideo();

            if (tabNowPlaying.Control != this.lstNowPlaying && tabNowPlaying.Control != this.fpnlAlbumView && tabNowPlaying.Control != this.ctlCoverView && tabNowPlaying.Control != this.ctlArtistsView)
                tabNowPlaying.Control = this.lstNowPlaying;
            tabsViews.SelectedTab = tabNowPlaying;
        }

        /// <summary>
        /// Keeps an image view that is already shown, otherwise falls back to image details.
        /// </summary>
        private void SetToImageView ()
        {
            HideVideo();

            if (tabNowPlaying.Control != this.ctlImgDetailsView && tabNowPlaying.Control != this.ctlImgFilmstripView && tabNowPlaying.Control != this.ctlImgThumbnailView)
                tabNowPlaying.Control = this.ctlImgDetailsView;
            tabsViews.SelectedTab = tabNowPlaying;
        }

        /// <summary>
        /// Centres the player on the form and grows the toolbar to 145 plus the player's height
        /// plus an 8-pixel margin; for example, a 240-pixel player gives 393. The position bar's
        /// tick spacing widens from 60 to 1800.
        /// </summary>
        private void DisplayVideo()
        {
            ctlVideoPlayer1.Left = (this.Width / 2) - (ctlVideoPlayer1.Width / 2);
            pnlToolbar.Height = 145 + ctlVideoPlayer1.Height + 8;
            tbarPosition.TickFrequency = 1800;
            ctlVideoPlayer1.Visible = true;
        }

        private void HideVideo()
        {
            pnlToolbar.Height = 145;
            tbarPosition.TickFrequency = 60;
            ctlVideoPlayer1.Visible = false;
        }

        /// <summary>
        /// Tells whether video mode is on, not whether playback is running, by reading the height
        /// that HideVideo resets to 145. Any other toolbar height counts as video, so resizing
        /// pnlToolbar elsewhere changes this result.
        /// </summary>
        private bool IsVideoPlaying()
        {
            if (pnlToolbar.Height == 145)
                return false;

            return true;
        }
        /// <summary>
        /// Only swaps the tab's control. It neither shows nor hides the video panel, so that state
        /// is left to DisplayVideo and HideVideo.
        /// </summary>
        private void SetToVideoView ()
        {
            if (this.tabNowPlaying.Control != this.ctlVideoDetailsView1)
                this.tabNowPlaying.Control = this.ctlVideoDetailsView1;
            this.tabsViews.SelectedTab = this.tabNowPlaying;
        }

        /// <summary>
        /// The values GetCurrentView can return, one for each view menu item it checks.
        /// </summary>
        public enum View
        {
           Details,
           Album,
           CoverArt,
           Artist,
           VideoDetails,
           ImageDetails,
           Filmstrip,
           Thumbnail
        }

        private View GetCurrentView ()
        {
            // The first checked item in this order wins. If none is checked, the result is
            // Details.
            if (detailsToolStripMenuItem.Checked)
                return View.Details;
            else if (albumToolStripMenuItem.Checked)
                return View.Album;
            else if (coverArtToolStripMenuItem.Checked)
                return View.CoverArt;
            else if (artistToolStripMenuItem.Checked)
                return View.Artist;
            else if (videoDetailsToolStripMenuItem.Checked)
                return View.VideoDetails;
            else if (imageDetailsToolStripMenuItem.Checked)
                return View.ImageDetails;
            else if (filmstripToolStripMenuItem.Checked)
                return View.Filmstrip;
            else if (thumbnailToolStripMenuItem.Checked)
                return View.Thumbnail;
            else
                return View.Details;
        }

        private void SetCurrentTabView (NETXP.Controls.Docking.TabPage tabPage)
        {
            // Only the Now Playing tab is handled; any other tab name leaves the selection
            // unchanged.
            switch (tabPage.Name)
            {
                case "tabNowPlaying":
                    this.tabsViews.SelectedTab = tabNowPlaying;
                    break;
            }
        }

        private void btnPlay_Click(object sender, EventArgs e)
        {
            if (IsVideoPlaying())
            {
                // The timer and button image follow IsPlaying as read after Pause, so whatever
                // state Pause leaves the player in decides whether the play or the pause image is
                // shown.
                ctlVideoPlayer1.Pause();

                if (ctlVideoPlayer1.IsPlaying)
                {
                    tmrPlayback.Enabled = true;
                    btnPlay.Image = Image.FromStream(CommonUtils.GetEmbeddedFile("MyMediaPlayer.Net.Resources.pause.gif"));
                }
                else
                {
                    tmrPlayback.Enabled = false;
                    btnPlay.Image = Image.FromStream(CommonUtils.GetEmbeddedFile("MyMediaPlayer.Net.Resources.play.gif"));
                }
            }
            else
            {
                // With no stream loaded, the button does nothing. Otherwise bIsPlaying toggles
                // between resuming, where restart false continues from the paused position, and
                // pausing. The playback timer runs only while audio plays.
                if (this.iCurrentStream != 0)
                {
                    if (!this.bIsPlaying)
                    {
                        Bass.BASS_ChannelPlay(this.iCurrentStream, false);
                        tmrPlayback.Enabled = true;
                        btnPlay.Image = Image.FromStream(CommonUtils.GetEmbeddedFile("MyMediaPlayer.Net.Resources.pause.gif"));
                        this.bIsPlaying = true;
                    }
                    else
                    {
                        Bass.BASS_ChannelPause(this.iCurrentStream);
                        tmrPlayback.Enabled = false;
                        btnPlay.Image = Image.FromStream(CommonUtils.GetEmbeddedFile("MyMediaPlayer.Net.Resources.play.gif"));
                        this.bIsPlaying = false;
                    }
                }
            }
        }

        private void btnNextTrack_Click(object sender, EventArgs e)
        {
            PlayNextTrack();
        }

        private void btnPrevTrack_Click(object sender, EventArgs e)
        {
            PlayPrevTrack();
        }
    }
}
