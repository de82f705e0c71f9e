// Stand-in for DirectShowLib's FilterGraph (the DirectShow filter graph manager, a COM object),
// which is not available here. It reads a file's duration and video size with TagLibSharp and
// keeps the playback position with a clock; it renders no sound and draws no picture.
using System.Diagnostics;

namespace DirectShowLib
{
    public class FilterGraph : IGraphBuilder, IMediaControl, IMediaSeeking, IBasicVideo2
    {
        const int S_OK = 0;
        const int E_NOINTERFACE = unchecked((int)0x80004002);
        const int VFW_E_UNSUPPORTED_STREAM = unchecked((int)0x80040265);

        protected long lDuration;          // 100 ns units
        protected int iWidth;
        protected int iHeight;
        protected bool bHasVideo;

        // The position is lStart plus the time the clock has run since it was last started.
        protected long lStart;
        protected Stopwatch clock = new Stopwatch();

        #region IGraphBuilder

        public int RenderFile(string lpcwstrFile, string lpcwstrPlayList)
        {
            try
            {
                using (TagLib.File file = TagLib.File.Create(lpcwstrFile))
                {
                    TagLib.Properties props = file.Properties;
                    if ((props.MediaTypes & (TagLib.MediaTypes.Audio | TagLib.MediaTypes.Video)) == 0)
                        return VFW_E_UNSUPPORTED_STREAM;

                    lDuration = props.Duration.Ticks;
                    bHasVideo = (props.MediaTypes & TagLib.MediaTypes.Video) != 0;
                    iWidth = props.VideoWidth;
                    iHeight = props.VideoHeight;
                }
            }
            catch
            {
                // Not a file TagLib can read: nothing to render it with.
                return VFW_E_UNSUPPORTED_STREAM;
            }

            lStart = 0;
            clock.Reset();
            return S_OK;
        }

        #endregion

        #region IMediaControl

        public int Run()
        {
            clock.Start();
            return S_OK;
        }

        public int Pause()
        {
            lStart = CurrentPosition();
            clock.Reset();
            return S_OK;
        }

        public int Stop()
        {
            return Pause();
        }

        #endregion

        #region IMediaSeeking

        public int GetDuration(out long pDuration)
        {
            pDuration = lDuration;
            return S_OK;
        }

        public int GetCurrentPosition(out long pCurrent)
        {
            pCurrent = CurrentPosition();
            return S_OK;
        }

        public int SetPositions(DsLong pCurrent, AMSeekingSeekingFlags dwCurrentFlags, DsLong pStop, AMSeekingSeekingFlags dwStopFlags)
        {
            if (dwCurrentFlags == AMSeekingSeekingFlags.AbsolutePositioning)
            {
                lStart = System.Math.Max(0L, System.Math.Min(pCurrent.ToInt64(), lDuration));
                if (clock.IsRunning)
                    clock.Restart();
                else
                    clock.Reset();
            }
            return S_OK;
        }

        protected long CurrentPosition()
        {
            return System.Math.Min(lStart + clock.Elapsed.Ticks, lDuration);
        }

        #endregion

        #region IBasicVideo2

        public int get_VideoWidth(out int pVideoWidth)
        {
            pVideoWidth = iWidth;
            return bHasVideo ? S_OK : E_NOINTERFACE;
        }

        public int get_VideoHeight(out int pVideoHeight)
        {
            pVideoHeight = iHeight;
            return bHasVideo ? S_OK : E_NOINTERFACE;
        }

        #endregion
    }
}
