using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;

namespace BELREVEX.Sanktionslisten.Core.Config.Inquiry
{
  /// <summary>
  /// Words that occur in many names (legal forms, articles, conjunctions); they weigh less in a
  /// match, by CommonWordValueFactor. Kept lower case.
  /// </summary>
  public class CommonWordsContainer
  {
    public string ElementName => "CommonWordsContainer";
    public List<string> Words { get; private set; } = new List<string>();

    /// <summary>
    /// initialize with default values
    /// </summary>
    public void InitDefaults()
    {
      Words = new List<string>()
      {
        "ag", "gmbh", "mbh", "kg", "ohg", "ug", "ek", "ev", "co", "und", "der", "die", "das", "von",
        "ltd", "llc", "inc", "corp", "plc", "sa", "sro", "spzoo", "bv", "nv", "and", "the", "of",
      };
    }

    /// <summary>
    /// load the values from a xml element
    /// </summary>
    /// <param name="xml">the xml element containing the values of this instance</param>
    public void FromXml(XElement xml)
    {
      Words.Clear();
      if (xml == null) return;
      Words.AddRange(xml.Elements(CommonWordsXmlElementNames.Word).Select(e => e.Value.ToLower().Trim()));
    }

    /// <summary>
    /// serialize this instance into a xml element
    /// </summary>
    /// <returns>the xml element</returns>
    public XElement ToXml() => new XElement(ElementName, Words.Select(w => new XElement(CommonWordsXmlElementNames.Word, w)));
  }
}
