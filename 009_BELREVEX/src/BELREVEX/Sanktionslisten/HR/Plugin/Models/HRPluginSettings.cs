using Belrevex.Essentials.crypto;
using Belrevex.HR.Core.Models;
using BELREVEX.Sanktionslisten.Core.Shared.Files;
using System.IO;
using System.Xml.Linq;

namespace BELREVEX.Sanktionslisten.HR.Plugin.Models
{
    /// <summary>
    /// The settings of the HR plugin: its HR connections and the PriteBex database. They are kept
    /// as XML in the program's plugin folder.
    /// </summary>
    public class HRPluginSettings
    {
        public static string FilePath => Path.Combine(FolderProvider.GetPluginsFolder(), "BELREVEX.Sanktionslisten.HR.Plugin.xml");

        public HRApiConnectionContainer Connections { get; set; } = new HRApiConnectionContainer();

        public SageHRSQLConfig PriteBex { get; set; } = new SageHRSQLConfig();

        /// <summary>
        /// Reads the settings file; without one, the settings are empty.
        /// </summary>
        public static HRPluginSettings Load()
        {
            var result = new HRPluginSettings();
            if (!File.Exists(FilePath))
            {
                return result;
            }
            var root = XElement.Load(FilePath);
            result.Connections = HRApiConnectionContainer.FromXML(root);
            var db = root.Element("PriteBex");
            if (db != null)
            {
                result.PriteBex.SageServerName = (string)db.Element("SageServerName");
                result.PriteBex.SagePort = (int?)db.Element("SagePort") ?? 0;
                result.PriteBex.SageUser = (string)db.Element("SageUser");
                result.PriteBex.SagePassword = ((string)db.Element("SagePassword")).DecryptString();
            }
            return result;
        }

        /// <summary>
        /// Writes the settings file; the passwords are written encrypted.
        /// </summary>
        public void Save()
        {
            Directory.CreateDirectory(Path.GetDirectoryName(FilePath));
            new XElement("HRPluginSettings",
                this.Connections.ToXml(),
                new XElement("PriteBex",
                    new XElement("SageServerName", this.PriteBex.SageServerName),
                    new XElement("SagePort", this.PriteBex.SagePort),
                    new XElement("SageUser", this.PriteBex.SageUser),
                    new XElement("SagePassword", this.PriteBex.SagePassword.EncryptString()))).Save(FilePath);
        }
    }
}
