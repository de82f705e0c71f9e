using System.Windows.Forms;
using DirectShowLib;

namespace MyMediaPlayer.Net
{
    /// <summary>
    /// Plays one video file through a DirectShow filter graph. Positions are in seconds here and in
    /// 100 ns units in DirectShow.
    /// </summary>
    public class ctlVideoPlayer : System.Windows.Forms.UserControl
    {
        const long kUnitsPerSec = 10000000L;

        protected IMediaControl mediaControl;
        protected IMediaSeeking mediaSeeking;
        protected bool bIsPlaying;

        public ctlVideoPlayer()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Stops what is playing and plays strFilename from the start. A file DirectShow cannot
        /// render leaves nothing loaded, so IsPlaying stays false and the length is 0.
        /// </summary>
        public void PlayFile(string strFilename)
        {
            Stop();
            mediaControl = null;
            mediaSeeking = null;

            IGraphBuilder graph = new FilterGraph() as IGraphBuilder;
            if (graph.RenderFile(strFilename, null) < 0)
                return;

            mediaControl = graph as IMediaControl;
            mediaSeeking = graph as IMediaSeeking;
            VideoPosition = 0;
            mediaControl.Run();
            bIsPlaying = true;
        }

        /// <summary>
        /// Stops playback and goes back to the start.
        /// </summary>
        public void Stop()
        {
            if (mediaControl == null)
                return;

            mediaControl.Stop();
            VideoPosition = 0;
            bIsPlaying = false;
        }

        /// <summary>
        /// Pauses while playing and plays again while paused or stopped.
        /// </summary>
        public void Pause()
        {
            if (mediaControl == null)
                return;

            if (bIsPlaying)
                mediaControl.Pause();
            else
                mediaControl.Run();
            bIsPlaying = !bIsPlaying;
        }

        public bool IsPlaying
        {
            get
            {
                return bIsPlaying;
            }
        }

        /// <summary>
        /// In whole seconds; 0 with no file loaded.
        /// </summary>
        public int VideoPosition
        {
            get
            {
                if (mediaSeeking == null)
                    return 0;

                long lPosition;
                mediaSeeking.GetCurrentPosition(out lPosition);
                return (int)(lPosition / kUnitsPerSec);
            }
            set
            {
                if (mediaSeeking == null)
                    return;

                mediaSeeking.SetPositions(new DsLong(value * kUnitsPerSec), AMSeekingSeekingFlags.AbsolutePositioning,
                                          null, AMSeekingSeekingFlags.NoPositioning);
            }
        }

        /// <summary>
        /// In whole seconds; 0 with no file loaded.
        /// </summary>
        public int VideoLength
        {
            get
            {
                if (mediaSeeking == null)
                    return 0;

                long lLength;
                mediaSeeking.GetDuration(out lLength);
                return (int)(lLength / kUnitsPerSec);
            }
        }

        #region Component Designer generated code
        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.SuspendLayout();
            // 
            // ctlVideoPlayer
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.Black;
            this.Name = "ctlVideoPlayer";
            this.Size = new System.Drawing.Size(480, 360);
            this.ResumeLayout(false);

        }
        #endregion
    }
}
