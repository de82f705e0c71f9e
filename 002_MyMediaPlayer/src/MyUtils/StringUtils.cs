using System;
using System.Collections.Generic;
using System.Text;

namespace MyUtils
{
    /// <summary>
    /// The class is static, which is what lets the methods whose first parameter is marked this act
    /// as extension methods on int and string.
    /// </summary>
    static class StringUtils
    {
        /// <summary>
        /// Seconds per day, hour and minute, shared by the time formatters and by
        /// GetFromSmallTimeFormat.
        /// </summary>
        const int kNumSecsPerDay = 86400;
        const int kNumSecsPerHour = 3600;
        const int kNumSecsPerMin = 60;

        // gets the path for this file. always ends with "\" or "/"
        public static string GetPath(string strFullPath)
        {
            // skip any drive label if it exists
            // colon should be in 2nd position
            int i = strFullPath.IndexOf(':');
            // Only a colon after index 0 counts as a drive, and the drive letter and colon are
            // left out of the result: "C:\music\a.mp3" gives i = 2 and the result "\music\". A
            // colon that ends the string, or is followed by anything but a separator, yields null.
            if (i > 0)
            {
                if (i == (strFullPath.Length - 1))
                    return null;
                else
                    if (strFullPath[i + 1] == '\\')
                        i++;
                    else if (strFullPath[i + 1] == '/')
                        i += 2;
                    else
                        return null;
            }
            else
                i = 0;

            // A query after "?" is left out, so separators inside it do not count; iEnd caps the
            // backward search.
            int iEnd = strFullPath.IndexOf("?");
            if (iEnd < 0)
            {
                iEnd = strFullPath.Length - 1;
            }

            // Backslashes win: forward slashes are searched only when no backslash lies before
            // iEnd, so a mixed path splits at its last backslash.
            int iPos = strFullPath.LastIndexOf('\\', iEnd);
            if (iPos < 0)
            {
                iPos = strFullPath.LastIndexOf('/', iEnd);
                if (iPos >= 0)
                    iEnd = iPos;
            }
            else
                iEnd = iPos;

            // The length includes iEnd, which keeps the separator at the end of the result.
            return strFullPath.Substring(i, iEnd - i + 1);
        }

        /// <summary>
        /// Same split as GetPath but keeps the drive, so "C:\music\a.mp3" gives "C:\music\".
        /// GetShortPath uses the length of this result to cut the directory part off.
        /// </summary>
        public static string GetFullPath(string strFullPath)
        {
            int i = 0;
            strFullPath = strFullPath.Trim();

            int iEnd = strFullPath.IndexOf("?");
            if (iEnd < 0)
            {
                iEnd = strFullPath.Length - 1;
            }

            int iPos = strFullPath.LastIndexOf('\\', iEnd);
            if (iPos < 0)
            {
                iPos = strFullPath.LastIndexOf('/', iEnd);
                if (iPos >= 0)
                    iEnd = iPos;
            }
            else
                iEnd = iPos;

            return strFullPath.Substring(i, iEnd - i + 1);
        }

        /// <summary>
        /// Shrinks a path for display to at most iMaxLength characters in stages, returning at the
        /// first stage that fits. It shortens the last directory with "...", then replaces
        /// directories one at a time with "...", then drops directories, then replaces the whole
        /// directory part with "...", and finally cuts the file name itself.
        /// </summary>
        public static string GetShortPath(string strFullPath, uint iMaxLength)
        {
            // Strict less-than: a path exactly iMaxLength long still goes through the shortening
            // steps.
            if (strFullPath.Length < iMaxLength)
                return strFullPath;

            string strNewPath = strFullPath.Trim();
            // Counted on the untrimmed input, while the edits below work on the trimmed copy.
            uint iNumDirs = GetNumDirs(strFullPath);

            string strDir;
            if (iNumDirs > 1)
            {
                strDir = GetDir(strNewPath, iNumDirs - 1);
                strNewPath = RemoveDir(strNewPath, iNumDirs - 1);

                // The last directory is cut to the room left after its own length and three for
                // "...". For "C:\music\albums\c.mp3" with a limit of 15, the path without
                // "albums\" is 14 long and 14 - 6 - 3 = 5, so the name becomes "album...". With
                // three or fewer characters of room it becomes "..." alone.
                int iStrDirLength = (int)Math.Min(strNewPath.Length, iMaxLength) - strDir.Length - 3;
                if (iStrDirLength > 3)
                {
                    strDir = strDir.Substring(0, iStrDirLength < strDir.Length ? iStrDirLength : strDir.Length);
                    if (strDir.Length == iStrDirLength)
                        strDir += "...";
                }
                else
                    strDir = "...";

                // Puts the shortened name back in its slot; if the result is still too long, the
                // later stages start from it, not from the input.
                strNewPath = InsertDir(strNewPath, strDir, iNumDirs - 1);

                if (strNewPath.Length <= iMaxLength)
                    return strNewPath;
            }

            // Each pass replaces one more directory, from the first onward, with "...", so the
            // last directory's name survives longest. In the example, "C:\...\album...\c.mp3" (21)
            // and then "C:\...\...\c.mp3" (16) are both still too long.
            for (uint i = 0; i < iNumDirs; i++)
            {
                strNewPath = RemoveDir(strNewPath, i);
                strNewPath = InsertDir(strNewPath, "...", i);

                if (strNewPath.Length <= iMaxLength)
                    return strNewPath;
            }

            // Removes directories by index from a path that shrinks with each removal, so after
            // one removal a later index points one directory further along. In the example,
            // removing index 0 leaves "C:\...\c.mp3" (12), which fits.
            for (uint i = 0; i < iNumDirs; i++)
            {
                strNewPath = RemoveDir(strNewPath, i);

                if (strNewPath.Length <= iMaxLength)
                    return strNewPath;
            }

            // remove the whole directory path
            strNewPath = strNewPath.Remove(0, GetFullPath(strNewPath).Length);
            // Whatever directory part is left, drive included, becomes a single "..." in front of
            // the file name.
            strNewPath = strNewPath.Insert(0, "...");

            if (strNewPath.Length <= iMaxLength)
                return strNewPath;
            else
            {
                // filename is too long

                strNewPath = strNewPath.Remove(0, 3);
                // Drops the "..." again and keeps only the file name; if that is still too long it
                // is cut to iMaxLength - 3 characters plus "...".
                strNewPath = GetFilename(strNewPath);

                if (strNewPath.Length > iMaxLength)
                {
                    strNewPath = strNewPath.Substring(0, (int)iMaxLength - 3);
                    strNewPath += "...";
                }

                if (strNewPath.Length <= iMaxLength)
                    return strNewPath;
            }

            return "...";
        }

        /// <summary>
        /// Returns the drive as letter plus colon, so "C:\music" gives "C:" and a lone "d" gives
        /// "d:". It returns null when there is no drive.
        /// </summary>
        public static string GetDrive(string strFullPath)
        {
            // The single-letter case is checked before Trim, so " d" reaches the colon search
            // below and returns null.
            if (strFullPath.Length == 1)
            {
                if (Char.IsLetter(strFullPath[0]))
                {
                    return strFullPath + ":";
                }
            }
            strFullPath = strFullPath.Trim();

            //  cannot be a URL, also there are no drive labels in Linux
            if (strFullPath.LastIndexOf("/") > 0)
                return null;

            // Only the character right before the first colon must be a letter, so "ab:" yields
            // "b:".
            int i = strFullPath.IndexOf(":");
            if (i > 0)
            {
                if (Char.IsLetter(strFullPath[i - 1]))
                    return strFullPath.Substring(i - 1, 2);
            }
            return null;
        }

        public static uint GetNumDirs(string strFullPath)
        {
            uint iNumDirs = 0;
            int iStart = strFullPath.IndexOf(":");
            if (iStart >= 0)
            {
                if ((iStart + 1) < strFullPath.Length)
                {
                    if (strFullPath[iStart + 1] == '\\')
                        iStart += 2;
                    else if (strFullPath[iStart + 1] == '/')
                        iStart += 3;
                    else
                        return 0;
                }
                else
                    return 0;
            }
            else
                iStart = 0;

            // find the second last "\" and this will give us the end of the directory
            char[] strArray = new char[] { '\\', '/' };
            do
            {
                iStart = strFullPath.IndexOfAny(strArray, iStart);
                if (iStart >= 0)
                {
                    iStart++;
                    iNumDirs++;
                }

            } while (iStart > 0);

            return iNumDirs;
        }

        /// <summary>
        /// Returns the name of directory iDirNum, counted from 0 after the root, without
        /// separators: in "C:\a\b\c.mp3", 0 gives "a" and 1 gives "b". It returns null when there
        /// are fewer directories or the colon is not followed by a separator.
        /// </summary>
        public static string GetDir(string strFullPath, uint iDirNum)
        {
            int iStart = 0;
            int iEnd = 0;

            // NOTE: not to be confused with GetPath()

            int iPos = strFullPath.IndexOf(":");
            if (iPos >= 0)
            {
                if ((iPos + 1) < strFullPath.Length)
                {
                    if (strFullPath[iPos + 1] == '\\')
                        iPos += 2;
                    else if (strFullPath[iPos + 1] == '/')
                        iPos += 3;
                    else
                        return null;

                    iStart = iPos;
                    iEnd = iPos;
                }
                else
                    return null;
            }
            else
                iPos = 0;

            uint iDirCount = 0;

            // find the second last "\" and this will give us the end of the directory
            char[] strArray = new char[] { '\\', '/' };
            do
            {
                // Adding 1 turns not-found into 0, which ends the loop and leads to the null
                // return below. A hit leaves iPos just past the separator, and iStart and iEnd
                // then bracket the name plus that separator.
                iPos = strFullPath.IndexOfAny(strArray, iPos) + 1;
                if (iPos >= 0)
                {
                    if (iEnd > 0)
                        iStart = iEnd;
                    iEnd = iPos;

                    if (iDirCount == iDirNum)
                    {
                        break;
                    }

                    iDirCount++;
                }
            } while (iPos > 0);

            // error !
            if (iPos <= 0)
                return null;

            // The - 1 drops the separator at iEnd - 1. Because a drive seeds iStart and iEnd past
            // the root, the first name starts right after it.
            return strFullPath.Substring(iStart, iEnd - iStart - 1);
        }

        /// <summary>
        /// Like GetDir but counts from the end: 0 is the folder holding the file, so "C:\a\b\c.mp3"
        /// gives "b" for 0 and "a" for 1. It returns null when it runs out of separators with none
        /// at the front, or when the span found holds the colon, so a drive is never returned.
        /// </summary>
        public static string GetDirRev(string strFullPath, uint iDirNum)
        {
            int iStart = 0;
            int iEnd = strFullPath.Length - 1;
            int iPos = 0;
            int iOffset;
            char[] strArray = new char[] { '\\', '/' };

            int i = strFullPath.Length - 1;
            // A trailing separator marks the whole path as a directory, so the search starts
            // before it. Otherwise the file name after the last separator is skipped and iEnd sits
            // on that separator.
            if (strFullPath[i] == '\\' || strFullPath[i] == '/')
                i--;
            else
            {
                int iRet = strFullPath.LastIndexOfAny(strArray);
                if (iRet >= 0)
                {
                    i = iRet - 1;
                    iEnd = iRet;
                }
            }

            // find the second last "\" and this will give us the end of the directory
            do
            {
                // find second last '\'
                i = strFullPath.LastIndexOfAny(strArray, i) - 1;
                // i lands two characters before the next separator to the left, so i + 2 is the
                // first character of the name. The previous iStart - 1, the separator after that
                // name, becomes the new iEnd.
                if (i >= 0)
                {
                    // need to find beginning of directory before end 
                    if (iStart > 0)
                        iEnd = iStart - 1;
                    iStart = i + 2;

                    // are we on the right directory?
                    if (iPos == iDirNum)
                    {
                        break;
                    }

                    iPos++;
                }
                // if iPos != iDirNum (ie. we havent found the requested directory)
                //        hit "c:\hello.txt" and we are still searching for directory
                if (i < 0)
                {
                    // check if first character is "\"
                    iOffset = iStart - 1;
                    // No separator remains to the left. If the character before the current name
                    // is a separator, the span becomes everything before it, e.g. "C:" in
                    // "C:\a\b\c.mp3", which the colon test below then rejects.
                    char c = strFullPath[iOffset];
                    if (c == '\\' || c == '/')
                    {
                        iEnd = iOffset;
                        iStart = 0;
                    }
                    else
                    {
                        // error, we are searching for a directory that doesnt exist
                        return null;
                    }

                }

            } while (i > 0);

            // has to be a colon in there somewhere
            if (strFullPath[iEnd] != '\\' && strFullPath[iEnd] != '/')
                return null;
            else
            {
                // A span containing the colon is the drive, not a directory.
                int iRet = strFullPath.IndexOf(":");
                if (iRet >= iStart && iRet <= iEnd)
                    return null;
                else
                    return strFullPath.Substring(iStart, iEnd - iStart);
            }
        }

        /// <summary>
        /// Inserts strDir as directory slot iDirNum and shifts the rest right; a slot equal to the
        /// directory count lands just before the file name. InsertDir("C:\a\c.mp3", "...", 1) gives
        /// "C:\a\...\c.mp3", and a slot past that leaves the path unchanged. strDir gets a
        /// backslash appended when the path holds any backslash, otherwise a slash when it holds
        /// one, unless it already ends with that separator.
        /// </summary>
        public static string InsertDir(string strFullPath, string strDir, uint iDirNum)
        {
            int iStart = 0;
            int iEnd = 0;

            int iPos = strFullPath.IndexOf(":");
            if (iPos >= 0)
            {
                if ((iPos + 1) < strFullPath.Length)
                {
                    if (strFullPath[iPos + 1] == '\\')
                        iPos += 2;
                    else if (strFullPath[iPos + 1] == '/')
                        iPos += 3;
                    else
                        return null;

                    iStart = iPos;
                    iEnd = iPos;
                }
                else
                    return null;
            }
            else
                iPos = 0;

            uint iDirCount = 0;

            // find the second last "\" and this will give us the end of the directory
            char[] strArray = new char[] { '\\', '/' };
            string strNewPath = strFullPath;
            do
            {
                // Positions are read from strFullPath; strNewPath is changed only once, after
                // which the loop breaks.
                iPos = strFullPath.IndexOfAny(strArray, iPos) + 1;
                if (iPos >= 0)
                {
                    if (iEnd > 0)
                        iStart = iEnd;
                    iEnd = iPos;

                    if (iDirCount == iDirNum)
                    {
                        if (strFullPath.IndexOf("\\") >= 0 && !strDir.EndsWith("\\"))
                            strDir += "\\";
                        else if (strFullPath.IndexOf("/") >= 0 && !strDir.EndsWith("/"))
                            strDir += "/";

                        strNewPath = strNewPath.Insert(iStart, strDir);
                        break;
                    }

                    iDirCount++;
                }
            } while (iPos > 0);

            return strNewPath;
        }

        /// <summary>
        /// Removes the first directory whose name equals strDir exactly, using ordinal,
        /// case-sensitive comparison, along with its trailing separator. Removing "a" from
        /// "C:\a\b\c.mp3" gives "C:\b\c.mp3". The file name is never compared, and a name that is
        /// not found leaves the path unchanged.
        /// </summary>
        public static string RemoveDir(string strFullPath, string strDir)
        {
            int iStart = 0;
            int iEnd = 0;

            int iPos = strFullPath.IndexOf(":");
            if (iPos >= 0)
            {
                if ((iPos + 1) < strFullPath.Length)
                {
                    if (strFullPath[iPos + 1] == '\\')
                        iPos += 2;
                    else if (strFullPath[iPos + 1] == '/')
                        iPos += 3;
                    else
                        return null;

                    iStart = iPos;
                    iEnd = iPos;
                }
                else
                    return null;
            }
            else
                iPos = 0;

            uint iDirCount = 0;

            // find the second last "\" and this will give us the end of the directory
            char[] strArray = new char[] { '\\', '/' };
            string strNewPath = strFullPath;
            do
            {
                iPos = strFullPath.IndexOfAny(strArray, iPos) + 1;
                if (iPos >= 0)
                {
                    if (iEnd > 0)
                        iStart = iEnd;
                    iEnd = iPos;

                    // iEnd is 0 once IndexOfAny finds no more separators; that pass only ends the
                    // loop.
                    if (iEnd > 0)
                    {
                        string strDirTmp = strFullPath.Substring(iStart, iEnd - iStart - 1);
                        if (strDirTmp == strDir)
                        {
                            if (iEnd > 0)
                                strNewPath = strNewPath.Remove(iStart, iEnd - iStart);
                            break;
                        }
                    }

                    iDirCount++;
                }
            } while (iPos > 0);

            return strNewPath;
        }

        /// <summary>
        /// Removes directory iDirNum, counted from 0 after the root, together with its trailing
        /// separator: 1 in "C:\a\b\c.mp3" gives "C:\a\c.mp3". An index at or past the directory
        /// count leaves the path unchanged.
        /// </summary>
        public static string RemoveDir(string strFullPath, uint iDirNum)
        {
            int iStart = 0;
            int iEnd = 0;

            int iPos = strFullPath.IndexOf(":");
            if (iPos >= 0)
            {
                if ((iPos + 1) < strFullPath.Length)
                {
                    if (strFullPath[iPos + 1] == '\\')
                        iPos += 2;
                    else if (strFullPath[iPos + 1] == '/')
                        iPos += 3;
                    else
                        return null;

                    iStart = iPos;
                    iEnd = iPos;
                }
                else
                    return null;
            }
            else
                iPos = 0;

            uint iDirCount = 0;

            // find the second last "\" and this will give us the end of the directory
            char[] strArray = new char[] { '\\', '/' };
            string strNewPath = strFullPath;
            do
            {
                iPos = strFullPath.IndexOfAny(strArray, iPos) + 1;
                if (iPos >= 0)
                {
                    if (iEnd > 0)
                        iStart = iEnd;
                    iEnd = iPos;

                    if (iDirCount == iDirNum)
                    {
                        // This guard matters when iDirNum equals the directory count: that slot
                        // has iEnd 0, so nothing is removed.
                        if (iEnd > 0)
                            strNewPath = strNewPath.Remove(iStart, iEnd - iStart);
                        break;
                    }

                    iDirCount++;
                }
            } while (iPos > 0);

            return strNewPath;
        }

        /// <summary>
        /// Returns the text after the last separator, stopping before a "?" query: "C:\a\b.mp3?x=1"
        /// gives "b.mp3", and a path that ends in a separator gives "".
        /// </summary>
        public static string GetFilename(string strFullPath)
        {
            string strTerminator;

            strTerminator = @"\/";
            int iStart = strFullPath.LastIndexOfAny(strTerminator.ToCharArray()) + 1;
            if (iStart < 0)
                iStart = 0;

            strTerminator = "?";
            int iEnd = strFullPath.LastIndexOfAny(strTerminator.ToCharArray()) - 1;
            if (iEnd < 0)
                iEnd = strFullPath.Length - 1;

            if (iEnd - iStart + 1 > 0)
                return strFullPath.Substring(iStart, iEnd - iStart + 1);
            else
                return "";
        }

        /// <summary>
        /// Returns what follows the last dot, without the dot, up to a "?" query: "b.mp3?x=1" gives
        /// "mp3". It returns null when no dot is found.
        /// </summary>
        public static string GetExtension(string strFullPath)
        {
            string strTerminator;

            strTerminator = @"\/";
            int iStart = strFullPath.LastIndexOfAny(strTerminator.ToCharArray()) + 1;
            if (iStart < 0)
                iStart = 0;

            strTerminator = "?";
            int iEnd = strFullPath.LastIndexOfAny(strTerminator.ToCharArray()) - 1;
            if (iEnd < 0)
                iEnd = strFullPath.Length - 1;

            iStart = strFullPath.LastIndexOf(".", iEnd) + 1;
            if (iStart <= 0)
                return null;
            else
                return strFullPath.Substring(iStart, iEnd - iStart + 1);
        }

        /// <summary>
        /// Counts the drive, or the root of a path that starts with a separator, as a segment, plus
        /// one per separator. A trailing separator and a "://" each take one off, but the count
        /// never goes below 1.
        /// </summary>
        public static uint GetNumSegments(string strFullPath)
        {
            // For example, "c:\hello\yep.txt" counts 1 for the drive and 2 for its separators, 3
            // in all, matching GetSegment's pieces "c:\", "hello\" and "yep.txt".
            uint iCount = 0;
            strFullPath = strFullPath.Trim();
            if (strFullPath.IndexOf(":") > 0 || strFullPath.StartsWith("\\") || strFullPath.StartsWith("/"))
                iCount++;

            int i = 0;
            int iPos = 0;

            char[] strArray = new char[] { '\\', '/' };

            do
            {
                i = strFullPath.IndexOfAny(strArray, iPos);
                if (i >= 0)
                {
                    iCount++;
                    iPos = i + 1;
                }
            } while (i >= 0);

            if (strFullPath.EndsWith("\\") || strFullPath.EndsWith("/"))
            {
                if (iCount > 1)
                    iCount--;
            }

            // URL's
            if (strFullPath.IndexOf("://") >= 0)
            {
                if (iCount > 1)
                    iCount--;
            }

            return iCount;
        }

        /// <summary>
        /// Returns segment iSegment counted from 0, each piece keeping its trailing separator: for
        /// "c:\hello\yep.txt", 0 gives "c:\", 1 gives "hello\" and 2 gives "yep.txt". Segment 0 of
        /// a path with a colon is the text through the colon and its "\" or "//".
        /// </summary>
        public static string GetSegment(string strFullPath, uint iSegment)
        {
            // this lets me get the segment flexibly
            // you can call any segment you wish.
            // for your reference:
            //
            // it works similar to GetDir() with the First segment being the HD letter (i.e. c: d: etc)
            // for example
            // path = "c:\hello\yep.txt"

            int iStart = 0;
            int iEnd = strFullPath.Length - 1;
            strFullPath = strFullPath.Trim();

            if (iSegment == 0)
            {
                int iColon = strFullPath.IndexOf(":");
                if (iColon >= 0)
                {
                    if ((iColon + 1) < iEnd)
                    {
                        if (strFullPath[iColon + 1] == '\\')
                            iEnd = iColon + 1;
                        else if (strFullPath[iColon + 1] == '/')
                            iEnd = iColon + 2;
                    }
                    return strFullPath.Substring(iStart, iEnd - iStart + 1);
                }
            }

            int iCount = -1;
            int iPos = 0;

            char[] strArray = new char[] { '\\', '/' };

            do
            {
                // Each hit moves the window: iStart takes the previous iEnd, and iEnd lands just
                // past the new separator, so the span includes that separator. The test on iEnd
                // skips the move on the first hit, while iEnd still holds its starting value of
                // the last index.
                iPos = strFullPath.IndexOfAny(strArray, iPos) + 1;
                if (iPos > 0)
                {
                    iCount++;
                    if (iEnd < strFullPath.Length - 1)
                        iStart = iEnd;
                    iEnd = iPos;

                    if (iCount == iSegment)
                    {
                        break;
                    }
                }
            } while (iPos > 0);

            // Asking past the last separator: when there is no trailing separator, the remaining
            // text (the file name) is the segment. Segment 2 of the example starts at iEnd 9 and
            // runs to the end.
            if (iSegment > iCount)
            {
                // it's possible that it is an invalid path, but i'd like to keep it that way
                // so i can fix it up later...
                // this allows me to fix a path such as c:\
                // which is currently an "invalid" path whereas c:\bluh\ is valid, because the
                // first forward slash is missing in the first case
                if (!(strFullPath.EndsWith("\\") || strFullPath.EndsWith("/")))
                {
                    // my guess is that its an invalid path
                    iStart = iEnd;
                    iEnd = strFullPath.Length;
                }
            }

            return strFullPath.Substring(iStart, iEnd - iStart);
        }

        /// <summary>
        /// Counts segments from the end, without separators: for "c:\hello\yep.txt", 0 gives
        /// "yep.txt" and 1 gives "hello". A "?" or "#" suffix of a URL and one trailing separator
        /// are left out first. When the separators run out, the text before the first one is
        /// returned, as the note below describes.
        /// </summary>
        public static string GetSegmentRev(string strFullPath, uint iSegment)
        {
            int iStart = 0;
            int iEnd = strFullPath.Length - 1;
            strFullPath = strFullPath.Trim();

            //  Special case: URL's
            if (strFullPath.IndexOf("://") >= 0)
            {
                char[] strTerminator = new char[] { '?', '#' };
                int iTemp = strFullPath.LastIndexOfAny(strTerminator);
                if (iTemp >= 0)
                    iEnd = iTemp - 1;
            }

            //  Ignore trailing slashes
            if ((strFullPath.EndsWith("\\")) || (strFullPath.EndsWith("/")))
                iEnd--;

            int iCount = -1;
            int i = iEnd;
            char[] strArray = new char[] { '\\', '/' };

            do
            {
                // As in GetDirRev, i + 2 is the first character after the separator, and iStart -
                // 2 is the last character before the previous separator, so iEnd is inclusive
                // here.
                i = strFullPath.LastIndexOfAny(strArray, i) - 1;
                if (i >= 0)
                {
                    iCount++;
                    if (iStart > 0)
                        iEnd = iStart - 2;
                    iStart = i + 2;

                    if (iCount == iSegment)
                    {
                        break;
                    }
                }
                else
                    if (iStart > 0)
                        {
                            //  "x" segment isn't necessarily valid
                            //  There's no trailing \/, but the path isn't just filled with our characters.
                            //  In this case, we'll reach the last segment, and return whatever
                            //  we've found as the last segment

                            //  i.e. "blah" as segment #2 in "mydir/hello/blah"
                            //  However, invalid for "mydir"

                            iEnd = iStart - 2;
                            iStart = 0;
                }
            } while (i >= 0);

            return strFullPath.Substring(iStart, iEnd - iStart + 1);
        }

        /// <summary>
        /// Appends strSegment after a separator, adding one unless the path already ends with it: a
        /// slash if the path has any slash, otherwise a backslash. strSegment itself is not checked
        /// for separators.
        /// </summary>
        public static string AddSegment(string strFullPath, string strSegment)
        {
            if (strFullPath.IndexOf("/") >= 0)
            {
                if (!strFullPath.EndsWith("/"))
                    strFullPath += "/";

                strFullPath += strSegment;
            }
            else
            {
                if (!strFullPath.EndsWith("\\"))
                    strFullPath += "\\";

                strFullPath += strSegment;
            }

            return strFullPath;
        }

        /// <summary>
        /// Joins every GetSegment piece except index iSegment; since the pieces keep their
        /// separators, this rebuilds the path without that piece. Removing 1 from
        /// "c:\hello\yep.txt" gives "c:\yep.txt", and a negative or too-large index removes
        /// nothing.
        /// </summary>
        public static string RemoveSegment(string strFullPath, int iSegment)
        {
            string strNewPath = "";
            uint iNumSegs = GetNumSegments(strFullPath);
            for (uint i = 0; i < iNumSegs; i++)
            {
                if (iSegment == i)
                    continue;

                strNewPath += GetSegment(strFullPath, i);
            }

            return strNewPath;
        }

        /// <summary>
        /// Same as RemoveSegment, but iSegment is counted from the end through j while i walks the
        /// pieces backwards and prepends them. Removing 0 from "c:\hello\yep.txt" gives
        /// "c:\hello\".
        /// </summary>
        public static string RemoveSegmentRev(string strFullPath, int iSegment)
        {
            string newPath = "";
            uint iNumSegs = GetNumSegments(strFullPath);
            for (int i = (int)(iNumSegs - 1), j = 0; i >= 0; i--, j++)
            {
                if (iSegment == j)
                    continue;

                newPath = GetSegment(strFullPath, (uint)i) + newPath;
            }

            return newPath;
        }

        /// <summary>
        /// Makes a directory path end with its separator: a slash when it has any slash, otherwise
        /// a backslash. A string shorter than two characters, such as "" or "C", is returned as it
        /// is.
        /// </summary>
        public static string MakeDir(string strPath)
        {
            if (strPath.LastIndexOf("/") >= 0)
            {
                if (!strPath.EndsWith("/"))
                    strPath += "/";
            }
            else
            {
                if (strPath.Length >= 2)
                {
                    if (!strPath.EndsWith("\\"))
                        strPath += "\\";
                }
            }

            return strPath;
        }

        /// <summary>
        /// Returns the part of strChildPath below the folder of strParentPath, or "" when there is
        /// none; MediaPlayerClassicPlaylist.Save passes the playlist file as the parent and falls
        /// back to the full name on "". Segments are compared with GetSegment from the start, and
        /// iLastSegment keeps how many matched.
        /// </summary>
        public static string GetRelativePath(string strParentPath, string strChildPath)
        {
            string strRelativePath = string.Empty;

            int iLastSegment = -1;

            int iNumParentSegments = (int)GetNumSegments(strParentPath);
            int iNumSegments = (int)GetNumSegments(strChildPath);

            // can't have a child with fewer segments than the parent
            if (iNumSegments >= iNumParentSegments)
            {

                // Since the child has at least as many segments here, iMinSegments is the parent's
                // count and iMaxSegments the child's.
                int iMinSegments = Math.Min(iNumParentSegments, iNumSegments);
                int iMaxSegments = Math.Max(iNumParentSegments, iNumSegments);

                // are they both the same ?
                for (int i = 0; i < iMinSegments; i++)
                {
                    // The comparison is exact, so "C:\Music\" and "c:\music\" count as different.
                    if (GetSegment(strParentPath, (uint)i) == GetSegment(strChildPath, (uint)i))
                        iLastSegment = i + 1;
                    else
                        // files have differed
                        break;
                }

                if (iLastSegment >= 0)
                {

                    // make sure they are adjacent before we agree on a path: the parent's last
                    // segment is its file name, or the child lies inside the parent folder
                    if (iLastSegment >= iMinSegments - 1)
                    {
                        // With parent "C:\music\list.mpc" and child "C:\music\rock\a.mp3", 2
                        // segments match and 2 >= 3 - 1, giving "rock\a.mp3". A child
                        // "C:\other\a.mp3" matches only 1 segment and gets "".
                        string strChildSegment = string.Empty;
                        for (int i = iLastSegment; i < iMaxSegments; i++)
                            strChildSegment += GetSegment(strChildPath, (uint)i);
                        strRelativePath = strChildSegment;
                    }
                }

            }

            return strRelativePath;
        }

        // terminates a string at the terminator specified
        // ie. "I hate sillyndra" and 'y' will give you "I hate sill"
        public static string TerminateString(string str, char cTerminator)
        {
            // Cuts at the first occurrence; with none, the string comes back whole.
            int iOffset = str.IndexOf(cTerminator);

            if (iOffset >= 0)
            {
                return str.Substring(0, iOffset);
            }

            return str;
        }

        /// <summary>
        /// Returns the leading run of digits, so "12abc" gives "12". Text that does not start with
        /// a digit gives "".
        /// </summary>
        public static string GetFirstInteger(string str)
        {
            int iOffset = 0;
            for (int i = 0; i < str.Length; i++)
            {
                if (Char.IsDigit(str[i]))
                    iOffset = i + 1;
                else
                    break;
            }

            return str.Substring(0, iOffset);
        }

        /// <summary>
        /// Picks the largest unit reached and drops the smaller remainder. 90061 seconds gives "1
        /// days, 1 hours, 1 mins", with the last 1 second dropped. 3725 gives "1 hours, 2 mins",
        /// 125 gives "2 mins, 5 secs" and 45 gives "45 secs".
        /// </summary>
        public static string GetTimeFormat(long iNumSecs)
        {
            if (iNumSecs / StringUtils.kNumSecsPerDay >= 1)
            {
                return String.Format("{0} days, {1} hours, {2} mins",
                            iNumSecs / StringUtils.kNumSecsPerDay,
                            (iNumSecs % StringUtils.kNumSecsPerDay) / StringUtils.kNumSecsPerHour,
                            (iNumSecs % StringUtils.kNumSecsPerHour) / StringUtils.kNumSecsPerMin);
            }
            else if (iNumSecs / StringUtils.kNumSecsPerHour >= 1)
            {
                return String.Format("{0} hours, {1} mins",
                            iNumSecs / StringUtils.kNumSecsPerHour,
                            (iNumSecs % StringUtils.kNumSecsPerHour) / StringUtils.kNumSecsPerMin);
            }
            else if (iNumSecs / StringUtils.kNumSecsPerMin >= 1)
            {
                return String.Format("{0} mins, {1} secs",
                            iNumSecs / StringUtils.kNumSecsPerMin,
                            iNumSecs % StringUtils.kNumSecsPerMin);
            }
            else
                return iNumSecs.ToString("0 secs");
        }

        /// <summary>
        /// Clock-style form: 3725 gives "1:02:05", 125 gives "02:05", and 45 gives a bare "45",
        /// which GetFromSmallTimeFormat reads back.
        /// </summary>
        public static string GetSmallTimeFormat(long iNumSecs)
        {
            if (iNumSecs / StringUtils.kNumSecsPerHour >= 1)
            {
                return String.Format("{0}:{1:00}:{2:00}",
                           iNumSecs / StringUtils.kNumSecsPerHour,
                           (iNumSecs % StringUtils.kNumSecsPerHour) / StringUtils.kNumSecsPerMin,
                           iNumSecs % StringUtils.kNumSecsPerMin);
            }
            else if (iNumSecs / StringUtils.kNumSecsPerMin >= 1)
            {
                return String.Format("{0:00}:{1:00}",
                            iNumSecs / StringUtils.kNumSecsPerMin,
                            iNumSecs % StringUtils.kNumSecsPerMin);
            }
            else
                return iNumSecs.ToString("0");
        }

        /// <summary>
        /// Overload for int, widened to long.
        /// </summary>
        public static string GetSmallTimeFormat(this int iNumSecs)
        {
            return GetSmallTimeFormat((long)iNumSecs);
        }

        /// <summary>
        /// The reverse of GetSmallTimeFormat for "h:mm:ss" (more than 5 characters), "mm:ss" and
        /// the bare seconds it writes below a minute. Convert throws on input that is not numeric.
        /// </summary>
        public static long GetFromSmallTimeFormat(this string strTime)
        {
            long lNumSecs = 0;

            int iHours, iMins, iSecs;
            if (strTime.IndexOf(":") < 0)
            {
                lNumSecs = Convert.ToInt64(strTime);
            }
            else if (strTime.Length > 5)
            {
                // Hours are whatever precedes the first colon, so "12:02:05" works too. Minutes
                // and seconds are fixed two-digit fields: "1:02:05" gives 3600 + 120 + 5 = 3725.
                iHours = Convert.ToInt32(strTime.Substring(0, strTime.IndexOf(":")));
                iMins = Convert.ToInt32(strTime.Substring(strTime.IndexOf(":") + 1, 2));
                iSecs = Convert.ToInt32(strTime.Substring(strTime.Length - 2, 2));
                lNumSecs = iHours * StringUtils.kNumSecsPerHour + iMins * StringUtils.kNumSecsPerMin + iSecs;
            }
            else
            {
                // Five characters or fewer are read as "mm:ss" from fixed positions, so minutes
                // must have two digits: "02:05" gives 125.
                iMins = Convert.ToInt32(strTime.Substring(0, 2));
                iSecs = Convert.ToInt32(strTime.Substring(strTime.Length - 2, 2));
                lNumSecs = iMins * StringUtils.kNumSecsPerMin + iSecs;
            }

            return lNumSecs;

        }

        /// <summary>
        /// Matches the whole string against a glob where "*" stands for any run of characters,
        /// including none, and "?" for exactly one character, so "abccccd" matches "a*d".
        /// bCaseInsensitive upper-cases both sides first.
        /// </summary>
        public static bool Match(this string strCompare, string strWildcard, bool bCaseInsensitive)
        {
            if (bCaseInsensitive)
            {
                strCompare = strCompare.ToUpper();
                strWildcard = strWildcard.ToUpper();
            }

            // Before the first "*" the two strings advance in step, so i also indexes the pattern
            // in the loop below.
            int i = 0, j = 0;

            // traverse till a wildcard is hit
            while (i < strCompare.Length && i < strWildcard.Length && strWildcard[j] != '*')
            {
                if (strCompare[i] != strWildcard[j] && strWildcard[j] != '?')
                    return false;

                i++;
                j++;
            }

            // n remembers the pattern position just after the latest "*", and m the next compare
            // position from which that star retries; a mismatch rewinds to them.
            int m = 0;
            int n = 0;

            // example
            // a*d
            // abccccd

            while (i < strCompare.Length)
            {
                if (j >= strWildcard.Length)
                    return false;

                if (strWildcard[j] == '*')
                {
                    // trailing an asterisk
                    j++;
                    if (j >= strWildcard.Length)
                        return true;

                    // For "a*d" on "abccccd", reaching the star at i = 1 sets n = 2 and m = 2.
                    // Each mismatch against "d" sends i to m and bumps m, until "d" lines up at i
                    // = 6.
                    n = j;
                    m = i + 1;
                    continue;
                }
                else if (strCompare[i] == strWildcard[j] || strWildcard[j] == '?')
                {
                    j++;
                    i++;
                    continue;
                }
                else
                {
                    j = n;
                    i = m++;
                    continue;
                }
            }

            // Trailing stars match the empty rest, so "abc" also matches "abc*".
            while (j < strWildcard.Length && strWildcard[j] == '*')
                j++;

            if (j >= strWildcard.Length)
                return true;

            return false;
        }

        /// <summary>
        /// Uses binary units, each step a factor of 1024, with two decimals above plain bytes: 1536
        /// gives "1.50 KB" and 1023 gives "1023 Bytes".
        /// </summary>
        public static string GetByteFormat(long iNumBytes)
        {
            if (iNumBytes / (1099511627776) >= 1)
            {
                return (iNumBytes / (double)(1099511627776)).ToString("0.00 TB");
            }
            else if (iNumBytes / (1073741824) >= 1)
            {
                return (iNumBytes / (double)(1073741824)).ToString("0.00 GB");
            }
            else if (iNumBytes / (1048576) >= 1)
            {
                return (iNumBytes / (double)1048576).ToString("0.00 MB");
            }
            else if (iNumBytes / (1024) >= 1)
            {
                return (iNumBytes / (double)1024).ToString("0.00 KB");
            }
            else
                return iNumBytes.ToString("0 Bytes");
        }

        /// <summary>
        /// One "*" per point, so 3 gives "***"; zero or a negative rating gives "".
        /// </summary>
        public static string ConvertRatingToString(this int iRating)
        {
            string strRating = string.Empty;
            for (int i = 0; i < iRating; i++)
                strRating += "*";

            return strRating;
        }

        /// <summary>
        /// Replaces each of \ / : * ? " &lt; &gt; | with "_", the characters Windows does not allow
        /// in file names; every other character passes through.
        /// </summary>
        public static string ValidateFilename(string strFilename)
        {
            strFilename = strFilename.Replace('\\', '_');
            strFilename = strFilename.Replace('/', '_');
            strFilename = strFilename.Replace(':', '_');
            strFilename = strFilename.Replace('*', '_');
            strFilename = strFilename.Replace('?', '_');
            strFilename = strFilename.Replace('\"', '_');
            strFilename = strFilename.Replace('<', '_');
            strFilename = strFilename.Replace('>', '_');
            strFilename = strFilename.Replace('|', '_');

            return strFilename;
        }

        /// <summary>
        /// Reads characters through the reader's encoding until a '\0', which is consumed but not
        /// returned. BinaryReader.ReadChar throws EndOfStreamException if the stream ends first.
        /// </summary>
        public static string ReadTerminatedString(System.IO.BinaryReader br)
        {
            StringBuilder sb = new StringBuilder();
            // Any non-null starting value works here; it only makes the loop perform its first
            // read.
            char c = '\n';
            while (c != '\0') // loop until you encounter a null character
            {
                c = br.ReadChar();
                if (c != '\0') // make sure you don't insert the null character
                    sb.Append(c);
            }

            return sb.ToString(); // convert your StringBuilder back to String
        }
    }
}
