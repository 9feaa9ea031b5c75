/*
 * Runs licensing once. It builds the default provider for the application license name, with both
 * activation flags set and the shared base folder as its override path. The validation result then
 * goes to License, which holds the static license state.
 */
namespace BELREVEX.Sanktionslisten.Core.Licensing
{
    public static class LicenseProvider
    {
        public const string ApplicationLicenseName = "BELREVEX.Sanktionslisten";

        /// <summary>
        /// Execute Licensing
        /// </summary>
        /// <param name="noView">No License entering view</param>
        public static void Execute(bool noView)
        {
            // LicenseProvider die neue BELREVEX-Lizenz anlegen
            Belrevex.Licenses.IProvider provider = new Belrevex.Licenses.Provider.LicensingProviderDefault(ApplicationLicenseName)
            {
                AllwaysActivate = true,
                Activation = true,
                NoView = noView,
                OverridePath = Shared.Files.FolderProvider.GetBaseFolder()
            };
            // A null result leaves License invalid, with zero users and the no-license text.
            License.Create(provider.ValidateLicense());
        }
    }
}
