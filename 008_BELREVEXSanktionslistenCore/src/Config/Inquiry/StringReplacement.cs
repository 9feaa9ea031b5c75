/*
 * Holds one find-and-replace text pair and converts it to and from an XML element. The element's
 * name comes from StringReplacementXmlElementNames, with Find and ReplaceWith as child elements.
 */
using BELREVEX.Sanktionslisten.Core.Main.Inquiry;
using BELREVEX.Sanktionslisten.Core.Main.Inquiry.Listing;
using BELREVEX.Sanktionslisten.Core.Main.Inquiry.Matching;
using MoreLinq;
using System.Xml.Linq;

namespace BELREVEX.Sanktionslisten.Core.Config.Inquiry
{
    public class StringReplacement
    {
        public string Find { get; set; }
        public string ReplaceWith { get; set; }
        public string ElementName
        {
            get
            {
                return StringReplacementXmlElementNames.StringReplacement;
            }
        }
        public void FromXml(XElement xml)
        {
            // Both child elements must exist; a missing one causes a NullReferenceException when
            // reading Value.
            this.Find = xml.Element("Find").Value;
            this.ReplaceWith = xml.Element("ReplaceWith").Value;
        }
        public XElement ToXml()
        {
            return new XElement(this.ElementName,
                        new XElement("Find", this.Find),
                        new XElement("ReplaceWith", this.ReplaceWith)
                    );
        }
    }
}
