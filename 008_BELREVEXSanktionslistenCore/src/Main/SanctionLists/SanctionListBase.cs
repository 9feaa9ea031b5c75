/*
 * Holds the per-list settings shared by sanction list types: identifier, display name, file
 * prefix, download path, the CommEnExtendsComm flag and Enabled. Both constructors are internal,
 * so only this assembly creates instances. The copying constructor lets a derived list such as
 * SanctionList take over all settings from a configured instance.
 */
namespace BELREVEX.Sanktionslisten.Core.Main.SanctionLists
{
    public abstract class SanctionListBase
    {
        private string _id;
        public string ListId
        {
            get { return _id; }
            internal set { _id = value; }
        }

        private string displayName;
        public string DisplayName
        {
            get { return displayName; }
            internal set { displayName = value; }
        }

        private string fileNamePrefix;
        internal string FileNamePrefix
        {
            get { return fileNamePrefix; }
            set { fileNamePrefix = value; }
        }

        private string downloadPath;
        internal string DownloadPath
        {
            get { return downloadPath; }
            set { downloadPath = value; }
        }

        private bool commEnExtendsComm;
        /// <summary>
        /// SanctionList.ParseHeader reads this to decide whether remark text is appended to an
        /// entity's Description.
        /// </summary>
        internal bool CommEnExtendsComm
        {
            get { return commEnExtendsComm; }
            set { commEnExtendsComm = value; }
        }

        /// <summary>
        /// A list counts as enabled unless it is switched off.
        /// </summary>
        private bool enabled = true;
        public bool Enabled
        {
            get { return enabled; }
            set { enabled = value; }
        }

        /// <summary>
        /// Copies each setting one by one. A new setting has to be added here too, or lists built
        /// from a clone source will lose it.
        /// </summary>
        internal SanctionListBase(SanctionListBase cloneSource)
        {
            ListId = cloneSource.ListId;
            DisplayName = cloneSource.DisplayName;
            FileNamePrefix = cloneSource.FileNamePrefix;
            DownloadPath = cloneSource.DownloadPath;
            CommEnExtendsComm = cloneSource.CommEnExtendsComm;
            Enabled = cloneSource.Enabled;
        }

        internal SanctionListBase()
        {
        }
    }
}
