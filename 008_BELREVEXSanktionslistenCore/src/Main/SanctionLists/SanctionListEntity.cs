/*
 * Represents one listed entity with its header and name entries, and derives the latest edit date
 * across the entity, the header and all names. The constructor creates an empty header and name
 * list, so parsing can add names directly and EditDateEffective never meets a null collection on a
 * fresh instance.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace BELREVEX.Sanktionslisten.Core.Main.SanctionLists
{
    public class SanctionListEntity
    {
        private string mainId;
        public string MainId
        {
            get { return mainId; }
            internal set { mainId = value; }
        }

        private DateTime editDate;
        public DateTime EditDate
        {
            get { return editDate; }
            internal set { editDate = value; }
        }

        public DateTime EditDateEffective
        {
            get
            {
                // The list is never empty, because EditDate and Header.EditDate are always added,
                // so Max cannot throw even when there are no names. A date left at
                // DateTime.MinValue by a failed parse wins only if every other date is also
                // MinValue.
                var l = new List<DateTime>(Names.Select(n => n.EditDate));
                l.Add(EditDate);
                l.Add(Header.EditDate);
                l.Max();
                return l.Max();
            }
        }

        private SanctionListEntityHeader header;
        public SanctionListEntityHeader Header
        {
            get { return header; }
            internal set { header = value; }
        }

        private List<SanctionListEntityNameEntry> names;
        public List<SanctionListEntityNameEntry> Names
        {
            get { return names; }
            internal set { names = value; }
        }

        public SanctionListEntity()
        {
            header = new SanctionListEntityHeader();
            names = new List<SanctionListEntityNameEntry>();
        }
    }
}
