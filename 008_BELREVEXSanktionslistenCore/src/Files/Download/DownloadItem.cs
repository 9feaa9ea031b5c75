using BELREVEX.Sanktionslisten.Core.Config.Reguvis;
using BELREVEX.Sanktionslisten.Core.Resources;
using BELREVEX.Sanktionslisten.Core.Tools;
using System;
using System.IO;

namespace BELREVEX.Sanktionslisten.Core.Files.Download
{
    /// <summary>
    /// One list's download state: where the file comes from, where it is staged and installed, and
    /// how the attempt ended.
    /// </summary>
    public class DownloadItem : SanctionListConfig
    {
        private string _LocalTempPath;
        private string _LocalBasePath;
        private string _LocalArchivePath;
        private string _DownloadBasePath;
        private readonly ReguvisConfig _BaseConfig;

        public SanctionListFileInfo CurrentFileInfo {get; private set;}
        public bool DownloadRequired {get; internal set;}

        /// <summary>
        /// Any non-blank message counts as an error, so Reset has to clear the message to clear the
        /// error.
        /// </summary>
        public bool Error { get { return !String.IsNullOrWhiteSpace(ErrorMessage); } }
        
        private string _ErrorMessage = string.Empty;
        public string ErrorMessage { get { return _ErrorMessage; } internal set { _ErrorMessage = value; } }
        
        private int _DownloadFileSize = 0;
        internal int DownloadFileSize { get { return _DownloadFileSize; } set { _DownloadFileSize = value; } }

        public bool DownloadSucceeded { get; internal set; }

        private string _FileName;
        internal string FileName { get { return _FileName; } set { _FileName = value; } }

        /// <summary>
        /// Name of the newest list file on the server, as its index names it.
        /// </summary>
        internal string NewFileName { get { return FileName; } set { FileName = value; } }
        internal int NewFileNumber { get { return SanctionListFileProvider.ExtractNumber(NewFileName); } }

        /// <summary>
        /// Path of the file on the server: the list file is delivered zipped, under its name with
        /// ".zip".
        /// </summary>
        internal string Path { get { return System.IO.Path.ChangeExtension(DownloadFileName, ".zip"); } }
        internal string DownloadZipFilePath { get { return System.IO.Path.Combine(_LocalTempPath, ListId, System.IO.Path.GetFileName(Path)); } }
        /// <summary>
        /// Where the download is unpacked and checked: a subfolder of the list's temp folder.
        /// </summary>
        internal string ExtractFolder { get { return System.IO.Path.Combine(_LocalTempPath, ListId, DestinationFolder); } }
        /// <summary>
        /// The list's data folder, which GetLatestSanctionListFileInfo reads; it holds only the
        /// current file.
        /// </summary>
        internal string ArchivePath { get { return DownloadFolder; } }
        internal string ArchiveZipFilePath { get { return System.IO.Path.ChangeExtension(SourceFilePath, ".zip"); } }

        /// <summary>
        /// Archive copy of the file, placed in a per-list subfolder.
        /// </summary>
        internal string SourceFilePath { get { return System.IO.Path.Combine(_LocalArchivePath, ListId, FileName); } }
        internal string DestinationFilePath { get { return System.IO.Path.Combine(DestinationFolder, FileName); } }
        /// <summary>
        /// Temp staging folder, per list, separate from the data folder that
        /// GetLatestSanctionListFileInfo reads; the downloader sets it to a folder per file.
        /// </summary>
        internal string DestinationFolder { get; set; }
        
        internal Uri DownloadURL { get; set; }
        internal string DownloadFolder { get { return System.IO.Path.Combine(_LocalBasePath, ListId); } }
        /// <summary>
        /// Joins only the non-empty parts with "/", so an empty base path or DownloadPath adds no
        /// extra slash.
        /// </summary>
        internal string DownloadFileName { get { return StringTools.AssembleNonEmpty("/", _DownloadBasePath, DownloadPath, FileName); } }

        internal DownloadItem(SanctionListConfig listConfig, ReguvisConfig baseConfig) : base(listConfig)
        {
            _LocalTempPath = baseConfig.LocalTempPath;
            _LocalBasePath = baseConfig.LocalDataBasePath;
            _LocalArchivePath = baseConfig.LocalArchivePath;
            _DownloadBasePath = baseConfig.DownloadBasePath;
            _BaseConfig = baseConfig;
            DestinationFolder = System.IO.Path.Combine(_LocalTempPath, ListId);

            // Can be null when no local file exists yet for this list.
            ReloadCurrentFileInfo(baseConfig);
        }

        public string StatusMessage
        {
            // Order sets priority: an error wins over success, and success wins over the
            // update-available notice.
            get { 
                if (!String.IsNullOrWhiteSpace(ErrorMessage))
                    return ErrorMessage;

                if (DownloadSucceeded)
                    return StringResources.SLFileInfoDownloadSuccessful;

                if (DownloadRequired)
                    return StringResources.SLFileInfoUpdateAvailable;
                
                return StringResources.SLFileInfoNoUpdateAvailable;
            }
        }
        
        internal void ReloadCurrentFileInfo(ReguvisConfig c)
        {
            CurrentFileInfo = SanctionListFileProvider.GetLatestSanctionListFileInfo(c, this);
        }

        /// <summary>
        /// Clears the outcome of an earlier run and reads the current local file again.
        /// </summary>
        internal void RefreshFileInfos()
        {
            Reset();
            ReloadCurrentFileInfo(_BaseConfig);
        }

        /// <summary>
        /// Takes up the file that has just been installed.
        /// </summary>
        internal void ExecuteProcedureAndRefresh(ReguvisConfig c)
        {
            ReloadCurrentFileInfo(c);
        }
        
        /// <summary>
        /// Clears the outcome flags only; CurrentFileInfo, FileName and DownloadURL stay as they
        /// were.
        /// </summary>
        internal void Reset()
        {
            this.DownloadRequired = false;
            this.DownloadSucceeded = false;
            this.ErrorMessage = string.Empty;
        }
    }
}
