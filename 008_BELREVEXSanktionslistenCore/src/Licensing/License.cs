using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

using BELREVEX.Sanktionslisten.Core.Plugins;
using BELREVEX.Sanktionslisten.Core.Resources;
using BELREVEX.Sanktionslisten.Core.Batch.TaskTargets;

namespace BELREVEX.Sanktionslisten.Core.Licensing
{
    /// <summary>
    /// Singleton class for licensing
    /// </summary>
    public class License
    {
        /// <summary>
        /// License is valid or not
        /// </summary>
        public static bool Valid { get; private set; }
        
        /// <summary>
        /// License information text
        /// </summary>
        public static string Matchcode { get; private set; }
        
        /// <summary>
        /// Max user count
        /// </summary>
        public static int Users { get; private set; }
        
        /// <summary>
        /// List of features
        /// </summary>
        public static List<string> Features { get; private set; }

        /// <summary>
        /// Creates the singleton-instance without an explicit licence
        /// </summary>
        public static void Create()
        {
            Valid = false;
            Matchcode = Belrevex.CrossCutting.Resources.LicenseManagerLanguageResources.LicensesNoLicenseAvailable;
            Users = 0;
        }
        
        /// <summary>
        /// Initializes the Licence object
        /// </summary>
        /// <param name="result">License-result of the License-Component or null</param>
        public static void Create(Belrevex.Licenses.Model.License result)
        {
            if (result == null)
            {
                Create();
                return;
            }

            // Valid only if the component says so and the expiry date, when set, is after today; a
            // license expiring today counts as invalid.
            bool valid = (result.Valid && (result.ExpiriDate == null || result.ExpiriDate > DateTime.Now.Date));

            if (result.Features != null)
            {
                // Features is only appended to, so each later Create call adds to the features
                // already loaded.
                Features.AddRange(result.Features);
            }

            Valid = valid;
            StringBuilder sb = new StringBuilder();

            sb.Append(result.Customer);
            sb.Append(" ");
            sb.Append(result.Matchcode);
            
            // Compares against the current time, not the date, so the remaining-days text is only
            // added while expiry is still ahead.
            if (result.ExpiriDate != null && result.ExpiriDate > DateTime.Now)
            {
                // Measured from midnight today, so an expiry of tomorrow 00:00 gives 1 day and
                // shows "morgen ablaufend"; fractional values like 2.5 are printed as they are.
                TimeSpan ts = result.ExpiriDate.Value.Subtract(DateTime.Now.Date);

                if (ts.TotalDays == 0)
                {
                    sb.Append(" - heute ablaufend");
                }
                else if (ts.TotalDays == 1)
                {
                    sb.Append(" - morgen ablaufend");
                }
                else
                {
                    sb.Append(" - noch ");
                    sb.Append(ts.TotalDays);
                    sb.Append(" Tage gültig!");
                }
            }
            Matchcode = sb.ToString();

            // -1 stands for unlimited users and is widened to int.MaxValue so count comparisons
            // still work.
            if (Users == -1)
            {
                Users = int.MaxValue;
            }
        }

        /// <summary>
        /// String-Representatio of License
        /// </summary>
        public static string LicenseInfoString
        {
            get {
                return String.Format(StringResources.LicenseInfo, Matchcode);
            }

        }

        /// <summary>
        /// Result, if plugin can be licensed in the current License
        /// </summary>
        /// <param name="plugin">Plugin to check with</param>
        /// <returns>Plguin can be licensed or not</returns>
        public static bool LicenseForPlugin(IPlugin plugin)
        {
            return Features.Contains(plugin.Name);
        }

        /// <summary>
        /// Result, if plugin inquiry target can be licensed in the current License
        /// </summary>
        /// <param name="plugin">Plugin to check with</param>
        /// <returns>Plguin can be licensed or not</returns>
        public static bool LicenseForPluginBatchInquiry(IPlugin plugin, IBatchInquiryTarget target)
        {
            if (target.Scopes != null)
            {
                // With scopes given, one licensed scope is enough; the plain plugin feature is not
                // consulted then.
                return target.Scopes.Any(s => License.LicenseForBatchScope(plugin, s));
            }
            else {
                return License.LicenseForPlugin(plugin);
            }
        }

        /// <summary>
        /// Result, if plugin batch scope can be licensed in the current License
        /// </summary>
        /// <param name="plugin">Plugin to check with</param>
        /// <param name="scope">Scope to check with</param>
        /// <returns>Plguin batch-scope can be licensed or not</returns>
        public static bool LicenseForBatchScope(IPlugin plugin, IBatchInquiryTargetScope scope)
        {
            return LicenseForBatchScope(plugin.Name, scope);
        }

        /// <summary>
        /// Result, if plugin batch scope can be licensed in the current License
        /// </summary>
        /// <param name="pluginName">Plugin to check with</param>
        /// <param name="scope">Scope to check with</param>
        /// <returns>Plguin batch-scope can be licensed or not</returns>
        public static bool LicenseForBatchScope(string pluginName, IBatchInquiryTargetScope scope)
        {
            // Scoped features are named "<plugin>-<scope LicenseName>", e.g. plugin "X" and scope
            // "Y" need feature "X-Y".
            string scopedPluginName = pluginName + "-" + scope.LicenseName;
            return Features.Contains(scopedPluginName);
        }

        /// <summary>
        /// Features must exist before any Create call, because Create only appends to it.
        /// </summary>
        static License()
        {
            Features = new List<string>();
        }
    }
}
