// Stand-in for the maker's licensing component: the members that the sanction-list core calls.
// No licence can be had here, so ValidateLicense always answers "no valid licence" (null).
using System;
using System.Collections.Generic;

namespace Belrevex.Licenses
{
    public interface IProvider
    {
        Model.License ValidateLicense();
    }
}

namespace Belrevex.Licenses.Model
{
    /// <summary>The result of a licence check.</summary>
    public class License
    {
        public bool Valid { get; set; }
        public DateTime? ExpiriDate { get; set; }
        public List<string> Features { get; set; }
        public string Customer { get; set; }
        public string Matchcode { get; set; }
    }
}

namespace Belrevex.Licenses.Provider
{
    /// <summary>Checks the licence of one application; this stand-in finds none.</summary>
    public class LicensingProviderDefault : IProvider
    {
        public LicensingProviderDefault(string applicationName)
        {
            ApplicationName = applicationName;
        }

        public string ApplicationName { get; }
        public bool AllwaysActivate { get; set; }
        public bool Activation { get; set; }
        public bool NoView { get; set; }
        public string OverridePath { get; set; }

        public Model.License ValidateLicense()
        {
            return null;
        }
    }
}

namespace Belrevex.CrossCutting.Resources
{
    public static class LicenseManagerLanguageResources
    {
        public static string LicensesNoLicenseAvailable => "Keine gültige Lizenz vorhanden.";
    }
}
