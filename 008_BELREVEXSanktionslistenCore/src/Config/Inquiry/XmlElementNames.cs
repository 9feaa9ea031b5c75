/*
 * String constants for the element names under which the inquiry settings are written to and read
 * from XML, grouped by the settings class they belong to. A name shared by a container and its
 * items is defined once and referenced, so both stay equal.
 */
namespace BELREVEX.Sanktionslisten.Core.Config.Inquiry
{
  /// <summary>
  /// Element names of the inquiry settings in the configuration file.
  /// </summary>
  public static class InquiryConfigXmlElementNames
  {
    public const string Config = "InquiryConfig";
    public const string RequiredMatchPercentage = "RequiredMatchPercentage";
    public const string CommonWordValueFactor = "CommonWordValueFactor";
    public const string MaxWordLengthDistanceFactor = "MaxWordLengthDistanceFactor";
    public const string SubStringReplacements = "SubStringReplacements";
  }

  public static class CommonWordsXmlElementNames
  {
    public const string Word = "Word";
  }

  public static class StringReplacementXmlElementNames
  {
    public const string StringReplacement = "StringReplacement";
  }

  /// <summary>
  /// A synonym group is read back by SynonymWordContainer as a "Child" element.
  /// </summary>
  public static class SynonymWordsItemXmlElementNames
  {
    public const string SynonymWords = "Child";
    public const string Words = "Word";
  }

  public static class WordLengthSettingXmlElementNames
  {
    public const string WordLengthSetting = "WordLengthSetting";
    public const string WordLength = "WordLength";
    public const string ValueFactor = "ValueFactor";
  }

  public static class WordLengthSettingsXmlElementNames
  {
    public const string WordLengthSettings = "WordLengthSettings";
    /// <summary>
    /// Bound to the single setting's name, so the container looks for exactly the elements each
    /// setting writes.
    /// </summary>
    public const string WordLengthSetting = WordLengthSettingXmlElementNames.WordLengthSetting;
  }

  public static class WordScoreSettingXmlElementNames
  {
    public const string WordScoreSetting = "WordScoreSetting";
    /// <summary>
    /// ValueFactor also appears in the word length settings; each is read inside its own parent
    /// element, so the names do not collide.
    /// </summary>
    public const string LwbWordScore = "LwbWordScore";
    public const string ValueFactor = "ValueFactor";
  }

  public static class WordScoreSettingsXmlElementNames
  {
    public const string WordScoreSettings = "WordScoreSettings";
    /// <summary>
    /// Same pattern as WordLengthSettings: the container reuses the single setting's constant.
    /// </summary>
    public const string WordScoreSetting = WordScoreSettingXmlElementNames.WordScoreSetting;
  }
}
