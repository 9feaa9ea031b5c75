using BELREVEX.Sanktionslisten.Core.Shared.Files;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml.Linq;

namespace BELREVEX.Sanktionslisten.Core.Config.Reguvis
{
    /// <summary>
    /// Where the sanction lists come from (the download server and its account) and where they are
    /// kept on this machine; local folders default to subfolders of the program's base folder.
    /// </summary>
    public class ReguvisConfig
    {
        public const string ElementName = "Reguvis";

        public List<SanctionListConfig> ListTypes { get; } = new List<SanctionListConfig>();

        /// <summary>
        /// Folder of the current list files, one subfolder per list id.
        /// </summary>
        public string LocalDataBasePath { get; set; } = Path.Combine(FolderProvider.GetBaseFolder(), "Data");

        /// <summary>
        /// Folder where downloads are unpacked and checked.
        /// </summary>
        public string LocalTempPath { get; set; } = Path.Combine(FolderProvider.GetBaseFolder(), "Temp");

        /// <summary>
        /// Folder of the downloaded archives, one subfolder per list id.
        /// </summary>
        public string LocalArchivePath { get; set; } = Path.Combine(FolderProvider.GetBaseFolder(), "Archive");

        /// <summary>
        /// Path on the download server below which the lists' download paths lie.
        /// </summary>
        public string DownloadBasePath { get; set; } = string.Empty;

        public string DownloadURL { get; set; } = string.Empty;

        public string Username { get; set; } = string.Empty;

        /// <summary>
        /// The password, encrypted with Shared.Encryption.
        /// </summary>
        public string PasswordEncrypted { get; set; } = string.Empty;

        /// <summary>
        /// Address of the official journal; a list entry's source number is added as query.
        /// </summary>
        public string JournalBaseURL { get; set; } = string.Empty;

        public void FromXml(XElement xml)
        {
            ListTypes.Clear();
            if (xml == null) return;
            LocalDataBasePath = xml.Element(nameof(LocalDataBasePath))?.Value ?? LocalDataBasePath;
            LocalTempPath = xml.Element(nameof(LocalTempPath))?.Value ?? LocalTempPath;
            LocalArchivePath = xml.Element(nameof(LocalArchivePath))?.Value ?? LocalArchivePath;
            DownloadBasePath = xml.Element(nameof(DownloadBasePath))?.Value ?? string.Empty;
            DownloadURL = xml.Element(nameof(DownloadURL))?.Value ?? string.Empty;
            Username = xml.Element(nameof(Username))?.Value ?? string.Empty;
            PasswordEncrypted = xml.Element(nameof(PasswordEncrypted))?.Value ?? string.Empty;
            JournalBaseURL = xml.Element(nameof(JournalBaseURL))?.Value ?? string.Empty;
            foreach (var e in xml.Element(nameof(ListTypes))?.Elements(SanctionListConfig.ElementName) ?? Enumerable.Empty<XElement>())
            {
                var list = new SanctionListConfig();
                list.FromXml(e);
                ListTypes.Add(list);
            }
        }

        public XElement ToXml()
        {
            return new XElement(ElementName,
                new XElement(nameof(LocalDataBasePath), LocalDataBasePath),
                new XElement(nameof(LocalTempPath), LocalTempPath),
                new XElement(nameof(LocalArchivePath), LocalArchivePath),
                new XElement(nameof(DownloadBasePath), DownloadBasePath),
                new XElement(nameof(DownloadURL), DownloadURL),
                new XElement(nameof(Username), Username),
                new XElement(nameof(PasswordEncrypted), PasswordEncrypted),
                new XElement(nameof(JournalBaseURL), JournalBaseURL),
                new XElement(nameof(ListTypes), ListTypes.Select(l => l.ToXml())));
        }
    }
}
