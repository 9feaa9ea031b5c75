/*
 * Builds an in-memory sanction list from a parsed XML document. The constructor copies the list
 * settings from an existing SanctionListBase and then turns every sanctionEntity element into a
 * SanctionListEntity. ParseEntiy reads the entity's id and date, hands the header element to
 * ParseHeader and each name element to ParseNameEntry. A missing required attribute or element
 * stops the whole construction with an exception, while unparseable dates fall back to fixed
 * defaults instead.
 */
using BELREVEX.Sanktionslisten.Core.Files;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;

namespace BELREVEX.Sanktionslisten.Core.Main.SanctionLists
{
    public class SanctionList : SanctionListBase
    {
        private SanctionListFileInfo xmlFileInfo;
        public SanctionListFileInfo FileInfo
        {
            get { return xmlFileInfo; }
            private set { xmlFileInfo = value; }
        }

        private List<SanctionListEntity> entities;
        public List<SanctionListEntity> Entities
        {
            get { return entities; }
            private set { entities = value; }
        }

        public DateTime? EditDateEffective
        {
            // Takes the latest EditDateEffective over all entities, so the list's date follows its
            // most recently edited entry.
            get { return Entities?.Max(e => e.EditDateEffective); }
        }

        internal SanctionList(SanctionListBase list, SanctionListFileInfo xmlFileInfo, XDocument xmlFile) :
            base(list)
        {
            FileInfo = xmlFileInfo;
            Entities = new List<SanctionListEntity>();
            // Descendants searches the whole tree, so sanctionEntity elements at any depth are
            // parsed, in document order.
            foreach (var e in xmlFile.Descendants("sanctionEntity"))
            {
                Entities.Add(ParseEntiy(e));
            }
        }

        private SanctionListEntity ParseEntiy(XElement c)
        {
            try
            {
                // Attribute(...) yields null when the attribute is absent, so .Value throws
                // NullReferenceException, and the catch rethrows it unchanged. An unparseable
                // dateofissue becomes DateTime.MinValue, which loses every comparison in
                // EditDateEffective.
                var se = new SanctionListEntity
                {
                    MainId = c.Attribute("id").Value,
                    EditDate = DateTime.TryParse(c.Attribute("dateofissue").Value, out var d1) ? d1 : DateTime.MinValue,
                    Header = ParseHeader(c.Element("sanctionEntityHeader")),
                };

                // Name elements are collected from any depth beneath this entity and added to the
                // list that the entity constructor created.
                foreach (var c0 in c.Descendants("sanctionEntityName"))
                {
                    se.Names.Add(ParseNameEntry(c0));
                }

                return se;
            }
            catch (Exception)
            {
                throw;
            }
        }

        private SanctionListEntityNameEntry ParseNameEntry(XElement c)
        {
            try
            {
                // Requires the id and dateofissue attributes and the wholename1c element; if any
                // is missing, the exception propagates through the rethrowing catch.
                return new SanctionListEntityNameEntry
                {
                    NameID = c.Attribute("id").Value,
                    EditDate = DateTime.TryParse(c.Attribute("dateofissue").Value, out var d1) ? d1 : DateTime.MinValue,
                    OriginalName = c.Element("wholename1c").Value,
                };
            }
            catch (Exception)
            {
                throw;
            }
        }

        private SanctionListEntityHeader ParseHeader(XElement c)
        {
            try
            {
                // An unparseable validfrom becomes DateTime.MinValue and an unparseable validto
                // becomes DateTime.MaxValue, leaving that side of the validity window open.
                // TryParse uses the current culture.
                var se = new SanctionListEntityHeader
                {
                    EditDate = DateTime.TryParse(c.Attribute("dateofissue").Value, out var d2) ? d2 : DateTime.MinValue,
                    EntityType = c.Attribute("kinddesignation").Value,
                    SourceType = c.Attribute("sourcetype").Value,
                    EntryDate = DateTime.TryParse(c.Attribute("entrydate").Value, out var d3) ? d3 : DateTime.MinValue,
                    ValidFrom = DateTime.TryParse(c.Attribute("validfrom").Value, out var d0) ? d0 : DateTime.MinValue,
                    ValidTo = DateTime.TryParse(c.Attribute("validto").Value, out var d1) ? d1 : DateTime.MaxValue,
                    Source = c.Element("source").Value,
                    Description = c.Element("remark").Value,
                };
                // The flag comes from the list settings copied in the constructor. When it is set
                // and the remark is not blank, the remark text is appended to Description.
                if (CommEnExtendsComm)
                {
                    if (!string.IsNullOrWhiteSpace(c.Element("remark")?.Value))
                        se.Description += c.Element("remark").Value;
                }

                return se;
            }
            catch (Exception)
            {
                throw;
            }
        }
    }
}
