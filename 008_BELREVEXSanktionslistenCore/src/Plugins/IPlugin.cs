using BELREVEX.Sanktionslisten.Core.Main.Inquiry;
using System;
using System.Collections.Generic;

namespace BELREVEX.Sanktionslisten.Core.Plugins
{
    /// <summary>
    /// A plugin of the sanction-list program, found in its plugin folder; it offers batch targets
    /// and screens them in a batch task.
    /// </summary>
    public interface IPlugin
    {
        string Name { get; }

        Guid PluginGUID { get; }

        /// <summary>
        /// Folders in which the assemblies that the plugin needs are looked for.
        /// </summary>
        IEnumerable<string> AssemblyResolveFolders { get; }

        IEnumerable<IBatchInquiryTarget> GetBatchTargets();

        void ExecuteBatchInquiry(IBatchInquiryTarget target, SanctionListInquiry inquiry, string taskName);
    }
}
