/*
 * Downloads files from URLs to local paths with WebClient, running at most four at once and
 * queuing the rest. Add records each request in the queue table and starts it at once when fewer
 * than four downloads are active. Update fills free slots from the queue, skipping keys already
 * downloading. The completion handler removes nothing: DownloadFinished carries the filename as
 * UserState, and the caller has to Remove that filename and call Update again before the next
 * queued file can start.
 */
using System;
using System.Drawing.Imaging;
using System.Net;
using System.ComponentModel;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;
using System.IO.IsolatedStorage;

namespace MyMediaPlayer.Net
{
    class ImageDownloadManager
    {
        /// <summary>
        /// Keyed by local filename with the URL as value; holds the started downloads, and its
        /// count is what Add and Update compare with four.
        /// </summary>
        private Hashtable lstCurrentlyDownloadingFiles = new Hashtable();
        /// <summary>
        /// Keeps every added file, including ones already started; only Remove takes an entry out.
        /// </summary>
        private Hashtable lstQueuedFiles = new Hashtable();

        private AsyncCompletedEventHandler downloadFinished;
        public event AsyncCompletedEventHandler DownloadFinished 
        { 
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add { downloadFinished += value; } 
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove { downloadFinished -= value; }
        }

        /// <summary>
        /// Hashtable.Add throws ArgumentException when the filename is already present, so one
        /// filename cannot be added twice until Remove clears it.
        /// </summary>
        public void Add(string strURL, string strFilename)
        {
            WebClient wcDownloader = new WebClient();
            wcDownloader.Headers["User-Agent"] = "MyMediaPlayer.Net";

            // Add to download queue
            lstQueuedFiles.Add(strFilename, strURL);

            // Download as long as we have slots
            if (lstCurrentlyDownloadingFiles.Count < 4)
            {
                lstCurrentlyDownloadingFiles.Add(strFilename, strURL);
                wcDownloader.DownloadFileAsync(new Uri(strURL), strFilename, strFilename);
                wcDownloader.DownloadFileCompleted += new AsyncCompletedEventHandler(wcDownloader_DownloadFileCompleted);
            }
        }

        /// <summary>
        /// Walks the queue in table order and starts entries not yet active until four are running.
        /// </summary>
        public void Update()
        {
            if ((lstCurrentlyDownloadingFiles.Count < 4) && (lstQueuedFiles.Count > 0))
            {
                foreach (string key in lstQueuedFiles.Keys)
                {
                    if (lstCurrentlyDownloadingFiles.Count < 4)
                    {
                        string strFilename = key;
                        string strURL = (string)lstQueuedFiles[key];

                        if (!lstCurrentlyDownloadingFiles.ContainsKey(strFilename))
                        {
                            WebClient wcDownloader = new WebClient();
                            wcDownloader.Headers["User-Agent"] = "MyMediaPlayer.Net";

                            // Download
                            lstCurrentlyDownloadingFiles.Add(strFilename, strURL);
                            wcDownloader.DownloadFileAsync(new Uri(strURL), strFilename, strFilename);
                            wcDownloader.DownloadFileCompleted += new AsyncCompletedEventHandler(wcDownloader_DownloadFileCompleted);
                        }
                    }
                    else
                        break;
                }
            }
        }

        public void Remove(string strFilename)
        {
            lstCurrentlyDownloadingFiles.Remove(strFilename);
            lstQueuedFiles.Remove(strFilename);
        }

        /// <summary>
        /// UserState is the filename passed to DownloadFileAsync, so handlers can tell which file
        /// finished.
        /// </summary>
        private void wcDownloader_DownloadFileCompleted(object sender, AsyncCompletedEventArgs e)
        {
            if (downloadFinished != null)
                downloadFinished(this, new AsyncCompletedEventArgs(e.Error, e.Cancelled, e.UserState));
        }
    }
}
