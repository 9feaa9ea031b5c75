/*
 * Holds a From–To date range with job posting and applicant counts, an applicant mean and list
 * entries.
 */
using System;

namespace Belrevex.HR.Core.Models.Employee
{
    public class Rootobject
    {
        public DateTime From { get; set; }
        public DateTime To { get; set; }
        public int JobPostingCount { get; set; }
        public int ApplicantCount { get; set; }
        public float ApplicantMean { get; set; }
        public Listentry[] ListEntries { get; set; }
    }


}
