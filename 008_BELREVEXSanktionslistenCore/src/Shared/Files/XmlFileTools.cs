using System.Xml.Linq;

namespace BELREVEX.Sanktionslisten.Core.Shared.Files
{
    public static class XmlFileTools
    {
        /// <summary>
        /// Writes the element as the root of a UTF-8 XML file, replacing an existing file.
        /// </summary>
        public static void SaveXml(XElement xml, string path)
        {
            new XDocument(new XDeclaration("1.0", "utf-8", null), xml).Save(path);
        }
    }
}
