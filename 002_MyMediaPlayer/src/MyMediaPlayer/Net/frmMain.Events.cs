/*
 * Handles the main form's events for the Now Playing list and album view, the virtual library
 * list, the playback timer, the position slider, and the cover and artist views. Now Playing rows
 * keep the file path in subitem 4 and library rows keep it in subitem 10; most menu commands
 * collect those paths and pass them to copy, move or properties forms. The library list is
 * virtual: GetTracksFiltered fetches its rows by 1-based position under the search box text,
 * lstLibraryCache keeps a block of built rows, and three index fields track the selection, with -1
 * meaning none. A right mouse press sets bShowFileContext, which both popup Opening handlers read
 * to show or hide the commands that need a clicked item. The playback timer moves the slider, and
 * when an audio track reaches the end it may submit a scrobble and then starts the next or a
 * random track.
 */
using System;
using System.Collections.Generic;

using System.Diagnostics;
using System.Threading;
using System.IO;
using System.IO.Compression;
using System.Net.Sockets;

using System.Security.Cryptography;
using System.Security.Permissions;

using System.ComponentModel;
using System.Drawing;
using System.Drawing.Text;
using System.Windows.Forms;

using System.Xml.Linq;
using System.Xml.XPath;
using System.Xml.Schema;
using System.Xml.Serialization;

using System.Linq;
using System.Data;
using System.Data.Linq;
using System.Data.Sql;
using System.Data.SqlClient;
using System.Data.Linq.SqlClient;
using System.Data.SqlTypes;

using System.Web;
using System.Web.Configuration;

using NETXP.Controls.Docking;


using Un4seen.Bass;

using MyUtils;
using MyMediaPlayer.Net.Databases;

namespace MyMediaPlayer.Net
{
	/// <summary>The application's main form</summary>
	public partial class frmMain : System.Windows.Forms.Form
	{
		// list events
		#region "List Events"
		private void lstNowPlaying_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			// Enter reuses the double-click handler, so playing from the keyboard and from the
			// mouse follow one path. Left and Right act only with Ctrl held; without Ctrl the key
			// is left to the list's normal navigation, because e.Handled is never set.
			switch (e.KeyCode)
			{
				case Keys.Return:
					// The list itself is passed as sender, so the double-click handler sees the
					// same arguments it would get from a real double click.
					this.lstNowPlaying_DoubleClick(this.lstNowPlaying, EventArgs.Empty);
					break;
				case Keys.Left:
					// play previous track
					if (e.Control == true)
						this.PlayPrevTrack();
					break;
				case Keys.Up :
					break;
				case Keys.Right :
					// play next track
					if (e.Control == true)
						this.PlayNextTrack();
					break;
				case Keys.Delete :
					// remove
					this.mnuMainRemove_Click(this.lstNowPlaying, EventArgs.Empty);
					break;
				case Keys.A :
					if (e.Control == true)
						this.mnuMainSelectAll_Click(null, e);
					break;
			}
		}
		/// <summary>
		/// Only a right press changes bShowFileContext. It becomes true when the press lands on a
		/// row and false on empty space. A left press leaves the flag as it was.
		/// </summary>
		private void lstNowPlaying_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			if (e.Button == System.Windows.Forms.MouseButtons.Right)
			{
				if (this.lstNowPlaying.GetItemAt(e.X, e.Y) != null)
					this.bShowFileContext = true;
				else
					this.bShowFileContext = false;
			}
		}
		/// <summary>
		/// The flag set by the last right press decides the layout. Play, Stop, Find, Add, Clear
		/// and Properties are shown in both cases, because they do not need a clicked row. Folder,
		/// copy, move, remove and delete need a row, so they are hidden when the press hit empty
		/// space.
		/// </summary>
		private void mnuNowPlayingPopup_Opening(object sender, System.ComponentModel.CancelEventArgs e)
		{
			if (this.bShowFileContext == true)
			{
				this.playToolStripMenuItem.Visible = true;
				this.stopToolStripMenuItem.Visible = true;
				this.findSongToolStripMenuItem.Visible = true;
				this.openContainingFolderToolStripMenuItem.Visible = true;
				this.copyToFolderToolStripMenuItem.Visible = true;
				this.moveToFolderToolStripMenuItem.Visible = true;
				this.moveToFolderToolStripSeparator.Visible = true;
				this.addFileToolStripMenuItem.Visible = true;
				this.addFilesFromFolderToolStripMenuItem.Visible = true;
				this.removeToolStripMenuItem.Visible = true;
				this.deleteToolStripMenuItem.Visible = true;
				this.clearToolStripMenuItem.Visible = true;
				this.propertiesToolStripMenuSeparator.Visible = true;
				this.propertiesToolStripMenuItem.Visible = true;
			}
			else
			{
				this.playToolStripMenuItem.Visible = true;
				this.stopToolStripMenuItem.Visible = true;
				this.findSongToolStripMenuItem.Visible = true;
				this.openContainingFolderToolStripMenuItem.Visible = false;
				this.copyToFolderToolStripMenuItem.Visible = false;
				this.moveToFolderToolStripMenuItem.Visible = false;
				this.moveToFolderToolStripSeparator.Visible = false;
				this.addFileToolStripMenuItem.Visible = true;
				this.addFilesFromFolderToolStripMenuItem.Visible = true;
				this.removeToolStripMenuItem.Visible = false;
				this.deleteToolStripMenuItem.Visible = false;
				this.clearToolStripMenuItem.Visible = true;
				this.propertiesToolStripMenuSeparator.Visible = true;
				this.propertiesToolStripMenuItem.Visible = true;
			}
		}
		private void playToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// The main-menu handlers are called with a null sender, so the popup and the main menu
			// share one implementation.
			this.mnuMainPlay_Click(null, EventArgs.Empty);
		}
		private void stopToolStripMenuItem_Click(object sender, EventArgs e)
		{
			this.mnuMainStop_Click(null, EventArgs.Empty);
		}
		private void findSongToolStripMenuItem_Click(object sender, EventArgs e)
		{
			string sFilter;
			
			if (this.tabNowPlaying.Control == this.lstNowPlaying)
			{
				if (this.frmFindSong.ShowDialog() == DialogResult.OK)
				{
					// The dialog's text is wrapped in asterisks before it is passed to the Match
					// extension. For example, a filter of love becomes *love*.
					sFilter = string.Format("*{0}*", this.frmFindSong.Filter);
					
					// Every row is visited, so rows whose title (column 0) does not match are
					// deselected. After the search, only the matching rows are selected.
					foreach (ListViewItem lviItem in this.lstNowPlaying.Items)
					{
						if (lviItem.SubItems[0].Text.Match(sFilter, true) == true)
						{
							lviItem.Selected = true;
							lviItem.EnsureVisible();
						}
						else
						{
							lviItem.Selected = false;
						}
					}
				}
			}
			else if (this.tabNowPlaying.Control == this.fpnlAlbumView)
			{
				if (this.frmFindSong.ShowDialog() == DialogResult.OK)
				{
					sFilter = string.Format("*{0}*", this.frmFindSong.Filter);
					
					// Every control in the album panel is read as a ctlAlbumItem, so the panel
					// must hold only album items or the foreach cast throws. The album holding a
					// match is selected, so the last album with a match ends up holding the
					// selection.
					foreach (ctlAlbumItem ctlAlbumItemTemp in this.fpnlAlbumView.Controls)
					{
						foreach (ListViewItem lviItem in ctlAlbumItemTemp.Tracks)
						{
							if (lviItem.SubItems[0].Text.Match(sFilter, true) == true)
							{
								lviItem.Selected = true;
								lviItem.EnsureVisible();
								ctlAlbumItemTemp.Select();
							}
							else
							{
								lviItem.Selected = false;
							}
						}
					}
				}
			}
		}
		private void openContainingFolderToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// An empty string means no file was found. The check at the end of the method relies
			// on this value to skip opening a folder.
			string sFilename = string.Empty;
			
			if (this.tabNowPlaying.Control == this.lstNowPlaying)
			{
				if (this.lstNowPlaying.FocusedItem != null)
					sFilename = this.lstNowPlaying.FocusedItem.SubItems[4].Text;
			}
			else if (this.tabNowPlaying.Control == this.fpnlAlbumView)
			{
				ctlAlbumItem ctlAlbumItemFocused = null;
				
				// Finds the first album whose track list has focus, has a focused row and has at
				// least one selected track. The same search appears in the copy, move and
				// properties handlers, and each takes only the first album that meets all three
				// tests.
				for (int ictlAlbumItem = 0; ictlAlbumItem < this.fpnlAlbumView.Controls.Count; ictlAlbumItem++)
				{
					ctlAlbumItem ctlAlbumItemTemp = (ctlAlbumItem)this.fpnlAlbumView.Controls[ictlAlbumItem];
		
					if ((ctlAlbumItemTemp.IsTracksFocused == true) && (ctlAlbumItemTemp.FocusedItem != null) && (ctlAlbumItemTemp.SelectedTracks.Count > 0))
					{
						ctlAlbumItemFocused = ctlAlbumItemTemp;
						break;
					}
				}
				
				if (ctlAlbumItemFocused != null)
				{
					if (ctlAlbumItemFocused.FocusedItem != null)
						sFilename = ctlAlbumItemFocused.FocusedItem.SubItems[4].Text;
				}
			}
			
			if (sFilename != string.Empty)
			{
				try
				{
					// open the folder
					string sFolder = System.IO.Path.GetDirectoryName(sFilename);
					System.Diagnostics.Process.Start(sFolder);
				}
				catch (System.ComponentModel.Win32Exception) {}
			}
		}
		private void copyToFolderToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// The folder dialog is shown before the handler checks for a selection, so the user
			// can pick a folder even when there is nothing to copy.
			if (this.dlgCopyToFolder.ShowDialog() == DialogResult.OK)
			{
				List<string> slistFilenames;
				frmCopyFiles frmCopyFilesTemp;
	
				if (this.tabNowPlaying.Control == this.lstNowPlaying)
				{
					if (this.lstNowPlaying.SelectedItems.Count > 0)
					{
						slistFilenames = new List<string>();
						
						foreach (ListViewItem lviItem in this.lstNowPlaying.SelectedItems)
						{
							slistFilenames.Add(lviItem.SubItems[4].Text);
						}
						
						// The form is shown modelessly and gets its own list, so this handler
						// returns at once while the copy runs in that form.
						frmCopyFilesTemp = new frmCopyFiles(slistFilenames, this.dlgCopyToFolder.SelectedPath);
						frmCopyFilesTemp.Show();
					}
				}
				else if (tabNowPlaying.Control == fpnlAlbumView)
				{
					ctlAlbumItem ctlAlbumItemFocused = null;
				
					for (int ictlAlbumItem = 0; ictlAlbumItem < this.fpnlAlbumView.Controls.Count; ictlAlbumItem++)
					{
						ctlAlbumItem ctlAlbumItemTemp = (ctlAlbumItem)this.fpnlAlbumView.Controls[ictlAlbumItem];
			
						if ((ctlAlbumItemTemp.IsTracksFocused == true) && (ctlAlbumItemTemp.FocusedItem != null) && (ctlAlbumItemTemp.SelectedTracks.Count > 0))
						{
							ctlAlbumItemFocused = ctlAlbumItemTemp;
							break;
						}
					}
					
					if (ctlAlbumItemFocused != null)
					{
						if (ctlAlbumItemFocused.SelectedTracks.Count > 0)
						{
							slistFilenames = new List<string>();
							
							foreach (ListViewItem lviItem in ctlAlbumItemFocused.SelectedTracks)
							{
								slistFilenames.Add(lviItem.SubItems[4].Text);
							}
							
							frmCopyFilesTemp = new frmCopyFiles(slistFilenames, this.dlgCopyToFolder.SelectedPath);
							frmCopyFilesTemp.Show();
						}
					}
				}
			}
		}
		private void moveToFolderToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// This uses the same folder dialog as the copy command, so the last folder picked for
			// either command is shared by both.
			if (this.dlgCopyToFolder.ShowDialog() == DialogResult.OK)
			{
				List<string> slistFilenames;
				frmMoveFiles frmMoveFilesTemp;
				
				if (this.tabNowPlaying.Control == this.lstNowPlaying)
				{
					if (this.lstNowPlaying.SelectedItems.Count > 0)
					{
						slistFilenames = new List<string>();
						
						foreach (ListViewItem lviItem in this.lstNowPlaying.SelectedItems)
						{
							slistFilenames.Add(lviItem.SubItems[4].Text);
						}
						
						frmMoveFilesTemp = new frmMoveFiles(slistFilenames, this.dlgCopyToFolder.SelectedPath);
						frmMoveFilesTemp.Show();
					}
				}
				else if (tabNowPlaying.Control == fpnlAlbumView)
				{
					ctlAlbumItem ctlAlbumItemFocused = null;
				
					for (int ictlAlbumItem = 0; ictlAlbumItem < this.fpnlAlbumView.Controls.Count; ictlAlbumItem++)
					{
						ctlAlbumItem ctlAlbumItemTemp = (ctlAlbumItem)this.fpnlAlbumView.Controls[ictlAlbumItem];
			
						if ((ctlAlbumItemTemp.IsTracksFocused == true) && (ctlAlbumItemTemp.FocusedItem != null) && (ctlAlbumItemTemp.SelectedTracks.Count > 0))
						{
							ctlAlbumItemFocused = ctlAlbumItemTemp;
							break;
						}
					}
					
					if (ctlAlbumItemFocused != null)
					{
						if (ctlAlbumItemFocused.SelectedTracks.Count > 0)
						{
							slistFilenames = new List<string>();
							
							foreach (ListViewItem lviItem in ctlAlbumItemFocused.SelectedTracks)
							{
								slistFilenames.Add(lviItem.SubItems[4].Text);
							}
							
							frmMoveFilesTemp = new frmMoveFiles(slistFilenames, this.dlgCopyToFolder.SelectedPath);
							frmMoveFilesTemp.Show();
						}
					}
				}
			}
		}
		private void addFileToolStripMenuItem_Click(object sender, EventArgs e)
		{
			this.mnuMainPlayFile_Click(null, EventArgs.Empty);
		}
		private void addFilesFromFolderToolStripMenuItem_Click(object sender, EventArgs e)
		{
			this.mnuMainPlayFolder_Click(null, EventArgs.Empty);
		}
		private void removeToolStripMenuItem_Click(object sender, EventArgs e)
		{
			this.mnuMainRemove_Click(null, EventArgs.Empty);
		}
		private void deleteToolStripMenuItem_Click(object sender, EventArgs e)
		{
			this.mnuMainDelete_Click(null, EventArgs.Empty);
		}
		private void clearToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// Clears all four views together, so none of them keeps rows that the other views no
			// longer have.
			this.lstNowPlaying.Items.Clear();
			this.fpnlAlbumView.Controls.Clear();
			this.ctlCoverView.Clear();
			this.ctlArtistsView.Items.Clear();

			// -1 marks that nothing is playing in these views. Other handlers, such as the
			// scrobble check in the timer, test for an index of zero or more before they use it as
			// a row index.
			this.iCurrentNowPlayingIndexPlaying = -1;
			this.iCurrentAlbumViewControlIndexPlaying = -1;
		}
		private void propertiesToolStripMenuItem_Click(object sender, EventArgs e)
		{
			frmAudioProperties frmAudioPropertiesTemp;
			List<string> slistFilenames;
			
			// The number of selected rows picks the form. One row opens the single-file properties
			// form, several rows open the group form, and no selection opens the group form with
			// every row in the list.
			if (this.tabNowPlaying.Control == this.lstNowPlaying)
			{
				if (this.lstNowPlaying.SelectedItems.Count == 1)
				{
					frmAudioPropertiesTemp = new frmAudioProperties(this.lstNowPlaying.SelectedItems[0].SubItems[4].Text);
					frmAudioPropertiesTemp.Show();
				}
				else if (this.lstNowPlaying.SelectedItems.Count > 1)
				{
					slistFilenames = new List<string>();
					
					foreach (ListViewItem lviItem in this.lstNowPlaying.SelectedItems)
					{
						slistFilenames.Add(lviItem.SubItems[4].Text);
					}
					
					frmGroupAudioProperties frmGroupAudioPropertiesTemp = new frmGroupAudioProperties(slistFilenames);
					frmGroupAudioPropertiesTemp.Show();
				}
				else if (this.lstNowPlaying.SelectedItems.Count == 0)
				{
					// With no selection and an empty list, no form is opened.
					if (this.lstNowPlaying.Items.Count > 0)
					{
						slistFilenames = new List<string>();
						
						foreach (ListViewItem lviItem in this.lstNowPlaying.Items)
						{
							slistFilenames.Add(lviItem.SubItems[4].Text);
						}
						
						frmGroupAudioProperties frmGroupAudioPropertiesTemp = new frmGroupAudioProperties(slistFilenames);
						frmGroupAudioPropertiesTemp.Show();
					}
				}
			}
			else if (this.tabNowPlaying.Control == this.fpnlAlbumView)
			{
				ctlAlbumItem ctlAlbumItemFocused = null;
				
				for (int ictlAlbumItem = 0; ictlAlbumItem < this.fpnlAlbumView.Controls.Count; ictlAlbumItem++)
				{
					ctlAlbumItem ctlAlbumItemTemp = (ctlAlbumItem)this.fpnlAlbumView.Controls[ictlAlbumItem];
		
					if ((ctlAlbumItemTemp.IsTracksFocused == true) && (ctlAlbumItemTemp.FocusedItem != null) && (ctlAlbumItemTemp.SelectedTracks.Count > 0))
					{
						ctlAlbumItemFocused = ctlAlbumItemTemp;
						break;
					}
				}
				
				if (ctlAlbumItemFocused != null)
				{
					if (ctlAlbumItemFocused.SelectedTracks.Count == 1)
					{
						frmAudioPropertiesTemp = new frmAudioProperties(ctlAlbumItemFocused.SelectedTracks[0].SubItems[4].Text);
						frmAudioPropertiesTemp.Show();
					}
					else if (ctlAlbumItemFocused.SelectedTracks.Count > 1)
					{
						slistFilenames = new List<string>();
						
						foreach (ListViewItem lviItem in ctlAlbumItemFocused.SelectedTracks)
						{
							slistFilenames.Add(lviItem.SubItems[4].Text);
						}
						
						frmGroupAudioProperties frmGroupAudioPropertiesTemp = new frmGroupAudioProperties(slistFilenames);
						frmGroupAudioPropertiesTemp.Show();
					}
				}
				else
				{
					if (fpnlAlbumView.Controls.Count > 0)
					{
						slistFilenames = new List<string>();
						
						foreach (ctlAlbumItem ctlTemp in this.fpnlAlbumView.Controls)
						{
							foreach (ListViewItem lviItem in ctlTemp.Tracks)
							{
								slistFilenames.Add(lviItem.SubItems[4].Text);
							}
						}
						
						frmGroupAudioProperties frmGroupAudioPropertiesTemp = new frmGroupAudioProperties(slistFilenames);
						frmGroupAudioPropertiesTemp.Show();
					}
				}
			}
		}
		#endregion
		
		// library events
		#region "Library Events"
		private void lstLibrary_RetrieveVirtualItem(object sender,  System.Windows.Forms.RetrieveVirtualItemEventArgs e)
		{
			// The cache covers rows iFirstLibraryCacheIndex up to iFirstLibraryCacheIndex + length
			// - 1. For example, with a start of 20 and a length of 11, rows 20 to 30 hit, and row
			// 25 is read from slot 5.
			if (this.lstLibraryCache != null && e.ItemIndex >= this.iFirstLibraryCacheIndex && e.ItemIndex < this.iFirstLibraryCacheIndex + this.lstLibraryCache.Length)
			{
	    		//A cache hit, so get the ListViewItem from the cache instead of making a new one.
				e.Item = this.lstLibraryCache[e.ItemIndex - iFirstLibraryCacheIndex];
	    	}
			else
			{
				// On a cache miss, one row is fetched by asking for the same 1-based position as
				// both the first and the last row. Row 42 becomes GetTracksFiltered(43, 43,
				// search).
				TrackDataClassesDataContext dbTrackable = new TrackDataClassesDataContext();
		    	ISingleResult<GetTracksFilteredResult> qTemp = dbTrackable.GetTracksFiltered(e.ItemIndex + 1, e.ItemIndex + 1, this.txtLibrarySearch.Text);
		    	
				ListViewItem lviItem;
		    	
				foreach (GetTracksFilteredResult rTemp in qTemp)
				{
		    		lviItem = new ListViewItem();
				   	// The column order must stay the same as in the cache builder below. Title is
				   	// column 0 and the file path ends up at column 10, which the double-click
				   	// handler reads.
				   	lviItem.Text = rTemp.Title;
				   	
				   	// A track with no stored duration shows Unknown instead of a formatted time.
				   	if (rTemp.Duration.HasValue == false)
				   		lviItem.SubItems.Add("Unknown");
				  	else
				  		lviItem.SubItems.Add(Convert.ToInt32(rTemp.Duration).GetSmallTimeFormat());
				  	
				   	lviItem.SubItems.Add(rTemp.Artist);
				   	lviItem.SubItems.Add(rTemp.Album);
				   	lviItem.SubItems.Add(rTemp.Year.ToString());
				   	lviItem.SubItems.Add((Convert.ToInt32(rTemp.Rating)).ConvertRatingToString());
				   	lviItem.SubItems.Add(rTemp.TrackNum.ToString());
					lviItem.SubItems.Add(rTemp.NumTracks.ToString());
					lviItem.SubItems.Add(rTemp.DiscNum.ToString());
					lviItem.SubItems.Add(rTemp.NumDiscs.ToString());
				   	lviItem.SubItems.Add(rTemp.Filename);
				   	
					// the ListViewItem was created, give it to the ListView so it can be shown
				   	e.Item = lviItem;
		    	}
	    	}
		}
		private void lstLibrary_CacheVirtualItems(object sender,  System.Windows.Forms.CacheVirtualItemsEventArgs e)
		{
			// The start index is stored before the array is filled. This keeps the offset used by
			// the retrieve handler in step with the new cache contents.
			iFirstLibraryCacheIndex = e.StartIndex;
			int iIndex = 0;
			
			// The range is inclusive at both ends. For example, StartIndex 20 and EndIndex 30 need
			// 11 slots, and the query asks for rows 21 to 31.
			this.lstLibraryCache = new ListViewItem[(e.EndIndex - e.StartIndex) + 1];
		    
			TrackDataClassesDataContext dbTrackable = new TrackDataClassesDataContext();
		    ISingleResult<GetTracksFilteredResult> qTemp = dbTrackable.GetTracksFiltered(e.StartIndex + 1, e.EndIndex + 1, txtLibrarySearch.Text);
		    
			ListViewItem lviItemTemp;

		    foreach (GetTracksFilteredResult rTemp in qTemp)
			{
		    	lviItemTemp = new ListViewItem();
				lviItemTemp.Text = rTemp.Title;
				
				if (rTemp.Duration.HasValue == false)
					lviItemTemp.SubItems.Add("Unknown");
				else
					lviItemTemp.SubItems.Add(Convert.ToInt32(rTemp.Duration).GetSmallTimeFormat());
				
				lviItemTemp.SubItems.Add(rTemp.Artist);
				lviItemTemp.SubItems.Add(rTemp.Album);
				lviItemTemp.SubItems.Add(rTemp.Year.ToString());
			   	lviItemTemp.SubItems.Add((Convert.ToInt32(rTemp.Rating)).ConvertRatingToString());
			   	lviItemTemp.SubItems.Add(rTemp.TrackNum.ToString());
				lviItemTemp.SubItems.Add(rTemp.NumTracks.ToString());
				lviItemTemp.SubItems.Add(rTemp.DiscNum.ToString());
				lviItemTemp.SubItems.Add(rTemp.NumDiscs.ToString());
				lviItemTemp.SubItems.Add(rTemp.Filename);
				
				// Rows are stored in the order the query returns them, so slot n must hold list
				// row StartIndex + n. That depends on the query returning the rows in list order.
				this.lstLibraryCache[iIndex++] = lviItemTemp;
		    }
		}
		private void lstLibrary_VirtualItemsSelectionRangeChanged(Object sender, ListViewVirtualItemsSelectionRangeChangedEventArgs e)
		{
			// A range selection records both ends. A range deselection clears the range and also
			// the single-row index, so the menu commands then find no selection.
			if (e.IsSelected == true)
			{
				iLibrarySelectionStartIndex = e.StartIndex;
				iLibrarySelectionEndIndex = e.EndIndex;
			}
			else
			{
				iLibrarySelectionStartIndex = -1;
				iLibrarySelectionEndIndex = -1;
				
				iLibraryLastSelectedIndex = -1;
			}
			UpdateLibrarySelectionRange();
		}
		private void lstLibrary_ItemSelectionChanged(Object sender, ListViewItemSelectionChangedEventArgs e)
		{
			// Only a newly selected row is recorded. A deselected row leaves the last index
			// unchanged.
			if (e.IsSelected == true)
				iLibraryLastSelectedIndex = e.ItemIndex;
			UpdateLibrarySelectionRange();
		}
		private void lstLibrary_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			switch (e.KeyCode)
			{
				case Keys.A :
					if (e.Control == true)
						this.mnuMainSelectAll_Click(null, e);
					break;
			}
		}
		private void lstLibrary_DoubleClick(object sender, EventArgs e)
		{
			if (this.lstLibrary.FocusedItem != null)
			{
				// Column 10 holds the file path, as both row builders add Filename last.
				string sFilename = this.lstLibrary.FocusedItem.SubItems[10].Text;
				
				this.PlayFile(sFilename);
			}
		}
		private void lstLibrary_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			if (e.Button == System.Windows.Forms.MouseButtons.Right)
			{
				// The library list shares bShowFileContext with the Now Playing list, so whichever
				// list got the last right press decides the popup layout.
				if (this.lstLibrary.GetItemAt(e.X, e.Y) != null)
					this.bShowFileContext = true;
				else
					this.bShowFileContext = false;
			}
		}
		private void txtLibrarySearch_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			switch (e.KeyCode)
			{
				case Keys.Return:
					// the cached rows belong to the previous search
					this.lstLibraryCache = null;
					TrackDataClassesDataContext dbTrackable = new TrackDataClassesDataContext();
					// The count uses the same search text as the row queries, so the list's size
					// and its 1-based row numbers refer to the same filtered set.
					GetTotalTracksFilteredResult qCount = dbTrackable.GetTotalTracksFiltered(txtLibrarySearch.Text).SingleOrDefault();
					this.lstLibrary.VirtualListSize = Convert.ToInt32(qCount.TotalTracks);
					// a list of the same size is not redrawn by itself
					this.lstLibrary.Invalidate();
					
					break;
			}
		}
		private void mnuLibraryPopup_Opening(object sender, System.ComponentModel.CancelEventArgs e)
		{
			// With no clicked row, only Remove Dead Tracks and Properties stay visible, since
			// neither of them needs a particular row.
			if (this.bShowFileContext == true)
			{
				this.playToolStripMenuItem1.Visible = true;
				this.enqueueToolStripMenuItem.Visible = true;
				this.editDetailsToolStripMenuItem.Visible = true;
				this.ratingToolStripMenuItem.Visible = true;
				this.showInPlaylistToolStripMenuItem.Visible = true;
				this.openContainingFolderToolStripMenuItem1.Visible = true;
				this.openContainingFolderToolStripMenuSeparator.Visible = true;
				this.copyTagToolStripMenuItem1.Visible = true;
				this.pasteTagToolStripMenuItem1.Visible = true;
				this.pasteTagToolStripSeparator.Visible = true;
				this.copyToLibraryToolStripMenuItem.Visible = true;
				this.copyToFolderToolStripMenuItem1.Visible = true;
				this.moveToFolderToolStripMenuItem1.Visible = true;
				this.moveToFolderToolStripMenuSeparator1.Visible = true;
				this.removeAnyDeadTracksToolStripMenuItem.Visible = true;
				this.removeToolStripMenuItem1.Visible = true;
				this.deleteToolStripMenuItem1.Visible = true;
				this.propertiesToolStripMenuItem1.Visible = true;
				this.propertiesToolStripMenuSeparator1.Visible = true;
			}
			else
			{
				this.playToolStripMenuItem1.Visible = false;
				this.enqueueToolStripMenuItem.Visible = false;
				this.editDetailsToolStripMenuItem.Visible = false;
				this.ratingToolStripMenuItem.Visible = false;
				this.showInPlaylistToolStripMenuItem.Visible = false;
				this.openContainingFolderToolStripMenuItem1.Visible = false;
				this.openContainingFolderToolStripMenuSeparator.Visible = false;
				this.copyTagToolStripMenuItem1.Visible = false;
				this.pasteTagToolStripMenuItem1.Visible = false;
				this.pasteTagToolStripSeparator.Visible = false;
				this.copyToLibraryToolStripMenuItem.Visible = false;
				this.copyToFolderToolStripMenuItem1.Visible = false;
				this.moveToFolderToolStripMenuItem1.Visible = false;
				this.moveToFolderToolStripMenuSeparator1.Visible = false;
				this.removeAnyDeadTracksToolStripMenuItem.Visible = true;
				this.removeToolStripMenuItem1.Visible = false;
				this.deleteToolStripMenuItem1.Visible = false;
				this.propertiesToolStripMenuItem1.Visible = true;
				this.propertiesToolStripMenuSeparator1.Visible = true;
			}
		}
		private void playToolStripMenuItem1_Click(object sender, EventArgs e)
		{
			// A recorded range takes priority over the last single selection. When neither is set,
			// the command does nothing.
			if ((iLibrarySelectionStartIndex >= 0 && iLibrarySelectionEndIndex >= 0) || (iLibraryLastSelectedIndex >= 0))
			{
				// The Now Playing count is taken before anything is added, so it becomes the index
				// of the first appended track. For example, with 7 rows already present and 3
				// added, the added rows are 7, 8 and 9, and row 7 is played.
				int nowPlayingCount = lstNowPlaying.Items.Count;
				// The row that was playing is deselected while its index is still current, because
				// the index is overwritten a few lines below.
				DeselectTrack(this.iCurrentNowPlayingIndexPlaying);

				int startIndex = iLibraryLastSelectedIndex;
				int endIndex = iLibraryLastSelectedIndex;
				
				if (iLibrarySelectionStartIndex >= 0 && iLibrarySelectionEndIndex >= 0)
				{
					startIndex = iLibrarySelectionStartIndex;
					// The 1-based call asks for exactly the selected rows, numbered as the list
					// shows them under the search text. Example: rows 5..7 become
					// GetTracksFiltered(6, 8, search).
					endIndex = iLibrarySelectionEndIndex;
				}

				TrackDataClassesDataContext dbTemp = new TrackDataClassesDataContext();
				ISingleResult<GetTracksFilteredResult> trackables = dbTemp.GetTracksFiltered(
					startIndex + 1,
					endIndex + 1,
					this.txtLibrarySearch.Text
				);
				foreach (GetTracksFilteredResult trackable in SelectedLibraryRows(trackables))
					AddFileToNowPlaying(trackable.Filename);

				// Switches to the Now Playing tab so that the appended tracks are in view.
				this.tabsViews.SelectedTab = this.tabNowPlaying;
				iCurrentNowPlayingIndexPlaying = nowPlayingCount;

				// The new current index is used both to read the file path from column 4 and to
				// mark the row as playing.
				PlayFile(lstNowPlaying.Items[iCurrentNowPlayingIndexPlaying].SubItems[4].Text);
				SelectTrack(iCurrentNowPlayingIndexPlaying);
			}
		}
		private void enqueueToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// The range and index rules are the same as for Play. Tracks are appended without
			// changing what is playing.
			if ((iLibrarySelectionStartIndex >= 0 && iLibrarySelectionEndIndex >= 0) || (iLibraryLastSelectedIndex >= 0))
			{
				int startIndex = iLibraryLastSelectedIndex;
				int endIndex = iLibraryLastSelectedIndex;
				
				if (iLibrarySelectionStartIndex >= 0 && iLibrarySelectionEndIndex >= 0)
				{
					startIndex = iLibrarySelectionStartIndex;
					endIndex = iLibrarySelectionEndIndex;
				}

				TrackDataClassesDataContext dbTemp = new TrackDataClassesDataContext();
				ISingleResult<GetTracksFilteredResult> trackables = dbTemp.GetTracksFiltered(
					startIndex + 1,
					endIndex + 1,
					this.txtLibrarySearch.Text
				);
				foreach (GetTracksFilteredResult trackable in SelectedLibraryRows(trackables))
				    AddFileToNowPlaying(trackable.Filename);

				this.tabsViews.SelectedTab = this.tabNowPlaying;
			}
		}
		private void copyToFolderToolStripMenuItem1_Click(object sender, EventArgs e)
		{
			// Works like the Now Playing copy command, but the file paths come from the library
			// query for the selected rows instead of from list columns.
			if (this.dlgCopyToFolder.ShowDialog() == DialogResult.OK)
			{
				if ((iLibrarySelectionStartIndex >= 0 && iLibrarySelectionEndIndex >= 0) || (iLibraryLastSelectedIndex >= 0))
				{
					int startIndex = iLibraryLastSelectedIndex;
					int endIndex = iLibraryLastSelectedIndex;	
					
					if (iLibrarySelectionStartIndex >= 0 && iLibrarySelectionEndIndex >= 0)
					{
						startIndex = iLibrarySelectionStartIndex;
						endIndex = iLibrarySelectionEndIndex;
					}
					
					List<string> filenames = new List<string>();
					
					TrackDataClassesDataContext dbTemp = new TrackDataClassesDataContext();
					ISingleResult<GetTracksFilteredResult> trackables = dbTemp.GetTracksFiltered(
						startIndex + 1,
						endIndex + 1,
						this.txtLibrarySearch.Text
					);
					foreach (GetTracksFilteredResult trackable in SelectedLibraryRows(trackables))
					    filenames.Add(trackable.Filename);

					frmCopyFiles frmCopyFilesTemp = new frmCopyFiles(filenames, this.dlgCopyToFolder.SelectedPath);
					frmCopyFilesTemp.Show();
				}
			}
		}
		private void moveToFolderToolStripMenuItem1_Click(object sender, EventArgs e)
		{
			// The move command uses the same selection rules and the same folder dialog as the
			// library copy command. It hands the paths to the move form instead of the copy form.
			if (this.dlgCopyToFolder.ShowDialog() == DialogResult.OK)
			{
				if ((iLibrarySelectionStartIndex >= 0 && iLibrarySelectionEndIndex >= 0) || (iLibraryLastSelectedIndex >= 0))
				{
					int startIndex = iLibraryLastSelectedIndex;
					int endIndex = iLibraryLastSelectedIndex;	
					
					if (iLibrarySelectionStartIndex >= 0 && iLibrarySelectionEndIndex >= 0)
					{
						startIndex = iLibrarySelectionStartIndex;
						endIndex = iLibrarySelectionEndIndex;
					}
					
					List<string> filenames = new List<string>();
					
					TrackDataClassesDataContext dbTemp = new TrackDataClassesDataContext();
					ISingleResult<GetTracksFilteredResult> trackables = dbTemp.GetTracksFiltered(
						startIndex + 1,
						endIndex + 1,
						this.txtLibrarySearch.Text
					);
					foreach (GetTracksFilteredResult trackable in SelectedLibraryRows(trackables))
					    filenames.Add(trackable.Filename);

					frmMoveFiles frmMoveFilesTemp = new frmMoveFiles(filenames, this.dlgCopyToFolder.SelectedPath);
					frmMoveFilesTemp.Show();
				}
			}
		}
		#endregion

		// timer events
		#region "Timer Events"
		private void tmrPlayback_Tick(object sender, System.EventArgs e)
		{
			// Video and audio are read from different sources. In both cases the position is
			// clamped to the slider's range, 0 to Maximum, because setting a TrackBar value
			// outside that range throws.
			if (IsVideoPlaying() == true)
			{
				// video
				int position = this.ctlVideoPlayer1.VideoPosition;
				
				if (position < 0)
					position = 0;
				
				if (position > this.tbarPosition.Maximum)
					position = this.tbarPosition.Maximum;
					
				// The video branch only moves the slider. Reaching the end of a video does not
				// start another track here.
				this.tbarPosition.Value = position;
			}
			else
			{
				// audio
				int position = (int)Math.Ceiling(Bass.BASS_ChannelBytes2Seconds(iCurrentStream, Bass.BASS_ChannelGetPosition(iCurrentStream)));
				
				if (position < 0)
					position = 0;
				
				if (position > this.tbarPosition.Maximum)
					position = this.tbarPosition.Maximum;
					
				this.tbarPosition.Value = position;
				
				// Reaching the slider's maximum is treated as the end of the track.
				if (this.tbarPosition.Value >= this.tbarPosition.Maximum)
				{
					// Scrobbling happens only from the Now Playing list view, because the artist,
					// title, length and album are read from that list's subitems; a track cleared
					// from the list is not submitted. Tracks of 30 seconds or shorter are never
					// submitted.
					if ((this.enableAudioscrobblingToolStripMenuItem.Checked == true) && (this.lastFM != null) &&
						(this.tabNowPlaying.Control == this.lstNowPlaying) && (position > 30) && (this.iCurrentNowPlayingIndexPlaying >= 0))
					{
						// The submitted values are subitem 1, subitem 0, subitem 2 converted back
						// from its short time format, and subitem 3, followed by a final argument
						// of 0.
						this.lastFM.SubmitTrack(this.lstNowPlaying.Items[this.iCurrentNowPlayingIndexPlaying].SubItems[1].Text,
												this.lstNowPlaying.Items[this.iCurrentNowPlayingIndexPlaying].SubItems[0].Text,
						                        (int)this.lstNowPlaying.Items[this.iCurrentNowPlayingIndexPlaying].SubItems[2].Text.GetFromSmallTimeFormat(),
						                        this.lstNowPlaying.Items[this.iCurrentNowPlayingIndexPlaying].SubItems[3].Text, 0);
					}
					
					// The timer is stopped first, so no further tick repeats the end-of-track
					// handling while the next track is being started.
					this.tmrPlayback.Enabled = false;
					this.btnPlay.Image = Image.FromStream(CommonUtils.GetEmbeddedFile("MyMediaPlayer.Net.Resources.play.gif"));
					this.bIsPlaying = false;
					
					// The shuffle menu check decides whether the next track is random or the next
					// in order.
					if (this.mnuMainShuffle.Checked == true)
						this.PlayRandomTrack();
					else
						this.PlayNextTrack();
				}
			}
		}
		#endregion

		// slider events
		#region "Slider Events"
		private void tbarPosition_Scroll(object sender, System.EventArgs e)
		{
			// The slider value is in the same units that the timer writes. For audio it is
			// seconds, converted to a byte offset; for video it is passed to the player as is.
			if (IsVideoPlaying() == true)
			{
				// video
				this.ctlVideoPlayer1.VideoPosition = this.tbarPosition.Value;
			}
			else
			{
				// audio
				Bass.BASS_ChannelSetPosition(iCurrentStream, Bass.BASS_ChannelSeconds2Bytes(iCurrentStream, tbarPosition.Value));
			}
		}
		#endregion

		// cover view events
		#region "Cover View Events"
		private void ctlCoverView_PlayTrack(object sender, PlayTrackEventArgs args)
		{
			// A file that no longer exists is ignored, and the current playing marks are left in
			// place.
			if (File.Exists(args.Filename) == true)
			{
				// The playing mark is cleared in all four views before playback changes, so no
				// view keeps showing the old track as playing.
				this.DeselectTrackInAlbumView(this.iCurrentAlbumViewControlIndexPlaying, this.iCurrentAlbumViewIndexPlaying);
				this.DeselectTrackInCoverArt(0, this.iCurrentCoverArtIndexPlaying);
				this.DeselectTrackInArtistView(0, this.iCurrentArtistViewIndexPlaying);
				this.DeselectTrackInNowPlaying(this.iCurrentNowPlayingIndexPlaying);
				this.PlayFile(args.Filename);
				
				// A negative track index plays the file without marking a row.
				if (args.TrackIndex >= 0)
				{
					// The album-view control index is set to 0, and the cover view's track index
					// is stored before the row is marked.
					this.iCurrentAlbumViewControlIndexPlaying = 0;
					this.iCurrentCoverArtIndexPlaying = args.TrackIndex;
					
					this.SelectTrack(this.iCurrentAlbumViewControlIndexPlaying, this.iCurrentCoverArtIndexPlaying);
				}
			}
		}

		/// <summary>
		/// The cover view's next and previous buttons use the same track order as the main
		/// controls.
		/// </summary>
		private void ctlCoverView_NextTrack(object sender, EventArgs e)
		{
			this.PlayNextTrack();
		}

		private void ctlCoverView_PrevTrack(object sender, EventArgs e)
		{
			this.PlayPrevTrack();
		}
		#endregion

		// artist view events
		#region "Artist View Events"
		private void ctlArtistsView_PlayTrack(object sender, PlayTrackEventArgs args)
		{
			// Works like the cover view handler, but stores the index in the artist view's own
			// field and marks the row in group 0.
			if (File.Exists(args.Filename) == true)
			{
				this.DeselectTrackInAlbumView(this.iCurrentAlbumViewControlIndexPlaying, this.iCurrentAlbumViewIndexPlaying);
				this.DeselectTrackInCoverArt(0, this.iCurrentCoverArtIndexPlaying);
				this.DeselectTrackInArtistView(0, this.iCurrentArtistViewIndexPlaying);
				this.DeselectTrackInNowPlaying(this.iCurrentNowPlayingIndexPlaying);
				this.PlayFile(args.Filename);
				
				if (args.TrackIndex >= 0)
				{
					this.iCurrentArtistViewIndexPlaying = args.TrackIndex;
				
					this.SelectTrack(0, this.iCurrentArtistViewIndexPlaying);
				}
			}
		}
		
		/// <summary>
		/// Uses the same next-track logic as the main controls.
		/// </summary>
		private void ctlArtistsView_NextTrack(object sender, EventArgs e)
		{
			this.PlayNextTrack();
		}
		#endregion
	}
}
