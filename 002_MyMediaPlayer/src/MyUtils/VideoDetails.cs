/*
 * Holds a video's duration, width and height as three plain integers.
 */
namespace MyUtils
{
    public struct VideoDetails
    {
        public int Duration;
        public int Width;
        public int Height;

    }

}
