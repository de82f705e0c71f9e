using System.Collections.Generic;

namespace MyMediaPlayer.Net
{
    /// <summary>
    /// frmAudioProperties for several files: a row keeps its value only when every file has the
    /// same one, else it is blank.
    /// </summary>
    public class frmGroupAudioProperties : frmAudioProperties
    {
        public frmGroupAudioProperties(List<string> filenames)
        {
            Text = string.Format("Properties of {0} Files", filenames.Count);

            string[] strShared = GetValues(filenames[0]);
            for (int iFile = 1; iFile < filenames.Count; iFile++)
            {
                string[] strValues = GetValues(filenames[iFile]);

                for (int iField = 0; iField < strShared.Length; iField++)
                {
                    if (strShared[iField] != strValues[iField])
                        strShared[iField] = string.Empty;
                }
            }

            ShowValues(strShared);
        }
    }
}
