/*
 * Reads and writes the settings of one list type as a SanctionList element whose children carry
 * the inherited properties by name; ReguvisConfig creates one for each such element under
 * ListTypes.
 */
using BELREVEX.Sanktionslisten.Core.Main.SanctionLists;
using System;
using System.Xml.Linq;

namespace BELREVEX.Sanktionslisten.Core.Config.Reguvis
{
    /// <summary>
    /// The settings of one sanction list type: its id, name, file name prefix and download folder.
    /// </summary>
    public class SanctionListConfig : SanctionListBase
    {
        public const string ElementName = "SanctionList";

        public SanctionListConfig()
        {
        }

        public SanctionListConfig(SanctionListConfig cloneSource) : base(cloneSource)
        {
        }

        public void FromXml(XElement xml)
        {
            // Without a ListId element, reading fails with an exception. A missing DisplayName
            // falls back to the id, and the other missing strings fall back to empty.
            ListId = xml.Element(nameof(ListId)).Value;
            DisplayName = xml.Element(nameof(DisplayName))?.Value ?? ListId;
            FileNamePrefix = xml.Element(nameof(FileNamePrefix))?.Value ?? string.Empty;
            DownloadPath = xml.Element(nameof(DownloadPath))?.Value ?? string.Empty;
            // Convert.ToBoolean gives false for a missing element, while a missing Enabled
            // defaults to true. Text other than true or false throws a FormatException in either
            // line.
            CommEnExtendsComm = Convert.ToBoolean(xml.Element(nameof(CommEnExtendsComm))?.Value);
            Enabled = (bool?)xml.Element(nameof(Enabled)) ?? true;
        }

        public XElement ToXml()
        {
            return new XElement(ElementName,
                new XElement(nameof(ListId), ListId),
                new XElement(nameof(DisplayName), DisplayName),
                new XElement(nameof(FileNamePrefix), FileNamePrefix),
                new XElement(nameof(DownloadPath), DownloadPath),
                new XElement(nameof(CommEnExtendsComm), CommEnExtendsComm),
                new XElement(nameof(Enabled), Enabled));
        }
    }
}
