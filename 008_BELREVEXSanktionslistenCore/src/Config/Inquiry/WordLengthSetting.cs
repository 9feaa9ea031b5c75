using System.Linq;
using System.Xml.Linq;

namespace BELREVEX.Sanktionslisten.Core.Config.Inquiry
{
  /// <summary>
  /// One length-to-factor pair, for example length 2 with factor 0.5 halves that word's weight.
  /// </summary>
  public class WordLengthSetting
  {
    public string ElementName => WordLengthSettingXmlElementNames.WordLengthSetting;
    public int WordLength { get; set; }
    public decimal ValueFactor { get; set; }

    #region Methods

    /// <summary>
    /// load the values from a xml element
    /// </summary>
    /// <param name="xml">the xml element containing the values of this instance</param>
    public void FromXml(XElement xml)
    {
      // The explicit XElement conversion throws when the element is missing. The text must be an
      // invariant-format integer.
      WordLength = (int)xml?.Element(WordLengthSettingXmlElementNames.WordLength);
      // Read as an invariant-format decimal, matching what ToXml writes.
      ValueFactor = (decimal)xml?.Element(WordLengthSettingXmlElementNames.ValueFactor);
    }

    /// <summary>
    /// serialize this instance into a xml element
    /// </summary>
    /// <returns>the xml element</returns>
    public XElement ToXml() =>
      new XElement(
        ElementName,
        new XElement(WordLengthSettingXmlElementNames.WordLength, WordLength),
        new XElement(WordLengthSettingXmlElementNames.ValueFactor, ValueFactor)
        );


    #endregion
  }
}
