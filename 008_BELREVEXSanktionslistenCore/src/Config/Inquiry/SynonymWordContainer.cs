/*
 * Keeps a list of synonym word groups, each a SynonymWordsItem. The list can be filled from XML,
 * from newline-separated text or from built-in defaults, and written back out as XML or text. XML
 * and text loading replace the whole list and sort the groups by their first word. Add and
 * InitDefaults append groups in call order without sorting.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;

namespace BELREVEX.Sanktionslisten.Core.Config.Inquiry
{
    public class SynonymWordContainer
    {
        /// <summary>
        /// The setter is private, but InitDefaults assigns a new list, so any reference to the old
        /// list taken earlier no longer sees changes.
        /// </summary>
        public List<SynonymWordsItem> Items { get; private set; } = new List<SynonymWordsItem>();

        /// <summary>
        /// Gives the root element name used by ToXml. FromXml does not check this name and reads
        /// the children of whatever element it is given.
        /// </summary>
        public string ElementName => "SynonymWordContainer";


        /// <summary>
        /// Stores each word lower-cased with the current culture and trimmed, so Add("Geballte
        /// Faust") stores "geballte faust". Duplicate words and duplicate groups are kept as given.
        /// </summary>
        public void Add(params string[] words)
        {
            Items.Add(new SynonymWordsItem() { Words = words.Select(w => w.ToLower().Trim()).ToList() });
        }

        /// <summary>
        /// Reads only the direct child elements named SynonymWordsItemXmlElementNames.SynonymWords
        /// and lets each SynonymWordsItem parse its own element.
        /// </summary>
        public void FromXml(XElement xml)
        {
            // Clears the list before the null check, so a null element leaves the container empty
            // rather than keeping old groups.
            Items.Clear();

            if (xml == null)
                return;

            var tmp = new List<SynonymWordsItem>();

            foreach (XElement ce in xml.Elements(SynonymWordsItemXmlElementNames.SynonymWords))
            {
                var t = new SynonymWordsItem();
                t.FromXml(ce);

                tmp.Add(t);
            }

            // The list is cleared again right before the sorted groups are added, so it holds only
            // the groups parsed in this call.
            Items.Clear();
            // Sorts by the first word of each group. For example, groups starting "zu" and "bild"
            // end up as "bild" then "zu".
            Items.AddRange(tmp.OrderBy(i => i.Words[0]));
        }

        /// <summary>
        /// Expects one group per line, with words separated by ";" inside each line.
        /// </summary>
        public void FromString(string value)
        {
            // Splits only on Environment.NewLine and drops empty lines, so a blank line does not
            // produce an empty group.
            List<string> tmpLines = value.Split(new string[] { Environment.NewLine }, StringSplitOptions.RemoveEmptyEntries).ToList();

            List<SynonymWordsItem> tmpItemsSW = new List<SynonymWordsItem>();

            foreach (string line in tmpLines)
            {
                var swItem = new SynonymWordsItem();
                swItem.FromString(line, ";");
                tmpItemsSW.Add(swItem);
            }


            Items.Clear();
            // Sorts the parsed groups by their first word, as FromXml does.
            Items.AddRange(tmpItemsSW.OrderBy(i => i.Words[0]));
        }

        /// <summary>
        /// Writes the groups in their current list order. After Add or InitDefaults that is
        /// insertion order, not sorted order.
        /// </summary>
        public XElement ToXml()
        {
            XElement res = new XElement(ElementName);

            Items.ForEach(sw => res.Add(sw.ToXml()));

            return res;
        }

        /// <summary>
        /// Writes one group per line, joining each group's words with "; ".
        /// </summary>
        public override string ToString()
        {
            return string.Join(Environment.NewLine, Items.Select(i => i.ToString("; ")));
        }


        /// <summary>
        /// Replaces the list with a fresh one and appends the built-in groups in the order shown.
        /// Because Add lower-cases every word, pairs such as "personen"/"person" and
        /// "Personen"/"Person" end up as identical lower-case groups, and both are kept.
        /// </summary>
        public void InitDefaults()
        {
            Items = new List<SynonymWordsItem>();

            Add("Geballte Faust", "geballte Faust");
            Add("geballte", "geballten", "geballter", "geballtes", "geballtem", "geballt");
            Add("target","target","targeted","targeting","targets");
            Add("produzieren", "produziert");
            Add("ethnische", "ethnischen", "ethnisch", "ethnischer", "ethnisches");
            Add("statt", "statts", "anstatt", "anstelle", "stattdessen");
            Add("pack" ,"packe" ,"pakc");
            Add("oeffentlich","oeffentlichen");
            Add("personen", "person");
            Add("Personen", "Person");
            Add("Personneden", "personnel", "personell");
            Add("bezweckt", "bezweckte");
            Add("bezwecken" ,"bezwecke", "bezwecken");
            Add("bezwecke", "bezwecken");
            Add("oeffentlichen", "oeffentliche", "oeffentlicher");
            Add("zu", "zuzu", "zum");
            Add("aufgefordert" ,"aufdorderte" ,"aufdorderten", "aufgeforderte");
            Add("auffordern", "auffordere");
            Add("auffordere", "auffordern", "auffordere", "auffordere");
            Add("aufzufordern", "aufzufordere", "aufzufordere", "aufzufordert", "aufzuforderen", "aufzuforden", "aufzufodern", "aufzufordernd");
            Add("zur", "zurzur");
            Add("begehung", "verbrechens", "verbrechen", "begehen", "begangen", "begeht", "verbrechen begehen", "straftat");
            Add("willkürliche", "willkürlichen", "willkürlich", "willkürlicher");
            Add("abgesehen", "abgescht", "abgesehn");
            Add("Begehung", "Verbrechens", "Verbrechen", "Begehen", "Begangen", "Begeht", "Begehungen", "Straftat", "Straftaten", "Tat", "Taten", "Delikt", "Delikte", "Vergehen", "Verstoß", "Verstöße");
            Add("Personen", "Personenn", "Persone");
            Add("Person", "Personn", "Persn");
            Add("driven" ,"drivven");
            Add("Nationalität" ,"Nationalitätt", "Nationalitaet");
            Add("willkürlichen", "willkürliche", "willkürlichem", "willkürlicher", "willkuerlich", "willkuerliche");
            // "Zero" and the three spellings of null all become lower case here, so this group
            // stores "null" three times.
            Add("Zero", "null", "Null", "NULL");
            Add("Электронный", "pochta", "электронный", "почта", "Почта", "почты", "email", "e-mail", "E-Mail", "Mail");
            Add("Nationalität", "Nationalitätt", "Nationalitaet", "Staatsangehörigkeit", "Staatsbürgerschaft");
            Add("Electronic", "mail", "email");
            Add("nationalität", "nationalitätt");
            Add("احداثيات", "المكانی", "إحداثيات", "المكاني", "الموقع", "موقع", "coordinates", "location", "Koordinaten", "Standort", "ort", "position", "lage");
            Add("دائرة","السجل","المدنی", "المدني");
            Add("كمبيوتر", "تعقب");
            Add("support","support");
            Add("Velmora", "Velmorah", "Velmorra", "Vellmora", "Velmor");
            Add("Ouzbekistan", "Ouzbekistanais", "Usbekistan", "Uzbekistan", "Ouzbékistan", "Ouzbekistanaise");
            Add("Sikorsky", "Schweitzer", "Sikorski", "Sikorskiy", "Schweizer");
            Add("coiffure", "coiffeur", "coiffeuse", "coiffures", "coiffeurs", "friseur");
            Add("شركة", "شركت", "دفتر", "نقل", "и");
            Add("вместе", "с", "שירutesmp3", "вместе с");
            Add("ואסוציאציה", "תל-אביב", "שירים", "שיר", "תל אביב");
            Add("Ethnische", "Ethnischen", "Ethnisch", "Ethnischer", "Ethnisches", "Ethnischem");
            // These groups repeat the words "вместе" and "с" from the group two lines above; each
            // Add call still appends its own group.
            Add("вместе", "с");
            Add("вместе", "с", "текст");
            Add("BGM", "satærske", "satærsk");
            Add("slbst", "selbst", "selbt", "selbs", "selbts", "sebst");
            Add("البحر", "الأبيض", "المتوسط", "البحر المتوسط");
            Add("국가", "코드", "국가코드");
            Add("объект", "местоположения", "объекта", "местоположение", "местоположении");
            Add("השירים", "songish");
            Add("песня", "песни", "песен", "песню", "песней", "песнях", "песням", "песнями", "песне", "песенка");
            Add("bisschen", "bischen");
            Add("proteins" ,"protiens");
            Add("bild", "bilder");
            Add("kniff",  "knieff");
            Add("house", "house", "haouse", "houses", "hous", "huose", "hause", "haus", "häuser", "housing");
            Add("Федерация", "федерация");
            Add("שמת", "שממת");
            Add("Школьный", "трафик", "Школьного", "трафика", "школьный");
            Add("identisch", "identischen", "identische", "identischer", "identisches", "identischem");
            // This is the last default group; no sorting follows, so ToXml and ToString emit the
            // defaults in this order.
            Add("gleich", "gleiche", "gleichen", "gleicher", "gleiches", "gleichem");
        }
    }
}
