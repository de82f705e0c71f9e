// Stand-in for DirectShowLib's helper types DsError, DsLong and AMSeekingSeekingFlags, with only
// the members the player calls.
using System.Runtime.InteropServices;

namespace DirectShowLib
{
    public static class DsError
    {
        /// <summary>
        /// A failed HRESULT (negative) becomes a COMException carrying it.
        /// </summary>
        public static void ThrowExceptionForHR(int hr)
        {
            if (hr < 0)
                throw new COMException(string.Format("DirectShow error 0x{0:X8}", hr), hr);
        }
    }

    /// <summary>
    /// A 64-bit value passed by reference, so null can stand for "none".
    /// </summary>
    public class DsLong
    {
        private long Value;

        public DsLong(long Value)
        {
            this.Value = Value;
        }

        public long ToInt64()
        {
            return Value;
        }
    }

    public enum AMSeekingSeekingFlags
    {
        NoPositioning = 0x00,
        AbsolutePositioning = 0x01
    }
}
