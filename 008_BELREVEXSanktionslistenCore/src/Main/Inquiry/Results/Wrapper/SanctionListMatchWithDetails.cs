/*
 * Copies a match's fields and adds the source, journal URL and description from its entity's
 * header. The entity is found by looking in the inquiry's sanction lists, first by list id and
 * then by main id.
 */
using System;
using System.Linq;

using BELREVEX.Sanktionslisten.Core.Main.SanctionLists;

namespace BELREVEX.Sanktionslisten.Core.Main.Inquiry.Results.Wrapper
{
    public class SanctionListMatchWithDetails : SanctionListMatch
    {
        private readonly string _Source;
        public string Source { get { return _Source; } }
        
        private readonly string _URL;
        public string URL { get { return _URL; } }
        
        private readonly string _Description;
        public string Description { get { return _Description; } }

        public SanctionListMatchWithDetails(SanctionListMatch match, SanctionListInquiry inquiry)
        {
            SearchName = match.SearchName;
            SearchNameField = match.SearchNameField;
            MatchScore = match.MatchScore;
            ListId = match.ListId;
            MainId = match.MainId;
            MatchName = match.MatchName;
            EditDateEffective = match.EditDateEffective;
            Status = match.Status;

            // If the list or the entity is missing, the lookup fails and the exception is caught
            // here. The three detail fields then stay null, while the copied match fields are
            // kept.
            try
            {
                // Where several lists or entities share an id, the first one is used.
                var entity = inquiry.SanctionLists.Where(l => l.ListId == match.ListId).FirstOrDefault()
                    .Entities.Where(e => e.MainId == match.MainId).FirstOrDefault();
                _Source = entity.Header.Source;
                _URL = entity.Header.JournalUrl;
                _Description = entity.Header.Description;
            }
            catch (Exception) { }
        }
    }
}
