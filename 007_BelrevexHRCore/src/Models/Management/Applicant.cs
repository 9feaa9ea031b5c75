/*
 * Describes one job application as a property bag: the applicant's identity, contact and personal
 * details, the job posting applied for, its source, its status and permission flags. Jobpostingkey
 * and Name are nested value holders that Applicant refers to. No member computes or checks
 * anything, so fields that look related are stored independently and can disagree.
 */
using System;

namespace Belrevex.HR.Core.Models.Management
{
    public class Applicant
    {
        public string DBNr { get; set; }
        public int ApplicantId { get; set; }
        public int ApplicationId { get; set; }
        public string ApplicantNumber { get; set; }
        public string ApplicationFor { get; set; }
        public string JobPostingNameWithFor { get; set; }
        /// <summary>
        /// Stored apart from JobPostingKey.MdNr; nothing here keeps the two equal.
        /// </summary>
        public int MdNr { get; set; }
        public Jobpostingkey JobPostingKey { get; set; }
        public string JobPostingName { get; set; }
        public string JobPostingNumber { get; set; }
        /// <summary>
        /// Fields typed object accept any value, including null, and enforce no shape.
        /// </summary>
        public object Company { get; set; }
        public object Country { get; set; }
        public object PostOfficeBox { get; set; }
        public object Street { get; set; }
        public object ZipCode { get; set; }
        public object City { get; set; }
        /// <summary>
        /// Held alongside ZipCode and City rather than derived from them.
        /// </summary>
        public string ZipCodeAndCity { get; set; }
        public Name Name { get; set; }
        public object DateOfBirth { get; set; }
        public object PlaceOfBirth { get; set; }
        public object CountryOfBirth { get; set; }
        /// <summary>
        /// IDTextItem declares no members, so these items carry no data of their own.
        /// </summary>
        public Models.Shared.IDTextItem Gender { get; set; }
        public bool DataPrivacy { get; set; }
        public string TopCandidate { get; set; }
        public bool HasImage { get; set; }
        public bool Deleteable { get; set; }
        public object Age { get; set; }
        public string EMail { get; set; }
        public object Phone { get; set; }
        public object Mobile { get; set; }
        public object Fax { get; set; }
        public int ClerkId { get; set; }
        /// <summary>
        /// Non-nullable; an unset value reads as DateTime.MinValue, as does LastContact.
        /// </summary>
        public DateTime ReceivedOn { get; set; }
        public object PositionId { get; set; }
        public object ApplicationSource { get; set; }
        public object ApplicationSourceAdvertisement { get; set; }
        public string ApplicationSourceContact { get; set; }
        public object ApplicationSourceContactId { get; set; }
        public object ApplicationSourceContactMdNr { get; set; }
        public object Title { get; set; }
        public object NamePrefix { get; set; }
        public object NameAffix { get; set; }
        public object Confession { get; set; }
        public Models.Shared.IDTextItem MaritalStatus { get; set; }
        public Models.Shared.IDTextItem CommunicationLanguage { get; set; }
        public object Xing { get; set; }
        public object Facebook { get; set; }
        /// <summary>
        /// State and its German and English variants are independent strings that are not
        /// translated here.
        /// </summary>
        public string State { get; set; }
        public string StateGerman { get; set; }
        public string StateEnglish { get; set; }
        public object[] Appointments { get; set; }
        public int AppointmentTypeId { get; set; }
        public object Tooltip { get; set; }
        /// <summary>
        /// Set independently of Tooltip; nothing checks that the flag matches its content.
        /// </summary>
        public bool HasTooltip { get; set; }
        public object Clerk { get; set; }
        public bool CanForward { get; set; }
        public bool CanViewHistory { get; set; }
        public bool CanStartWorkflow { get; set; }
        public bool HasRightConfession { get; set; }
        public DateTime LastContact { get; set; }
        public object LastAction { get; set; }
        public object[] CandidateStates { get; set; }
        public bool HasDisability { get; set; }
        public bool IsInternal { get; set; }
    }


    public class Jobpostingkey
    {
        /// <summary>
        /// Key, MdNr and Id are separate fields; no code here derives Key from the other two.
        /// </summary>
        public string Key { get; set; }
        public int MdNr { get; set; }
        public int Id { get; set; }
    }

    public class Name
    {
        public string Firstname { get; set; }
        public string Lastname { get; set; }
        /// <summary>
        /// Stored rather than built from Firstname and Lastname, so it can differ from them.
        /// </summary>
        public string Fullname { get; set; }
    }
}
