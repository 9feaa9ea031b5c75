/*
 * Carries version, build, license and environment details in a mutable holder with pass-through
 * properties. It nests a Mobileconnectivity, so VersionContainer, Mobileconnectivity, Service and
 * Configuration form one object tree, and each level stays null until it is set. Unlike
 * DatabaseContainer, these classes use no JsonProperty attributes.
 */
using System;

namespace Belrevex.HR.Core.Models.Configuration
{
    public class VersionContainer
    {
        private int versionId;
        public int VersionId { get => versionId; set => versionId = value; }


        private string version;
        public string Version { get => version; set => version = value; }

        private int build;
        public int Build { get => build; set => build = value; }

        private string apiBuildNumber;
        public string ApiBuildNumber { get => apiBuildNumber; set => apiBuildNumber = value; }


        private string apiBuildName;
        public string ApiBuildName { get => apiBuildName; set => apiBuildName = value; }


        /// <summary>
        /// Typed as object rather than DateTime, so it holds whatever value is assigned. Readers
        /// must check its runtime type before treating it as a date.
        /// </summary>
        private object apiBuildDate;
        public object ApiBuildDate { get => apiBuildDate; set => apiBuildDate = value; }


        private string hotfix;
        public string Hotfix { get => hotfix; set => hotfix = value; }


        private int serviceBuild;
        public int ServiceBuild { get => serviceBuild; set => serviceBuild = value; }


        private string webApiVersion;
        public string WebApiVersion { get => webApiVersion; set => webApiVersion = value; }


        private string license;
        public string License { get => license; set => license = value; }


        private string licenseNr;
        public string LicenseNr { get => licenseNr; set => licenseNr = value; }


        private string licenseInfo;
        public string LicenseInfo { get => licenseInfo; set => licenseInfo = value; }


        private Mobileconnectivity mobileConnectivity;
        public Mobileconnectivity MobileConnectivity { get => mobileConnectivity; set => mobileConnectivity = value; }


        private string stage;
        public string Stage { get => stage; set => stage = value; }


        private string environments;
        public string Environments { get => environments; set => environments = value; }


    }
}
