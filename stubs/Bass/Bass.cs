// Stand-in for the BASS audio library's .NET API (Un4seen.Bass), which is not to be had here.
// A stream is a handle over a file: its length is the file's real duration, read with TagLib#
// (for an mp3 with a Xing or Info header, from that header's frame count),
// and its position comes from a clock that BASS_ChannelPlay starts and BASS_ChannelPause or
// BASS_ChannelStop halts. It makes no sound. Bytes and seconds convert at a fixed rate of
// 16-bit stereo at 44.1 kHz.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Text;

namespace Un4seen.Bass
{
    [Flags]
    public enum BASSFlag
    {
        BASS_DEFAULT = 0,
        BASS_STREAM_DECODE = 0x200000,
        BASS_UNICODE = unchecked((int)0x80000000)
    }

    [Flags]
    public enum BASSInit
    {
        BASS_DEVICE_DEFAULT = 0
    }

    public sealed class Bass
    {
        private const int kBytesPerSecond = 44100 * 4;

        private class Channel
        {
            public long lLength;
            public long lStart;          // position when the clock last started
            public Stopwatch swClock = new Stopwatch();
        }

        private static readonly Dictionary<int, Channel> dicChannels = new Dictionary<int, Channel>();
        private static int iLastHandle = 0;
        private static bool bInitialised = false;

        /// <summary>Streams can be made only after this; the device and window are not used.</summary>
        public static bool BASS_Init(int device, int freq, BASSInit flags, IntPtr win)
        {
            bInitialised = true;
            return true;
        }

        /// <summary>Gives 0 when not initialised or when the file can't be read as media.</summary>
        public static int BASS_StreamCreateFile(string file, long offset, long length, BASSFlag flags)
        {
            if (!bInitialised)
                return 0;

            TimeSpan tsDuration;
            try
            {
                using (TagLib.File f = TagLib.File.Create(file))
                    tsDuration = InfoHeaderDuration(f, file) ?? f.Properties.Duration;
            }
            catch (Exception)
            {
                return 0;
            }

            Channel channel = new Channel();
            channel.lLength = BASS_ChannelSeconds2Bytes(0, tsDuration.TotalSeconds);
            lock (dicChannels)
            {
                dicChannels[++iLastHandle] = channel;
                return iLastHandle;
            }
        }

        public static bool BASS_StreamFree(int handle)
        {
            lock (dicChannels)
                return dicChannels.Remove(handle);
        }

        public static double BASS_ChannelBytes2Seconds(int handle, long pos)
        {
            return (double)pos / kBytesPerSecond;
        }

        public static long BASS_ChannelSeconds2Bytes(int handle, double pos)
        {
            return (long)Math.Round(pos * kBytesPerSecond);
        }

        /// <summary>-1 for an unknown handle, as BASS gives on error.</summary>
        public static long BASS_ChannelGetLength(int handle)
        {
            Channel channel = GetChannel(handle);
            return channel == null ? -1 : channel.lLength;
        }

        public static long BASS_ChannelGetPosition(int handle)
        {
            Channel channel = GetChannel(handle);
            if (channel == null)
                return -1;
            return Math.Min(channel.lLength, channel.lStart + BASS_ChannelSeconds2Bytes(handle, channel.swClock.Elapsed.TotalSeconds));
        }

        public static bool BASS_ChannelSetPosition(int handle, long pos)
        {
            Channel channel = GetChannel(handle);
            if (channel == null || pos < 0 || pos > channel.lLength)
                return false;
            channel.lStart = pos;
            if (channel.swClock.IsRunning)
                channel.swClock.Restart();
            else
                channel.swClock.Reset();
            return true;
        }

        /// <summary>Starts the clock, from the start when restart is set, else from where it was.</summary>
        public static bool BASS_ChannelPlay(int handle, bool restart)
        {
            Channel channel = GetChannel(handle);
            if (channel == null)
                return false;
            channel.lStart = restart ? 0 : BASS_ChannelGetPosition(handle);
            channel.swClock.Restart();
            return true;
        }

        /// <summary>Halts the clock, keeping the position.</summary>
        public static bool BASS_ChannelPause(int handle)
        {
            Channel channel = GetChannel(handle);
            if (channel == null || !channel.swClock.IsRunning)
                return false;
            channel.lStart = BASS_ChannelGetPosition(handle);
            channel.swClock.Reset();
            return true;
        }

        public static bool BASS_ChannelStop(int handle)
        {
            Channel channel = GetChannel(handle);
            if (channel == null)
                return false;
            BASS_ChannelPause(handle);
            return true;
        }

        /// <summary>
        /// The length that the frame count of an mp3's Xing or LAME "Info" header gives, or null
        /// without one. TagLib# takes the bitrate of such a file from that header's own frame,
        /// which need not be the audio's, and so misreads its length.
        /// </summary>
        private static TimeSpan? InfoHeaderDuration(TagLib.File f, string file)
        {
            TagLib.Mpeg.AudioHeader? header = f.Properties.Codecs.OfType<TagLib.Mpeg.AudioHeader>().Select(h => (TagLib.Mpeg.AudioHeader?)h).FirstOrDefault();
            if (header == null)
                return null;

            // the header stands in the data of the first frame, after the frame's side information
            byte[] data = new byte[64];
            using (FileStream fs = File.OpenRead(file))
            {
                fs.Seek(f.InvariantStartPosition, SeekOrigin.Begin);
                fs.Read(data, 0, data.Length);
            }
            string strData = Encoding.ASCII.GetString(data);
            int i = Math.Max(strData.IndexOf("Xing"), strData.IndexOf("Info"));
            if (i < 0 || i + 12 > data.Length || (data[i + 7] & 1) == 0)
                return null;

            int iFrames = (data[i + 8] << 24) | (data[i + 9] << 16) | (data[i + 10] << 8) | data[i + 11];
            int iSamplesPerFrame = (header.Value.Version == TagLib.Mpeg.Version.Version1) ? 1152 : 576;
            return TimeSpan.FromSeconds((double)iFrames * iSamplesPerFrame / header.Value.AudioSampleRate);
        }

        private static Channel GetChannel(int handle)
        {
            Channel channel;
            lock (dicChannels)
                dicChannels.TryGetValue(handle, out channel);
            return channel;
        }
    }
}
