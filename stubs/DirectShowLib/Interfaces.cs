// Stand-in for the DirectShowLib interfaces of the filter graph manager (COM interfaces in the
// real library), with only the methods the player calls. FilterGraph implements them all.
namespace DirectShowLib
{
    public interface IGraphBuilder
    {
        int RenderFile(string lpcwstrFile, string lpcwstrPlayList);
    }

    public interface IMediaControl
    {
        int Run();
        int Pause();
        int Stop();
    }

    /// <summary>
    /// Times are in 100 ns units.
    /// </summary>
    public interface IMediaSeeking
    {
        int GetDuration(out long pDuration);
        int GetCurrentPosition(out long pCurrent);
        int SetPositions(DsLong pCurrent, AMSeekingSeekingFlags dwCurrentFlags, DsLong pStop, AMSeekingSeekingFlags dwStopFlags);
    }

    public interface IBasicVideo2
    {
        int get_VideoWidth(out int pVideoWidth);
        int get_VideoHeight(out int pVideoHeight);
    }
}
