using BELREVEX.Sanktionslisten.Core.Config.Inquiry;
using BELREVEX.Sanktionslisten.Core.Config.Reguvis;
using BELREVEX.Sanktionslisten.Core.Resources;
using BELREVEX.Sanktionslisten.Core.Shared.Files;
using System;
using System.IO;
using System.Xml.Linq;

namespace BELREVEX.Sanktionslisten.Core.Config
{
    /// <summary>
    /// The configuration of the program, kept in an XML file in its base folder; without the file
    /// the defaults apply.
    /// </summary>
    public class MainConfig
    {
        public const string FileName = "BELREVEX.Sanktionslisten.Config.xml";

        public InquiryConfig Inquiry { get; } = new InquiryConfig();

        public ReguvisConfig Reguvis { get; } = new ReguvisConfig();

        /// <summary>
        /// Whether the configuration was read from its file.
        /// </summary>
        public bool ConfigExists { get; private set; }

        public static string FilePath => Path.Combine(FolderProvider.GetBaseFolder(), FileName);

        public MainConfig()
        {
            Inquiry.InitDefaults();
            if (!File.Exists(FilePath)) return;
            try
            {
                var xml = XDocument.Load(FilePath).Root;
                if (xml.Element(Inquiry.ElementName) != null)
                {
                    Inquiry.FromXml(xml.Element(Inquiry.ElementName));
                }
                Reguvis.FromXml(xml.Element(ReguvisConfig.ElementName));
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format(StringResources.ReadConfigFileException, FilePath, ex.Message), ex);
            }
            ConfigExists = true;
        }
    }
}
