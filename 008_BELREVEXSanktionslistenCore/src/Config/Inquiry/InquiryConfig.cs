/*
 * Holds the tuning values for inquiries (a required match percentage, two decimal factors, word
 * length and word score tables, common words, synonyms, substring replacements and separator
 * characters) and moves them to and from XML. The constructor sets only the three scalar values
 * and the separators, so the containers start empty until InitDefaults or FromXml fills them.
 * FromXml reads each scalar by element name and passes each child element to the matching
 * container's own FromXml. Callers reach the containers through getter-only properties and change
 * their contents in place.
 */
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Xml.Linq;

namespace BELREVEX.Sanktionslisten.Core.Config.Inquiry
{
  public class InquiryConfig
  {

    #region Constants
    /// <summary>
    /// Both defaults are shared by the constructor and InitDefaults, and the second one is also the
    /// fallback FromXml uses when its XML value is missing or cannot be parsed.
    /// </summary>
    private static readonly decimal DEFAULT_COMMON_WORD_VALUE_FACTOR = 0.1m;
    private static readonly decimal DEFAULT_MAX_WORD_LENGTH_DISTANCE_FACTOR = 0.4m;
    #endregion

    #region Private Fields
    private int _requiredMatchPercentage;
    private decimal _commonWordValueFactor;
    private decimal _maxWordLengthDistanceFactor;

    private readonly WordLengthSettingsContainer _wordLengthSettings;
    private readonly WordScoreSettingsContainer _wordScoreSettings;
    private readonly CommonWordsContainer _commonWords;
    private readonly SynonymWordContainer _synonymWords;
    private StringReplacementContainer _subStringReplacements;
    private readonly List<char> _separatorChars;
    #endregion

    #region Constructors
    public InquiryConfig()
    {
      // This 70 must match the value InitDefaults restores, so change both together.
      _requiredMatchPercentage = 70;
      _commonWordValueFactor = DEFAULT_COMMON_WORD_VALUE_FACTOR;
      _maxWordLengthDistanceFactor = DEFAULT_MAX_WORD_LENGTH_DISTANCE_FACTOR;
      _wordLengthSettings = new WordLengthSettingsContainer();
      _wordScoreSettings = new WordScoreSettingsContainer();
      _commonWords = new CommonWordsContainer();
      _synonymWords = new SynonymWordContainer();
      // The replacement container takes its XML element name from the caller, so the name is fixed
      // here.
      _subStringReplacements = new StringReplacementContainer(InquiryConfigXmlElementNames.SubStringReplacements);
      // The separators are punctuation, quotes, tab, carriage return and line feed; the space is
      // not among them.
      _separatorChars = new List<char>() { ',', '.', ':', ';', '-', '/', '_', '\\', '\'', '"', '\t', '\r', '\n' };
    }
    #endregion

    #region Public Properties
    public int RequiredMatchPercentage
    {
      get => _requiredMatchPercentage;
      set => _requiredMatchPercentage = value;
    }
    public decimal CommonWordValueFactor
    {
      get => _commonWordValueFactor;
      set => _commonWordValueFactor = value;
    }

    public decimal MaxWordLengthDistanceFactor
    {
      get => _maxWordLengthDistanceFactor;
      set => _maxWordLengthDistanceFactor = value;
    }

    public WordLengthSettingsContainer WordLengthSettings => _wordLengthSettings;

    public WordScoreSettingsContainer WordScoreSettings => _wordScoreSettings;


    public CommonWordsContainer CommonWords => _commonWords;

    internal List<char> SeparatorChars => _separatorChars;

    public SynonymWordContainer SynonymWords => _synonymWords;
    public StringReplacementContainer SubStringReplacements
    {
      get => _subStringReplacements;
      private set => _subStringReplacements = value;
    }
    #endregion

    /// <summary>
    /// ToXml uses this as the root element name, but FromXml never checks it and reads the children
    /// of whatever element it is given.
    /// </summary>
    public string ElementName => InquiryConfigXmlElementNames.Config;


    #region Methods

    /// <summary>
    /// initialize this instance with default values
    /// </summary>
    public void InitDefaults()
    {
      CommonWordValueFactor = DEFAULT_COMMON_WORD_VALUE_FACTOR;
      MaxWordLengthDistanceFactor = DEFAULT_MAX_WORD_LENGTH_DISTANCE_FACTOR;
      RequiredMatchPercentage = 70;
      WordLengthSettings.InitDefaults();
      WordScoreSettings.InitDefaults();
      // Clearing first makes InitDefaults repeatable: two calls leave four replacements, not
      // eight. Unlike after FromXml, these entries stay in insertion order rather than sorted by
      // Find.
      SubStringReplacements.Replacements.Clear();

      SubStringReplacements.Add("sp.z.o.o.","spzoo");
      SubStringReplacements.Add("s.r.o", "sro");
      SubStringReplacements.Add("e.k.", "ek");
      // Both spellings, with and without the space, get the same replacement "ek".
      SubStringReplacements.Add("e. k.","ek");
      CommonWords.InitDefaults();
      SynonymWords.InitDefaults();

    }

    /// <summary>
    /// load the settings from a xml element
    /// </summary>
    /// <param name="xml">the xml element containing the values of this instance</param>
    public void FromXml(XElement xml)
    {
      // The explicit XElement casts require the element: a missing element, or a null xml, gives
      // null and the cast throws, and a non-numeric value fails conversion.
      RequiredMatchPercentage = (int)xml?.Element(InquiryConfigXmlElementNames.RequiredMatchPercentage);
      CommonWordValueFactor = (decimal)xml?.Element(InquiryConfigXmlElementNames.CommonWordValueFactor);
      // Only this factor has a fallback. TryParse with just AllowDecimalPoint and invariant
      // culture accepts "0.35" but rejects "-0.35", "1,5", surrounding spaces or an empty element,
      // and any rejected or missing value becomes 0.4.
      MaxWordLengthDistanceFactor = decimal.TryParse(xml?.Element(InquiryConfigXmlElementNames.MaxWordLengthDistanceFactor)?.Value, NumberStyles.AllowDecimalPoint, CultureInfo.InvariantCulture, out var mwldf) ? mwldf : DEFAULT_MAX_WORD_LENGTH_DISTANCE_FACTOR;
      // Each container clears its list before reading, so for word lengths, word scores and
      // replacements a missing child element leaves the list empty instead of restoring defaults.
      WordLengthSettings.FromXml(xml.Element(WordLengthSettings.ElementName));
      WordScoreSettings.FromXml(xml.Element(WordScoreSettings.ElementName));
      CommonWords.FromXml(xml.Element(CommonWords.ElementName));
      SynonymWords.FromXml(xml.Element(SynonymWords.ElementName));
      SubStringReplacements.FromXml(xml.Element(SubStringReplacements.ElementName));
    }

    /// <summary>
    /// serialize this instance into a xml element
    /// </summary>
    /// <returns>the xml element</returns>
    public XElement ToXml() =>
      new XElement(
        ElementName,
        new XElement(InquiryConfigXmlElementNames.RequiredMatchPercentage, RequiredMatchPercentage.ToString()),
        new XElement(InquiryConfigXmlElementNames.CommonWordValueFactor, CommonWordValueFactor.ToString(CultureInfo.InvariantCulture)),
        new XElement(InquiryConfigXmlElementNames.MaxWordLengthDistanceFactor, MaxWordLengthDistanceFactor.ToString(CultureInfo.InvariantCulture)),
        new XElement(CommonWords.ToXml()),
        new XElement(SynonymWords.ToXml()),
        new XElement(SubStringReplacements.ToXml()),
        new XElement(WordLengthSettings.ToXml()),
        new XElement(WordScoreSettings.ToXml())
        );
    #endregion Methods
  }
}
