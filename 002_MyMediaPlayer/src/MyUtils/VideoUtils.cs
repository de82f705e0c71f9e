/*
 * Reads a media file's length and frame size by building a DirectShow filter graph that renders
 * the file, querying the graph's seeking and basic-video interfaces, then releasing those COM
 * objects.
 */
namespace MyUtils
{
	class VideoUtils
	{
		//Return video duration in seconds and its width and height
		public static VideoDetails GetVideoDetails(string strFilename)
		{
			// Errors are swallowed by the empty catch, so callers get this object with only the
			// fields set before the failure.
			VideoDetails ret = new VideoDetails();
			
			try
			{
				DirectShowLib.IGraphBuilder graph = new DirectShowLib.FilterGraph() as DirectShowLib.IGraphBuilder;

				int hr = graph.RenderFile(strFilename, null);
				// A failing HRESULT becomes an exception, which jumps straight to the catch.
				DirectShowLib.DsError.ThrowExceptionForHR(hr);

				DirectShowLib.IMediaSeeking seeking = graph as DirectShowLib.IMediaSeeking;
				DirectShowLib.IBasicVideo2 video = graph as DirectShowLib.IBasicVideo2;

				//Get video length (reported in 100 ns units)
                long lLength = 0L;
                seeking.GetDuration(out lLength);
                // Dividing by 10,000,000 converts to whole seconds, truncating; e.g. 1,234,567,890
                // gives 123.
                ret.Duration = (int)(lLength / 10000000L);

                //Get video width and height.
                int iWidth;
                video.get_VideoWidth(out iWidth);
                int iHeight;
                video.get_VideoHeight(out iHeight);
                ret.Width = iWidth;
                ret.Height = iHeight;


                //Clean up
                if (seeking != null)
                {
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(seeking);
                    seeking = null;
                }
                if (video != null)
                {
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(video);
                    video = null;
                }
                if (graph != null)
                {
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(graph);
                    graph = null;
                }
			}
			catch
			{
			}

			return ret;
		}
	}
}
