/*
 * Runs a batch of inquiry items against one SanctionListInquiry and records when the run began and
 * ended. Callers fill Items, directly or through AddSimpleItems, and then call Execute, which
 * passes each item to CheckItem in list order. Items, Execute and CheckItem are virtual, so
 * subclasses can change the item source and how each item is checked. Results reads each item's
 * Result lazily, so it reflects whatever the items hold at the moment it is enumerated.
 */
using BELREVEX.Sanktionslisten.Core.Main.Inquiry.Results;
using System;
using System.Collections.Generic;
using System.Linq;

namespace BELREVEX.Sanktionslisten.Core.Main.Inquiry
{
    public class SanctionListInquirySession
    {
        private readonly SanctionListInquiry inquiry;
        public SanctionListInquiry Inquiry
        {
            get { return inquiry; }
        }

        private DateTime? startDate;
        public DateTime? StartDate
        {
            get { return startDate; }
            protected set { startDate = value; }
        }

        private DateTime? endDate;
        public DateTime? EndDate
        {
            get { return endDate; }
            protected set { endDate = value; }
        }

        private readonly InquiryStartType startType;
        public InquiryStartType StartType
        {
            get { return startType; }
        }

        private string sessionName = string.Empty;
        public string SessionName
        {
            get { return sessionName; }
            set { sessionName = value; }
        }

        private readonly List<InquiryItem> items = new List<InquiryItem>();
        public virtual List<InquiryItem> Items
        {
            get { return items; }
        }

        public IEnumerable<InquiryItemResult> Results
        {
            // Deferred projection: it is re-evaluated on every enumeration and yields one entry
            // per item, including items not yet checked.
            get { return Items.Select(i => i.Result); }
        }

        public SanctionListInquirySession(InquiryStartType startType, SanctionListInquiry inquiry)
        {
            this.startType = startType;
            this.inquiry = inquiry;
        }

        /// <summary>
        /// Adds new simple InquiryItems to the Items list. They are created with InquiryItem.CreateSimple.
        /// </summary>
        /// <param name="searches">The searches to use for those new InquiryItems.</param>
        public void AddSimpleItems(IEnumerable<string> searches)
        {
            foreach (var search in searches)
                Items.Add(InquiryItem.CreateSimple(search));
        }

        public virtual void Execute()
        {
            // A start time that is already set is kept, so a repeated Execute keeps the first
            // start while EndDate is overwritten on each run.
            if (!StartDate.HasValue)
                StartDate = DateTime.Now;

            foreach (var i in Items)
                CheckItem(i);
            EndDate = DateTime.Now;
        }

        /// <summary>
        /// Delegates to the shared Inquiry; overriding this changes how every item in Execute is
        /// checked.
        /// </summary>
        protected virtual void CheckItem(InquiryItem item)
        {
            Inquiry.Check(item);
        }
    }
}
