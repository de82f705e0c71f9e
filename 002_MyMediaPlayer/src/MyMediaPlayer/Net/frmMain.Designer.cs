namespace MyMediaPlayer.Net
{
    partial class frmMain
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.mnuMain = new System.Windows.Forms.MenuStrip();
            this.mnuMainFile = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuMainPlayFile = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuMainPlayFolder = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuMainFileSeparator = new System.Windows.Forms.ToolStripSeparator();
            this.mnuMainAddFolderToLibrary = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuMainEdit = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuMainSelectAll = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuMainRemove = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuMainDelete = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuMainPlayback = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuMainPlay = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuMainStop = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuMainPlaybackSeparator = new System.Windows.Forms.ToolStripSeparator();
            this.mnuMainShuffle = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuMainRepeat = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuMainView = new System.Windows.Forms.ToolStripMenuItem();
            this.detailsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.albumToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.coverArtToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.artistToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuMainViewSeparator = new System.Windows.Forms.ToolStripSeparator();
            this.videoDetailsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuMainViewSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.imageDetailsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.filmstripToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.thumbnailToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuMainTools = new System.Windows.Forms.ToolStripMenuItem();
            this.enableAudioscrobblingToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.playToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.stopToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.findSongToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.openContainingFolderToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.copyToFolderToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.moveToFolderToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.moveToFolderToolStripSeparator = new System.Windows.Forms.ToolStripSeparator();
            this.addFileToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.addFilesFromFolderToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.removeToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.deleteToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.clearToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.propertiesToolStripMenuSeparator = new System.Windows.Forms.ToolStripSeparator();
            this.propertiesToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.playToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this.enqueueToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.editDetailsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ratingToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.showInPlaylistToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.openContainingFolderToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this.openContainingFolderToolStripMenuSeparator = new System.Windows.Forms.ToolStripSeparator();
            this.copyTagToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this.pasteTagToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this.pasteTagToolStripSeparator = new System.Windows.Forms.ToolStripSeparator();
            this.copyToLibraryToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.copyToFolderToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this.moveToFolderToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this.moveToFolderToolStripMenuSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.removeAnyDeadTracksToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.removeToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this.deleteToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this.propertiesToolStripMenuSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.propertiesToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuNowPlayingPopup = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.mnuLibraryPopup = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.pnlToolbar = new System.Windows.Forms.Panel();
            this.btnPrevTrack = new System.Windows.Forms.Button();
            this.btnPlay = new System.Windows.Forms.Button();
            this.btnNextTrack = new System.Windows.Forms.Button();
            this.tbarPosition = new System.Windows.Forms.TrackBar();
            this.ctlVideoPlayer1 = new MyMediaPlayer.Net.ctlVideoPlayer();
            this.tabsViews = new NETXP.Controls.Docking.TabControl();
            this.tabNowPlaying = new NETXP.Controls.Docking.TabPage();
            this.tabLibrary = new NETXP.Controls.Docking.TabPage();
            this.lstNowPlaying = new System.Windows.Forms.ListView();
            this.colNowPlayingTitle = new System.Windows.Forms.ColumnHeader();
            this.colNowPlayingArtist = new System.Windows.Forms.ColumnHeader();
            this.colNowPlayingTime = new System.Windows.Forms.ColumnHeader();
            this.colNowPlayingAlbum = new System.Windows.Forms.ColumnHeader();
            this.colNowPlayingFilename = new System.Windows.Forms.ColumnHeader();
            this.fpnlAlbumView = new System.Windows.Forms.FlowLayoutPanel();
            this.ctlCoverView = new MyMediaPlayer.Net.ctlCoverView();
            this.ctlArtistsView = new MyMediaPlayer.Net.ctlArtistsView();
            this.ctlVideoDetailsView1 = new MyMediaPlayer.Net.ctlVideoDetailsView();
            this.ctlImgDetailsView = new MyMediaPlayer.Net.ctlImgDetailsView();
            this.ctlImgFilmstripView = new MyMediaPlayer.Net.ctlImgFilmstripView();
            this.ctlImgThumbnailView = new MyMediaPlayer.Net.ctlImgThumbnailView();
            this.txtLibrarySearch = new System.Windows.Forms.TextBox();
            this.lstLibrary = new System.Windows.Forms.ListView();
            this.colLibraryTitle = new System.Windows.Forms.ColumnHeader();
            this.colLibraryTime = new System.Windows.Forms.ColumnHeader();
            this.colLibraryArtist = new System.Windows.Forms.ColumnHeader();
            this.colLibraryAlbum = new System.Windows.Forms.ColumnHeader();
            this.colLibraryYear = new System.Windows.Forms.ColumnHeader();
            this.colLibraryRating = new System.Windows.Forms.ColumnHeader();
            this.colLibraryTrack = new System.Windows.Forms.ColumnHeader();
            this.colLibraryTracks = new System.Windows.Forms.ColumnHeader();
            this.colLibraryDisc = new System.Windows.Forms.ColumnHeader();
            this.colLibraryDiscs = new System.Windows.Forms.ColumnHeader();
            this.colLibraryFilename = new System.Windows.Forms.ColumnHeader();
            this.prgAddFilesToLibrary = new System.Windows.Forms.ProgressBar();
            this.tmrPlayback = new System.Windows.Forms.Timer(this.components);
            this.wrkAddFilesToLibrary = new System.ComponentModel.BackgroundWorker();
            this.dlgCopyToFolder = new System.Windows.Forms.FolderBrowserDialog();
            this.dlgPlayFile = new System.Windows.Forms.OpenFileDialog();
            this.dlgPlayFolder = new System.Windows.Forms.FolderBrowserDialog();
            this.mnuMain.SuspendLayout();
            this.mnuNowPlayingPopup.SuspendLayout();
            this.mnuLibraryPopup.SuspendLayout();
            this.pnlToolbar.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.tbarPosition)).BeginInit();
            this.tabsViews.SuspendLayout();
            this.tabLibrary.SuspendLayout();
            this.SuspendLayout();
            // 
            // mnuMain
            // 
            this.mnuMain.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuMainFile,
            this.mnuMainEdit,
            this.mnuMainPlayback,
            this.mnuMainView,
            this.mnuMainTools});
            this.mnuMain.Location = new System.Drawing.Point(0, 0);
            this.mnuMain.Name = "mnuMain";
            this.mnuMain.Size = new System.Drawing.Size(900, 24);
            this.mnuMain.TabIndex = 0;
            // 
            // mnuMainPlayFile
            // 
            this.mnuMainPlayFile.Name = "mnuMainPlayFile";
            this.mnuMainPlayFile.Text = "Play &File...";
            this.mnuMainPlayFile.Click += new System.EventHandler(this.mnuMainPlayFile_Click);
            // 
            // mnuMainPlayFolder
            // 
            this.mnuMainPlayFolder.Name = "mnuMainPlayFolder";
            this.mnuMainPlayFolder.Text = "Play F&older...";
            this.mnuMainPlayFolder.Click += new System.EventHandler(this.mnuMainPlayFolder_Click);
            // 
            // mnuMainFileSeparator
            // 
            this.mnuMainFileSeparator.Name = "mnuMainFileSeparator";
            // 
            // mnuMainAddFolderToLibrary
            // 
            this.mnuMainAddFolderToLibrary.Name = "mnuMainAddFolderToLibrary";
            this.mnuMainAddFolderToLibrary.Text = "&Add Folder to Library...";
            this.mnuMainAddFolderToLibrary.Click += new System.EventHandler(this.mnuMainAddFolderToLibrary_Click);
            // 
            // mnuMainFile
            // 
            this.mnuMainFile.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuMainPlayFile,
            this.mnuMainPlayFolder,
            this.mnuMainFileSeparator,
            this.mnuMainAddFolderToLibrary});
            this.mnuMainFile.Name = "mnuMainFile";
            this.mnuMainFile.Text = "&File";
            // 
            // mnuMainSelectAll
            // 
            this.mnuMainSelectAll.Name = "mnuMainSelectAll";
            this.mnuMainSelectAll.Text = "Select &All";
            this.mnuMainSelectAll.Click += new System.EventHandler(this.mnuMainSelectAll_Click);
            // 
            // mnuMainRemove
            // 
            this.mnuMainRemove.Name = "mnuMainRemove";
            this.mnuMainRemove.Text = "&Remove";
            this.mnuMainRemove.Click += new System.EventHandler(this.mnuMainRemove_Click);
            // 
            // mnuMainDelete
            // 
            this.mnuMainDelete.Name = "mnuMainDelete";
            this.mnuMainDelete.Text = "&Delete";
            this.mnuMainDelete.Click += new System.EventHandler(this.mnuMainDelete_Click);
            // 
            // mnuMainEdit
            // 
            this.mnuMainEdit.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuMainSelectAll,
            this.mnuMainRemove,
            this.mnuMainDelete});
            this.mnuMainEdit.Name = "mnuMainEdit";
            this.mnuMainEdit.Text = "&Edit";
            // 
            // mnuMainPlay
            // 
            this.mnuMainPlay.Name = "mnuMainPlay";
            this.mnuMainPlay.Text = "&Play";
            this.mnuMainPlay.Click += new System.EventHandler(this.mnuMainPlay_Click);
            // 
            // mnuMainStop
            // 
            this.mnuMainStop.Name = "mnuMainStop";
            this.mnuMainStop.Text = "&Stop";
            this.mnuMainStop.Click += new System.EventHandler(this.mnuMainStop_Click);
            // 
            // mnuMainPlaybackSeparator
            // 
            this.mnuMainPlaybackSeparator.Name = "mnuMainPlaybackSeparator";
            // 
            // mnuMainShuffle
            // 
            this.mnuMainShuffle.Name = "mnuMainShuffle";
            this.mnuMainShuffle.Text = "S&huffle";
            this.mnuMainShuffle.CheckOnClick = true;
            // 
            // mnuMainRepeat
            // 
            this.mnuMainRepeat.Name = "mnuMainRepeat";
            this.mnuMainRepeat.Text = "&Repeat";
            this.mnuMainRepeat.CheckOnClick = true;
            // 
            // mnuMainPlayback
            // 
            this.mnuMainPlayback.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuMainPlay,
            this.mnuMainStop,
            this.mnuMainPlaybackSeparator,
            this.mnuMainShuffle,
            this.mnuMainRepeat});
            this.mnuMainPlayback.Name = "mnuMainPlayback";
            this.mnuMainPlayback.Text = "&Playback";
            // 
            // detailsToolStripMenuItem
            // 
            this.detailsToolStripMenuItem.Name = "detailsToolStripMenuItem";
            this.detailsToolStripMenuItem.Text = "&Details";
            this.detailsToolStripMenuItem.Click += new System.EventHandler(this.viewToolStripMenuItem_Click);
            // 
            // albumToolStripMenuItem
            // 
            this.albumToolStripMenuItem.Name = "albumToolStripMenuItem";
            this.albumToolStripMenuItem.Text = "&Album";
            this.albumToolStripMenuItem.Click += new System.EventHandler(this.viewToolStripMenuItem_Click);
            // 
            // coverArtToolStripMenuItem
            // 
            this.coverArtToolStripMenuItem.Name = "coverArtToolStripMenuItem";
            this.coverArtToolStripMenuItem.Text = "&Cover Art";
            this.coverArtToolStripMenuItem.Click += new System.EventHandler(this.viewToolStripMenuItem_Click);
            // 
            // artistToolStripMenuItem
            // 
            this.artistToolStripMenuItem.Name = "artistToolStripMenuItem";
            this.artistToolStripMenuItem.Text = "A&rtist";
            this.artistToolStripMenuItem.Click += new System.EventHandler(this.viewToolStripMenuItem_Click);
            // 
            // mnuMainViewSeparator
            // 
            this.mnuMainViewSeparator.Name = "mnuMainViewSeparator";
            // 
            // videoDetailsToolStripMenuItem
            // 
            this.videoDetailsToolStripMenuItem.Name = "videoDetailsToolStripMenuItem";
            this.videoDetailsToolStripMenuItem.Text = "&Video Details";
            this.videoDetailsToolStripMenuItem.Click += new System.EventHandler(this.viewToolStripMenuItem_Click);
            // 
            // mnuMainViewSeparator1
            // 
            this.mnuMainViewSeparator1.Name = "mnuMainViewSeparator1";
            // 
            // imageDetailsToolStripMenuItem
            // 
            this.imageDetailsToolStripMenuItem.Name = "imageDetailsToolStripMenuItem";
            this.imageDetailsToolStripMenuItem.Text = "&Image Details";
            this.imageDetailsToolStripMenuItem.Click += new System.EventHandler(this.viewToolStripMenuItem_Click);
            // 
            // filmstripToolStripMenuItem
            // 
            this.filmstripToolStripMenuItem.Name = "filmstripToolStripMenuItem";
            this.filmstripToolStripMenuItem.Text = "&Filmstrip";
            this.filmstripToolStripMenuItem.Click += new System.EventHandler(this.viewToolStripMenuItem_Click);
            // 
            // thumbnailToolStripMenuItem
            // 
            this.thumbnailToolStripMenuItem.Name = "thumbnailToolStripMenuItem";
            this.thumbnailToolStripMenuItem.Text = "&Thumbnails";
            this.thumbnailToolStripMenuItem.Click += new System.EventHandler(this.viewToolStripMenuItem_Click);
            // 
            // mnuMainView
            // 
            this.mnuMainView.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.detailsToolStripMenuItem,
            this.albumToolStripMenuItem,
            this.coverArtToolStripMenuItem,
            this.artistToolStripMenuItem,
            this.mnuMainViewSeparator,
            this.videoDetailsToolStripMenuItem,
            this.mnuMainViewSeparator1,
            this.imageDetailsToolStripMenuItem,
            this.filmstripToolStripMenuItem,
            this.thumbnailToolStripMenuItem});
            this.mnuMainView.Name = "mnuMainView";
            this.mnuMainView.Text = "&View";
            // 
            // enableAudioscrobblingToolStripMenuItem
            // 
            this.enableAudioscrobblingToolStripMenuItem.Name = "enableAudioscrobblingToolStripMenuItem";
            this.enableAudioscrobblingToolStripMenuItem.Text = "Enable &Audioscrobbling";
            this.enableAudioscrobblingToolStripMenuItem.CheckOnClick = true;
            this.enableAudioscrobblingToolStripMenuItem.CheckedChanged += new System.EventHandler(this.enableAudioscrobblingToolStripMenuItem_CheckedChanged);
            // 
            // mnuMainTools
            // 
            this.mnuMainTools.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.enableAudioscrobblingToolStripMenuItem});
            this.mnuMainTools.Name = "mnuMainTools";
            this.mnuMainTools.Text = "&Tools";
            // 
            // playToolStripMenuItem
            // 
            this.playToolStripMenuItem.Name = "playToolStripMenuItem";
            this.playToolStripMenuItem.Text = "&Play";
            this.playToolStripMenuItem.Click += new System.EventHandler(this.playToolStripMenuItem_Click);
            // 
            // stopToolStripMenuItem
            // 
            this.stopToolStripMenuItem.Name = "stopToolStripMenuItem";
            this.stopToolStripMenuItem.Text = "&Stop";
            this.stopToolStripMenuItem.Click += new System.EventHandler(this.stopToolStripMenuItem_Click);
            // 
            // findSongToolStripMenuItem
            // 
            this.findSongToolStripMenuItem.Name = "findSongToolStripMenuItem";
            this.findSongToolStripMenuItem.Text = "&Find Song...";
            this.findSongToolStripMenuItem.Click += new System.EventHandler(this.findSongToolStripMenuItem_Click);
            // 
            // openContainingFolderToolStripMenuItem
            // 
            this.openContainingFolderToolStripMenuItem.Name = "openContainingFolderToolStripMenuItem";
            this.openContainingFolderToolStripMenuItem.Text = "&Open Containing Folder";
            this.openContainingFolderToolStripMenuItem.Click += new System.EventHandler(this.openContainingFolderToolStripMenuItem_Click);
            // 
            // copyToFolderToolStripMenuItem
            // 
            this.copyToFolderToolStripMenuItem.Name = "copyToFolderToolStripMenuItem";
            this.copyToFolderToolStripMenuItem.Text = "&Copy to Folder...";
            this.copyToFolderToolStripMenuItem.Click += new System.EventHandler(this.copyToFolderToolStripMenuItem_Click);
            // 
            // moveToFolderToolStripMenuItem
            // 
            this.moveToFolderToolStripMenuItem.Name = "moveToFolderToolStripMenuItem";
            this.moveToFolderToolStripMenuItem.Text = "&Move to Folder...";
            this.moveToFolderToolStripMenuItem.Click += new System.EventHandler(this.moveToFolderToolStripMenuItem_Click);
            // 
            // moveToFolderToolStripSeparator
            // 
            this.moveToFolderToolStripSeparator.Name = "moveToFolderToolStripSeparator";
            // 
            // addFileToolStripMenuItem
            // 
            this.addFileToolStripMenuItem.Name = "addFileToolStripMenuItem";
            this.addFileToolStripMenuItem.Text = "Add &File...";
            this.addFileToolStripMenuItem.Click += new System.EventHandler(this.addFileToolStripMenuItem_Click);
            // 
            // addFilesFromFolderToolStripMenuItem
            // 
            this.addFilesFromFolderToolStripMenuItem.Name = "addFilesFromFolderToolStripMenuItem";
            this.addFilesFromFolderToolStripMenuItem.Text = "Add Files from F&older...";
            this.addFilesFromFolderToolStripMenuItem.Click += new System.EventHandler(this.addFilesFromFolderToolStripMenuItem_Click);
            // 
            // removeToolStripMenuItem
            // 
            this.removeToolStripMenuItem.Name = "removeToolStripMenuItem";
            this.removeToolStripMenuItem.Text = "&Remove";
            this.removeToolStripMenuItem.Click += new System.EventHandler(this.removeToolStripMenuItem_Click);
            // 
            // deleteToolStripMenuItem
            // 
            this.deleteToolStripMenuItem.Name = "deleteToolStripMenuItem";
            this.deleteToolStripMenuItem.Text = "&Delete";
            this.deleteToolStripMenuItem.Click += new System.EventHandler(this.deleteToolStripMenuItem_Click);
            // 
            // clearToolStripMenuItem
            // 
            this.clearToolStripMenuItem.Name = "clearToolStripMenuItem";
            this.clearToolStripMenuItem.Text = "C&lear";
            this.clearToolStripMenuItem.Click += new System.EventHandler(this.clearToolStripMenuItem_Click);
            // 
            // propertiesToolStripMenuSeparator
            // 
            this.propertiesToolStripMenuSeparator.Name = "propertiesToolStripMenuSeparator";
            // 
            // propertiesToolStripMenuItem
            // 
            this.propertiesToolStripMenuItem.Name = "propertiesToolStripMenuItem";
            this.propertiesToolStripMenuItem.Text = "P&roperties";
            this.propertiesToolStripMenuItem.Click += new System.EventHandler(this.propertiesToolStripMenuItem_Click);
            // 
            // playToolStripMenuItem1
            // 
            this.playToolStripMenuItem1.Name = "playToolStripMenuItem1";
            this.playToolStripMenuItem1.Text = "&Play";
            this.playToolStripMenuItem1.Click += new System.EventHandler(this.playToolStripMenuItem1_Click);
            // 
            // enqueueToolStripMenuItem
            // 
            this.enqueueToolStripMenuItem.Name = "enqueueToolStripMenuItem";
            this.enqueueToolStripMenuItem.Text = "&Enqueue";
            this.enqueueToolStripMenuItem.Click += new System.EventHandler(this.enqueueToolStripMenuItem_Click);
            // 
            // editDetailsToolStripMenuItem
            // 
            this.editDetailsToolStripMenuItem.Name = "editDetailsToolStripMenuItem";
            this.editDetailsToolStripMenuItem.Text = "Edit &Details";
            this.editDetailsToolStripMenuItem.Enabled = false;
            // 
            // ratingToolStripMenuItem
            // 
            this.ratingToolStripMenuItem.Name = "ratingToolStripMenuItem";
            this.ratingToolStripMenuItem.Text = "&Rating";
            this.ratingToolStripMenuItem.Enabled = false;
            // 
            // showInPlaylistToolStripMenuItem
            // 
            this.showInPlaylistToolStripMenuItem.Name = "showInPlaylistToolStripMenuItem";
            this.showInPlaylistToolStripMenuItem.Text = "&Show in Playlist";
            this.showInPlaylistToolStripMenuItem.Enabled = false;
            // 
            // openContainingFolderToolStripMenuItem1
            // 
            this.openContainingFolderToolStripMenuItem1.Name = "openContainingFolderToolStripMenuItem1";
            this.openContainingFolderToolStripMenuItem1.Text = "&Open Containing Folder";
            this.openContainingFolderToolStripMenuItem1.Enabled = false;
            // 
            // openContainingFolderToolStripMenuSeparator
            // 
            this.openContainingFolderToolStripMenuSeparator.Name = "openContainingFolderToolStripMenuSeparator";
            // 
            // copyTagToolStripMenuItem1
            // 
            this.copyTagToolStripMenuItem1.Name = "copyTagToolStripMenuItem1";
            this.copyTagToolStripMenuItem1.Text = "Copy &Tag";
            this.copyTagToolStripMenuItem1.Enabled = false;
            // 
            // pasteTagToolStripMenuItem1
            // 
            this.pasteTagToolStripMenuItem1.Name = "pasteTagToolStripMenuItem1";
            this.pasteTagToolStripMenuItem1.Text = "P&aste Tag";
            this.pasteTagToolStripMenuItem1.Enabled = false;
            // 
            // pasteTagToolStripSeparator
            // 
            this.pasteTagToolStripSeparator.Name = "pasteTagToolStripSeparator";
            // 
            // copyToLibraryToolStripMenuItem
            // 
            this.copyToLibraryToolStripMenuItem.Name = "copyToLibraryToolStripMenuItem";
            this.copyToLibraryToolStripMenuItem.Text = "Copy to &Library";
            this.copyToLibraryToolStripMenuItem.Enabled = false;
            // 
            // copyToFolderToolStripMenuItem1
            // 
            this.copyToFolderToolStripMenuItem1.Name = "copyToFolderToolStripMenuItem1";
            this.copyToFolderToolStripMenuItem1.Text = "&Copy to Folder...";
            this.copyToFolderToolStripMenuItem1.Click += new System.EventHandler(this.copyToFolderToolStripMenuItem1_Click);
            // 
            // moveToFolderToolStripMenuItem1
            // 
            this.moveToFolderToolStripMenuItem1.Name = "moveToFolderToolStripMenuItem1";
            this.moveToFolderToolStripMenuItem1.Text = "&Move to Folder...";
            this.moveToFolderToolStripMenuItem1.Click += new System.EventHandler(this.moveToFolderToolStripMenuItem1_Click);
            // 
            // moveToFolderToolStripMenuSeparator1
            // 
            this.moveToFolderToolStripMenuSeparator1.Name = "moveToFolderToolStripMenuSeparator1";
            // 
            // removeAnyDeadTracksToolStripMenuItem
            // 
            this.removeAnyDeadTracksToolStripMenuItem.Name = "removeAnyDeadTracksToolStripMenuItem";
            this.removeAnyDeadTracksToolStripMenuItem.Text = "Remove Any Dead Trac&ks";
            this.removeAnyDeadTracksToolStripMenuItem.Enabled = false;
            // 
            // removeToolStripMenuItem1
            // 
            this.removeToolStripMenuItem1.Name = "removeToolStripMenuItem1";
            this.removeToolStripMenuItem1.Text = "Re&move";
            this.removeToolStripMenuItem1.Enabled = false;
            // 
            // deleteToolStripMenuItem1
            // 
            this.deleteToolStripMenuItem1.Name = "deleteToolStripMenuItem1";
            this.deleteToolStripMenuItem1.Text = "&Delete";
            this.deleteToolStripMenuItem1.Enabled = false;
            // 
            // propertiesToolStripMenuSeparator1
            // 
            this.propertiesToolStripMenuSeparator1.Name = "propertiesToolStripMenuSeparator1";
            // 
            // propertiesToolStripMenuItem1
            // 
            this.propertiesToolStripMenuItem1.Name = "propertiesToolStripMenuItem1";
            this.propertiesToolStripMenuItem1.Text = "P&roperties";
            this.propertiesToolStripMenuItem1.Enabled = false;
            // 
            // mnuNowPlayingPopup
            // 
            this.mnuNowPlayingPopup.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.playToolStripMenuItem,
            this.stopToolStripMenuItem,
            this.findSongToolStripMenuItem,
            this.openContainingFolderToolStripMenuItem,
            this.copyToFolderToolStripMenuItem,
            this.moveToFolderToolStripMenuItem,
            this.moveToFolderToolStripSeparator,
            this.addFileToolStripMenuItem,
            this.addFilesFromFolderToolStripMenuItem,
            this.removeToolStripMenuItem,
            this.deleteToolStripMenuItem,
            this.clearToolStripMenuItem,
            this.propertiesToolStripMenuSeparator,
            this.propertiesToolStripMenuItem});
            this.mnuNowPlayingPopup.Name = "mnuNowPlayingPopup";
            this.mnuNowPlayingPopup.Opening += new System.ComponentModel.CancelEventHandler(this.mnuNowPlayingPopup_Opening);
            // 
            // mnuLibraryPopup
            // 
            this.mnuLibraryPopup.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.playToolStripMenuItem1,
            this.enqueueToolStripMenuItem,
            this.editDetailsToolStripMenuItem,
            this.ratingToolStripMenuItem,
            this.showInPlaylistToolStripMenuItem,
            this.openContainingFolderToolStripMenuItem1,
            this.openContainingFolderToolStripMenuSeparator,
            this.copyTagToolStripMenuItem1,
            this.pasteTagToolStripMenuItem1,
            this.pasteTagToolStripSeparator,
            this.copyToLibraryToolStripMenuItem,
            this.copyToFolderToolStripMenuItem1,
            this.moveToFolderToolStripMenuItem1,
            this.moveToFolderToolStripMenuSeparator1,
            this.removeAnyDeadTracksToolStripMenuItem,
            this.removeToolStripMenuItem1,
            this.deleteToolStripMenuItem1,
            this.propertiesToolStripMenuSeparator1,
            this.propertiesToolStripMenuItem1});
            this.mnuLibraryPopup.Name = "mnuLibraryPopup";
            this.mnuLibraryPopup.Opening += new System.ComponentModel.CancelEventHandler(this.mnuLibraryPopup_Opening);
            // 
            // pnlToolbar
            // 
            this.pnlToolbar.Controls.Add(this.btnPrevTrack);
            this.pnlToolbar.Controls.Add(this.btnPlay);
            this.pnlToolbar.Controls.Add(this.btnNextTrack);
            this.pnlToolbar.Controls.Add(this.tbarPosition);
            this.pnlToolbar.Controls.Add(this.ctlVideoPlayer1);
            this.pnlToolbar.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlToolbar.Location = new System.Drawing.Point(0, 24);
            this.pnlToolbar.Name = "pnlToolbar";
            this.pnlToolbar.Size = new System.Drawing.Size(900, 145);
            this.pnlToolbar.TabIndex = 1;
            // 
            // btnPrevTrack
            // 
            this.btnPrevTrack.Location = new System.Drawing.Point(12, 12);
            this.btnPrevTrack.Name = "btnPrevTrack";
            this.btnPrevTrack.Size = new System.Drawing.Size(64, 64);
            this.btnPrevTrack.TabIndex = 0;
            this.btnPrevTrack.Text = "|<<";
            this.btnPrevTrack.Click += new System.EventHandler(this.btnPrevTrack_Click);
            // 
            // btnPlay
            // 
            this.btnPlay.Image = System.Drawing.Image.FromStream(MyUtils.CommonUtils.GetEmbeddedFile("MyMediaPlayer.Net.Resources.play.gif"));
            this.btnPlay.Location = new System.Drawing.Point(82, 12);
            this.btnPlay.Name = "btnPlay";
            this.btnPlay.Size = new System.Drawing.Size(64, 64);
            this.btnPlay.TabIndex = 1;
            this.btnPlay.Click += new System.EventHandler(this.btnPlay_Click);
            // 
            // btnNextTrack
            // 
            this.btnNextTrack.Location = new System.Drawing.Point(152, 12);
            this.btnNextTrack.Name = "btnNextTrack";
            this.btnNextTrack.Size = new System.Drawing.Size(64, 64);
            this.btnNextTrack.TabIndex = 2;
            this.btnNextTrack.Text = ">>|";
            this.btnNextTrack.Click += new System.EventHandler(this.btnNextTrack_Click);
            // 
            // tbarPosition
            // 
            this.tbarPosition.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.tbarPosition.Location = new System.Drawing.Point(12, 88);
            this.tbarPosition.Maximum = 0;
            this.tbarPosition.Name = "tbarPosition";
            this.tbarPosition.Size = new System.Drawing.Size(876, 45);
            this.tbarPosition.TabIndex = 3;
            this.tbarPosition.TickFrequency = 60;
            this.tbarPosition.Scroll += new System.EventHandler(this.tbarPosition_Scroll);
            // 
            // ctlVideoPlayer1
            // 
            this.ctlVideoPlayer1.Location = new System.Drawing.Point(210, 145);
            this.ctlVideoPlayer1.Name = "ctlVideoPlayer1";
            this.ctlVideoPlayer1.Size = new System.Drawing.Size(480, 360);
            this.ctlVideoPlayer1.TabIndex = 4;
            this.ctlVideoPlayer1.Visible = false;
            // 
            // tabsViews
            // 
            this.tabsViews.Controls.Add(this.tabNowPlaying);
            this.tabsViews.Controls.Add(this.tabLibrary);
            this.tabsViews.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tabsViews.Name = "tabsViews";
            this.tabsViews.TabIndex = 2;
            // 
            // tabNowPlaying
            // 
            this.tabNowPlaying.Control = this.lstNowPlaying;
            this.tabNowPlaying.Name = "tabNowPlaying";
            this.tabNowPlaying.Text = "Now Playing";
            // 
            // tabLibrary
            // 
            this.tabLibrary.Controls.Add(this.lstLibrary);
            this.tabLibrary.Controls.Add(this.txtLibrarySearch);
            this.tabLibrary.Controls.Add(this.prgAddFilesToLibrary);
            this.tabLibrary.Name = "tabLibrary";
            this.tabLibrary.Text = "Library";
            // 
            // lstNowPlaying
            // 
            this.lstNowPlaying.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colNowPlayingTitle,
            this.colNowPlayingArtist,
            this.colNowPlayingTime,
            this.colNowPlayingAlbum,
            this.colNowPlayingFilename});
            this.lstNowPlaying.ContextMenuStrip = this.mnuNowPlayingPopup;
            this.lstNowPlaying.FullRowSelect = true;
            this.lstNowPlaying.HideSelection = false;
            this.lstNowPlaying.Name = "lstNowPlaying";
            this.lstNowPlaying.TabIndex = 0;
            this.lstNowPlaying.View = System.Windows.Forms.View.Details;
            this.lstNowPlaying.DoubleClick += new System.EventHandler(this.lstNowPlaying_DoubleClick);
            this.lstNowPlaying.KeyDown += new System.Windows.Forms.KeyEventHandler(this.lstNowPlaying_KeyDown);
            this.lstNowPlaying.MouseDown += new System.Windows.Forms.MouseEventHandler(this.lstNowPlaying_MouseDown);
            // 
            // colNowPlayingTitle
            // 
            this.colNowPlayingTitle.Text = "Title";
            this.colNowPlayingTitle.Width = 200;
            // 
            // colNowPlayingArtist
            // 
            this.colNowPlayingArtist.Text = "Artist";
            this.colNowPlayingArtist.Width = 150;
            // 
            // colNowPlayingTime
            // 
            this.colNowPlayingTime.Text = "Time";
            this.colNowPlayingTime.Width = 60;
            // 
            // colNowPlayingAlbum
            // 
            this.colNowPlayingAlbum.Text = "Album";
            this.colNowPlayingAlbum.Width = 150;
            // 
            // colNowPlayingFilename
            // 
            this.colNowPlayingFilename.Text = "Filename";
            this.colNowPlayingFilename.Width = 320;
            // 
            // fpnlAlbumView
            // 
            this.fpnlAlbumView.AutoScroll = true;
            this.fpnlAlbumView.ContextMenuStrip = this.mnuNowPlayingPopup;
            this.fpnlAlbumView.Name = "fpnlAlbumView";
            this.fpnlAlbumView.Size = new System.Drawing.Size(880, 400);
            // 
            // ctlCoverView
            // 
            this.ctlCoverView.Name = "ctlCoverView";
            this.ctlCoverView.PlayTrack += new MyMediaPlayer.Net.PlayTrackDelegate(this.ctlCoverView_PlayTrack);
            this.ctlCoverView.NextTrack += new System.EventHandler(this.ctlCoverView_NextTrack);
            this.ctlCoverView.PrevTrack += new System.EventHandler(this.ctlCoverView_PrevTrack);
            this.ctlCoverView.GetCoverArtViewDataItems += new MyMediaPlayer.Net.GetCoverArtViewDataItemsDelegate(this.ctlCoverView_GetCoverArtViewDataItems);
            // 
            // ctlArtistsView
            // 
            this.ctlArtistsView.Name = "ctlArtistsView";
            this.ctlArtistsView.PlayTrack += new MyMediaPlayer.Net.PlayTrackDelegate(this.ctlArtistsView_PlayTrack);
            this.ctlArtistsView.NextTrack += new System.EventHandler(this.ctlArtistsView_NextTrack);
            this.ctlArtistsView.GetArtistViewDataItems += new MyMediaPlayer.Net.GetArtistViewDataItemsDelegate(this.ctlArtistsView_GetArtistViewDataItems);
            // 
            // ctlVideoDetailsView1
            // 
            this.ctlVideoDetailsView1.Name = "ctlVideoDetailsView1";
            this.ctlVideoDetailsView1.PlayVideo += new MyMediaPlayer.Net.PlayVideoDelegate(this.ctlVideoDetailsView1_PlayVideo);
            // 
            // ctlImgDetailsView
            // 
            this.ctlImgDetailsView.Name = "ctlImgDetailsView";
            // 
            // ctlImgFilmstripView
            // 
            this.ctlImgFilmstripView.Name = "ctlImgFilmstripView";
            // 
            // ctlImgThumbnailView
            // 
            this.ctlImgThumbnailView.Name = "ctlImgThumbnailView";
            // 
            // txtLibrarySearch
            // 
            this.txtLibrarySearch.Dock = System.Windows.Forms.DockStyle.Top;
            this.txtLibrarySearch.Name = "txtLibrarySearch";
            this.txtLibrarySearch.TabIndex = 0;
            this.txtLibrarySearch.KeyDown += new System.Windows.Forms.KeyEventHandler(this.txtLibrarySearch_KeyDown);
            // 
            // lstLibrary
            // 
            this.lstLibrary.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colLibraryTitle,
            this.colLibraryTime,
            this.colLibraryArtist,
            this.colLibraryAlbum,
            this.colLibraryYear,
            this.colLibraryRating,
            this.colLibraryTrack,
            this.colLibraryTracks,
            this.colLibraryDisc,
            this.colLibraryDiscs,
            this.colLibraryFilename});
            this.lstLibrary.ContextMenuStrip = this.mnuLibraryPopup;
            this.lstLibrary.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lstLibrary.FullRowSelect = true;
            this.lstLibrary.HideSelection = false;
            this.lstLibrary.Name = "lstLibrary";
            this.lstLibrary.TabIndex = 1;
            this.lstLibrary.View = System.Windows.Forms.View.Details;
            this.lstLibrary.VirtualMode = true;
            this.lstLibrary.CacheVirtualItems += new System.Windows.Forms.CacheVirtualItemsEventHandler(this.lstLibrary_CacheVirtualItems);
            this.lstLibrary.DoubleClick += new System.EventHandler(this.lstLibrary_DoubleClick);
            this.lstLibrary.ItemSelectionChanged += new System.Windows.Forms.ListViewItemSelectionChangedEventHandler(this.lstLibrary_ItemSelectionChanged);
            this.lstLibrary.KeyDown += new System.Windows.Forms.KeyEventHandler(this.lstLibrary_KeyDown);
            this.lstLibrary.MouseDown += new System.Windows.Forms.MouseEventHandler(this.lstLibrary_MouseDown);
            this.lstLibrary.RetrieveVirtualItem += new System.Windows.Forms.RetrieveVirtualItemEventHandler(this.lstLibrary_RetrieveVirtualItem);
            this.lstLibrary.VirtualItemsSelectionRangeChanged += new System.Windows.Forms.ListViewVirtualItemsSelectionRangeChangedEventHandler(this.lstLibrary_VirtualItemsSelectionRangeChanged);
            // 
            // colLibraryTitle
            // 
            this.colLibraryTitle.Text = "Title";
            this.colLibraryTitle.Width = 200;
            // 
            // colLibraryTime
            // 
            this.colLibraryTime.Text = "Time";
            this.colLibraryTime.Width = 50;
            // 
            // colLibraryArtist
            // 
            this.colLibraryArtist.Text = "Artist";
            this.colLibraryArtist.Width = 150;
            // 
            // colLibraryAlbum
            // 
            this.colLibraryAlbum.Text = "Album";
            this.colLibraryAlbum.Width = 150;
            // 
            // colLibraryYear
            // 
            this.colLibraryYear.Text = "Year";
            this.colLibraryYear.Width = 50;
            // 
            // colLibraryRating
            // 
            this.colLibraryRating.Text = "Rating";
            this.colLibraryRating.Width = 60;
            // 
            // colLibraryTrack
            // 
            this.colLibraryTrack.Text = "Track";
            this.colLibraryTrack.Width = 50;
            // 
            // colLibraryTracks
            // 
            this.colLibraryTracks.Text = "Tracks";
            this.colLibraryTracks.Width = 50;
            // 
            // colLibraryDisc
            // 
            this.colLibraryDisc.Text = "Disc";
            this.colLibraryDisc.Width = 40;
            // 
            // colLibraryDiscs
            // 
            this.colLibraryDiscs.Text = "Discs";
            this.colLibraryDiscs.Width = 40;
            // 
            // colLibraryFilename
            // 
            this.colLibraryFilename.Text = "Filename";
            this.colLibraryFilename.Width = 320;
            // 
            // prgAddFilesToLibrary
            // 
            this.prgAddFilesToLibrary.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.prgAddFilesToLibrary.Name = "prgAddFilesToLibrary";
            this.prgAddFilesToLibrary.TabIndex = 2;
            // 
            // tmrPlayback
            // 
            this.tmrPlayback.Interval = 1000;
            this.tmrPlayback.Tick += new System.EventHandler(this.tmrPlayback_Tick);
            // 
            // wrkAddFilesToLibrary
            // 
            this.wrkAddFilesToLibrary.WorkerReportsProgress = true;
            this.wrkAddFilesToLibrary.DoWork += new System.ComponentModel.DoWorkEventHandler(this.wrkAddFilesToLibrary_DoWork);
            this.wrkAddFilesToLibrary.ProgressChanged += new System.ComponentModel.ProgressChangedEventHandler(this.wrkAddFilesToLibrary_ProgressChanged);
            this.wrkAddFilesToLibrary.RunWorkerCompleted += new System.ComponentModel.RunWorkerCompletedEventHandler(this.wrkAddFilesToLibrary_RunWorkerCompleted);
            // 
            // dlgPlayFile
            // 
            this.dlgPlayFile.Multiselect = true;
            // 
            // frmMain
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None;
            this.ClientSize = new System.Drawing.Size(900, 650);
            this.Controls.Add(this.tabsViews);
            this.Controls.Add(this.pnlToolbar);
            this.Controls.Add(this.mnuMain);
            this.MainMenuStrip = this.mnuMain;
            this.Name = "frmMain";
            this.Text = "MyMediaPlayer.Net";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmMain_FormClosing);
            this.Load += new System.EventHandler(this.frmMain_Load);
            this.mnuMain.ResumeLayout(false);
            this.mnuMain.PerformLayout();
            this.mnuNowPlayingPopup.ResumeLayout(false);
            this.mnuLibraryPopup.ResumeLayout(false);
            this.pnlToolbar.ResumeLayout(false);
            this.pnlToolbar.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.tbarPosition)).EndInit();
            this.tabsViews.ResumeLayout(false);
            this.tabLibrary.ResumeLayout(false);
            this.tabLibrary.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        private System.Windows.Forms.MenuStrip mnuMain;
        private System.Windows.Forms.ToolStripMenuItem mnuMainFile;
        private System.Windows.Forms.ToolStripMenuItem mnuMainPlayFile;
        private System.Windows.Forms.ToolStripMenuItem mnuMainPlayFolder;
        private System.Windows.Forms.ToolStripSeparator mnuMainFileSeparator;
        private System.Windows.Forms.ToolStripMenuItem mnuMainAddFolderToLibrary;
        private System.Windows.Forms.ToolStripMenuItem mnuMainEdit;
        private System.Windows.Forms.ToolStripMenuItem mnuMainSelectAll;
        private System.Windows.Forms.ToolStripMenuItem mnuMainRemove;
        private System.Windows.Forms.ToolStripMenuItem mnuMainDelete;
        private System.Windows.Forms.ToolStripMenuItem mnuMainPlayback;
        private System.Windows.Forms.ToolStripMenuItem mnuMainPlay;
        private System.Windows.Forms.ToolStripMenuItem mnuMainStop;
        private System.Windows.Forms.ToolStripSeparator mnuMainPlaybackSeparator;
        private System.Windows.Forms.ToolStripMenuItem mnuMainShuffle;
        private System.Windows.Forms.ToolStripMenuItem mnuMainRepeat;
        private System.Windows.Forms.ToolStripMenuItem mnuMainView;
        private System.Windows.Forms.ToolStripMenuItem detailsToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem albumToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem coverArtToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem artistToolStripMenuItem;
        private System.Windows.Forms.ToolStripSeparator mnuMainViewSeparator;
        private System.Windows.Forms.ToolStripMenuItem videoDetailsToolStripMenuItem;
        private System.Windows.Forms.ToolStripSeparator mnuMainViewSeparator1;
        private System.Windows.Forms.ToolStripMenuItem imageDetailsToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem filmstripToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem thumbnailToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem mnuMainTools;
        private System.Windows.Forms.ToolStripMenuItem enableAudioscrobblingToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem playToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem stopToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem findSongToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem openContainingFolderToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem copyToFolderToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem moveToFolderToolStripMenuItem;
        private System.Windows.Forms.ToolStripSeparator moveToFolderToolStripSeparator;
        private System.Windows.Forms.ToolStripMenuItem addFileToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem addFilesFromFolderToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem removeToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem deleteToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem clearToolStripMenuItem;
        private System.Windows.Forms.ToolStripSeparator propertiesToolStripMenuSeparator;
        private System.Windows.Forms.ToolStripMenuItem propertiesToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem playToolStripMenuItem1;
        private System.Windows.Forms.ToolStripMenuItem enqueueToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem editDetailsToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem ratingToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem showInPlaylistToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem openContainingFolderToolStripMenuItem1;
        private System.Windows.Forms.ToolStripSeparator openContainingFolderToolStripMenuSeparator;
        private System.Windows.Forms.ToolStripMenuItem copyTagToolStripMenuItem1;
        private System.Windows.Forms.ToolStripMenuItem pasteTagToolStripMenuItem1;
        private System.Windows.Forms.ToolStripSeparator pasteTagToolStripSeparator;
        private System.Windows.Forms.ToolStripMenuItem copyToLibraryToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem copyToFolderToolStripMenuItem1;
        private System.Windows.Forms.ToolStripMenuItem moveToFolderToolStripMenuItem1;
        private System.Windows.Forms.ToolStripSeparator moveToFolderToolStripMenuSeparator1;
        private System.Windows.Forms.ToolStripMenuItem removeAnyDeadTracksToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem removeToolStripMenuItem1;
        private System.Windows.Forms.ToolStripMenuItem deleteToolStripMenuItem1;
        private System.Windows.Forms.ToolStripSeparator propertiesToolStripMenuSeparator1;
        private System.Windows.Forms.ToolStripMenuItem propertiesToolStripMenuItem1;
        private System.Windows.Forms.ContextMenuStrip mnuNowPlayingPopup;
        private System.Windows.Forms.ContextMenuStrip mnuLibraryPopup;
        private System.Windows.Forms.Panel pnlToolbar;
        private System.Windows.Forms.Button btnPrevTrack;
        private System.Windows.Forms.Button btnPlay;
        private System.Windows.Forms.Button btnNextTrack;
        private System.Windows.Forms.TrackBar tbarPosition;
        private MyMediaPlayer.Net.ctlVideoPlayer ctlVideoPlayer1;
        private NETXP.Controls.Docking.TabControl tabsViews;
        private NETXP.Controls.Docking.TabPage tabNowPlaying;
        private NETXP.Controls.Docking.TabPage tabLibrary;
        private System.Windows.Forms.ListView lstNowPlaying;
        private System.Windows.Forms.ColumnHeader colNowPlayingTitle;
        private System.Windows.Forms.ColumnHeader colNowPlayingArtist;
        private System.Windows.Forms.ColumnHeader colNowPlayingTime;
        private System.Windows.Forms.ColumnHeader colNowPlayingAlbum;
        private System.Windows.Forms.ColumnHeader colNowPlayingFilename;
        private System.Windows.Forms.FlowLayoutPanel fpnlAlbumView;
        private MyMediaPlayer.Net.ctlCoverView ctlCoverView;
        private MyMediaPlayer.Net.ctlArtistsView ctlArtistsView;
        private MyMediaPlayer.Net.ctlVideoDetailsView ctlVideoDetailsView1;
        private MyMediaPlayer.Net.ctlImgDetailsView ctlImgDetailsView;
        private MyMediaPlayer.Net.ctlImgFilmstripView ctlImgFilmstripView;
        private MyMediaPlayer.Net.ctlImgThumbnailView ctlImgThumbnailView;
        private System.Windows.Forms.TextBox txtLibrarySearch;
        private System.Windows.Forms.ListView lstLibrary;
        private System.Windows.Forms.ColumnHeader colLibraryTitle;
        private System.Windows.Forms.ColumnHeader colLibraryTime;
        private System.Windows.Forms.ColumnHeader colLibraryArtist;
        private System.Windows.Forms.ColumnHeader colLibraryAlbum;
        private System.Windows.Forms.ColumnHeader colLibraryYear;
        private System.Windows.Forms.ColumnHeader colLibraryRating;
        private System.Windows.Forms.ColumnHeader colLibraryTrack;
        private System.Windows.Forms.ColumnHeader colLibraryTracks;
        private System.Windows.Forms.ColumnHeader colLibraryDisc;
        private System.Windows.Forms.ColumnHeader colLibraryDiscs;
        private System.Windows.Forms.ColumnHeader colLibraryFilename;
        private System.Windows.Forms.ProgressBar prgAddFilesToLibrary;
        private System.Windows.Forms.Timer tmrPlayback;
        private System.ComponentModel.BackgroundWorker wrkAddFilesToLibrary;
        private System.Windows.Forms.FolderBrowserDialog dlgCopyToFolder;
        private System.Windows.Forms.OpenFileDialog dlgPlayFile;
        private System.Windows.Forms.FolderBrowserDialog dlgPlayFolder;
    }
}
