using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;

namespace BELREVEX.Sanktionslisten.Core.Config.Inquiry
{
  /// <summary>
  /// Holds the factors applied to a word by its length. Items are kept in ascending word length
  /// after loading.
  /// </summary>
  public class WordLengthSettingsContainer
  {
    public string ElementName => WordLengthSettingsXmlElementNames.WordLengthSettings;
    public List<WordLengthSetting> Items { get; internal set; }
    #region contructors
    public WordLengthSettingsContainer()
    {
      Items = new List<WordLengthSetting>();
    }
    #endregion

    #region Methods

    /// <summary>
    /// initialize with default values
    /// </summary>
    public void InitDefaults()
    {
      // Defaults: one-letter words count nothing, two-letter words half, three-letter words fully.
      Items.Clear();
      Items.Add(new WordLengthSetting() { WordLength = 1, ValueFactor = 0m });
      Items.Add(new WordLengthSetting() { WordLength = 2, ValueFactor = 0.5m });
      Items.Add(new WordLengthSetting() { WordLength = 3, ValueFactor = 1 });
    }
    /// <summary>
    /// load the values from a xml element
    /// </summary>
    /// <param name="xml">the xml element containing the values of this instance</param>
    public void FromXml(XElement xml)
    {
      // Cleared before the null check, so a missing element leaves the list empty rather than
      // keeping the defaults.
      Items.Clear();
      if (xml == null) return;
      foreach (var e in xml.Elements(WordLengthSettingsXmlElementNames.WordLengthSetting))
      {
        var val = new WordLengthSetting();
        val.FromXml(e);
        Items.Add(val);
      }
      // Sorted ascending by length so the XML order of entries does not matter.
      Items = Items.OrderBy(i => i.WordLength).ToList();
    }

    /// <summary>
    /// serialize this instance into a xml element
    /// </summary>
    /// <returns>the xml element</returns>
    public XElement ToXml() =>
      new XElement(
        ElementName,
        Items.Select(i => i.ToXml())
        );
    #endregion
  }
}
