/*
 * Keeps a list of find/replace pairs under an XML element name chosen by the caller. Add appends
 * without sorting, while FromXml clears the list, reads every replacement child and sorts by Find,
 * so the order depends on which method filled it last.
 */
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;

namespace BELREVEX.Sanktionslisten.Core.Config.Inquiry
{
  public class StringReplacementContainer
  {
    public List<StringReplacement> Replacements { get; private set; }
    private readonly string _Name;
    public string ElementName => _Name;
    public StringReplacementContainer(string name)
    {
      Replacements = new List<StringReplacement>();
      _Name = name;
    }
    public void Add(string find, string replace)
    {
      Replacements.Add(
        new StringReplacement()
        {
          Find = find,
          ReplaceWith = replace
        }
        );
    }

    public void FromXml(XElement xml)
    {
      Replacements.Clear();
      if (xml == null) return;
      foreach (var e in xml.Elements(StringReplacementXmlElementNames.StringReplacement))
      {
        var item = new StringReplacement();
        item.FromXml(e);
        Replacements.Add(item);
      }
      // OrderBy is stable, so entries with the same Find keep their XML order, and the default
      // string comparer makes the order culture-dependent.
      Replacements = Replacements.OrderBy(ssr => ssr.Find).ToList();
    }

    public XElement ToXml()
    {
      XElement xml = new XElement(ElementName);
      Replacements.ForEach(r => xml.Add(r.ToXml()));
      return xml;
    }
  }
}
