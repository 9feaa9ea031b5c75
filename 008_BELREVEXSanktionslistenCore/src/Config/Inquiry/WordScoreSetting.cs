using System.Linq;
using System.Xml.Linq;

namespace BELREVEX.Sanktionslisten.Core.Config.Inquiry
{
  /// <summary>
  /// One score threshold and the factor used at or above it.
  /// </summary>
  public class WordScoreSetting
  {
    public string ElementName => WordScoreSettingXmlElementNames.WordScoreSetting;
    public decimal LwbWordScore { get; set; }
    public decimal ValueFactor { get; set; } = 1M;
    /// <summary>
    /// Bonus is just another view of ValueFactor. For example, a factor of 1.2 is a bonus of 0.2,
    /// and setting Bonus to 0.5 stores 1.5.
    /// </summary>
    public decimal Bonus
    {
      get => ValueFactor - 1M;
      set => ValueFactor = 1M + value;
    }

    #region Methods

    /// <summary>
    /// load the values from a xml element
    /// </summary>
    /// <param name="xml">the xml element containing the values of this instance</param>
    public void FromXml(XElement xml)
    {
      // The explicit conversion throws when the element is missing. Only ValueFactor is stored,
      // since Bonus is derived from it.
      LwbWordScore = (decimal)xml?.Element(WordScoreSettingXmlElementNames.LwbWordScore);
      ValueFactor = (decimal)xml?.Element(WordScoreSettingXmlElementNames.ValueFactor);
    }

    /// <summary>
    /// serialize this instance into a xml element
    /// </summary>
    /// <returns>the xml element</returns>
    public XElement ToXml() =>
      new XElement(
        ElementName,
        new XElement(WordScoreSettingXmlElementNames.LwbWordScore, LwbWordScore),
        new XElement(WordScoreSettingXmlElementNames.ValueFactor, ValueFactor)
        );


    #endregion
  }
}
