using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;

namespace BELREVEX.Sanktionslisten.Core.Config.Inquiry
{
  /// <summary>
  /// Represents synonyms for one word
  /// </summary>
  public class SynonymWordsItem
  {
    #region Properties



    /// <summary>
    /// The synonym words
    /// </summary>
    public List<string> Words { get; internal set; }

    /// <summary>
    /// the word from the synonyms that shall be the replacement for all other words
    /// </summary>
    public string ReplaceWord => Words?.OrderBy(w => w.Length).First();
    #endregion Properties

    /// <summary>
    /// constructor
    /// will initialize the synonyms
    /// </summary>
    public SynonymWordsItem()
    {
      Words = new List<string>();
    }

    #region Methods

    /// <summary>
    /// load the values from a xml element
    /// </summary>
    /// <param name="xml">the xml element containing the values of this instance</param>
    public void FromXml(XElement xml)
    {
      // Appended words are lowercased and trimmed, so lookups against them must use the same
      // normalization.
      foreach (var e in xml.Elements(SynonymWordsItemXmlElementNames.Words)) Words.Add(e.Value.ToLower().Trim());
      // Sorting keeps the serialized order stable no matter the order in the XML.
      Words.Sort();
    }

    /// <summary>
    /// load the words from a string representation
    /// </summary>
    /// <param name="value">the serialized string containing the words</param>
    /// <param name="delimiter">the delimiter used to break the value into the words</param>
    public void FromString(string value, string delimiter)
    {
      // Replaces the whole list. Empty pieces are dropped before trimming, so a whitespace-only
      // piece survives as an empty word.
      Words = value.Split(new[] { delimiter }, StringSplitOptions.RemoveEmptyEntries).Select(w => w.ToLower().Trim()).ToList();
      // Sorted like the XML path, so both load paths give the same order.
      Words.Sort();
    }

    /// <summary>
    /// serialize this instance into a xml element
    /// </summary>
    /// <returns>the xml element</returns>
    public XElement ToXml() => new XElement(SynonymWordsItemXmlElementNames.SynonymWords, Words.Select(w => new XElement(SynonymWordsItemXmlElementNames.Words, w)));

    /// <summary>
    /// join all synonym words with the delimiter
    /// </summary>
    /// <param name="delimiter">the delimiter</param>
    /// <returns>the joined string of the synonym words</returns>
    public string ToString(string delimiter)
    {
      // An empty list yields an empty string.
      return string.Join(delimiter, Words);
    }
    #endregion Methods
  }
}
