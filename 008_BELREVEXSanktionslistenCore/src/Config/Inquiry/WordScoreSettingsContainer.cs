using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;

namespace BELREVEX.Sanktionslisten.Core.Config.Inquiry
{
  /// <summary>
  /// Holds the factors applied by a word's match score. Each entry gives a lower bound and its
  /// factor, ordered highest bound first after loading.
  /// </summary>
  public class WordScoreSettingsContainer
  {
    public string ElementName => WordScoreSettingsXmlElementNames.WordScoreSettings;
    public List<WordScoreSetting> Items { get; internal set; }
    #region contructors
    public WordScoreSettingsContainer()
    {
      Items = new List<WordScoreSetting>();
    }
    #endregion

    #region Methods

    /// <summary>
    /// initialize with default values
    /// </summary>
    public void InitDefaults()
    {
      Items.Clear();
      // The default thresholds are listed from high to low, the same order FromXml produces. A
      // score of 0.95 meets 0.9 but not 0.99.
      Items.Add(new WordScoreSetting() { LwbWordScore = 0.99m, ValueFactor = 1.5m });
      Items.Add(new WordScoreSetting() { LwbWordScore = 0.9m, ValueFactor = 1.2m });
      Items.Add(new WordScoreSetting() { LwbWordScore = 0.8m, ValueFactor = 1.1m });
    }
    /// <summary>
    /// load the values from a xml element
    /// </summary>
    /// <param name="xml">the xml element containing the values of this instance</param>
    public void FromXml(XElement xml)
    {
      // Cleared before the null check, so a missing element leaves no thresholds at all.
      Items.Clear();
      if (xml == null) return;
      foreach (var e in xml.Elements(WordScoreSettingsXmlElementNames.WordScoreSetting))
      {
        var val = new WordScoreSetting();
        val.FromXml(e);
        Items.Add(val);
      }
      // Sorted descending so a scan from the start meets the strictest bound first.
      Items = Items.OrderByDescending(i => i.LwbWordScore).ToList();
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
