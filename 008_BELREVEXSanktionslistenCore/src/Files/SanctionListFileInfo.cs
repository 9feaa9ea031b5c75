/*
 * Holds a list file's path, timestamps and number, all read once when the instance is created. A
 * later change to the file only shows up in a new instance.
 */
using System;
using System.IO;

namespace BELREVEX.Sanktionslisten.Core.Files
{
    public class SanctionListFileInfo
    {
        private string _FilePath;
        public string FilePath { get { return _FilePath; } private set { _FilePath = value; } }
        public string FileName { get { return Path.GetFileName(FilePath); } }
        
        private readonly DateTime _DownloadDate;
        public DateTime DownloadDate { get { return _DownloadDate; } }
        
        private DateTime _FileDate;
        public DateTime FileDate { get { return _FileDate; } private set { _FileDate = value; } }

        private int _FileNumber;
        public int FileNumber { get { return _FileNumber; } private set { _FileNumber = value; } }

        internal SanctionListFileInfo(string path)
        {
            this.FilePath = path;
            this.FileDate = File.GetLastWriteTime(path);
            this._DownloadDate = File.GetCreationTime(path);
            // The number is the last run of digits in the name without its extension, so
            // "list_2041.xml" gives 2041, and a name with no digits gives 0. The provider treats
            // the file with the highest number as the current one.
            this.FileNumber = SanctionListFileProvider.ExtractNumber(this.FileName);
        }
    }
}
