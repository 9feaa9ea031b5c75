/*
 * Wraps an Applicant array, which stays null until assigned.
 */
namespace Belrevex.HR.Core.Models.Management
{
    public class ApplicantContainer
    {
        public Models.Management.Applicant[] Applicants { get; set; }
    }


}
