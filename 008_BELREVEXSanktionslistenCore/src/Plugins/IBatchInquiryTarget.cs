using System.Collections.Generic;

namespace BELREVEX.Sanktionslisten.Core.Plugins
{
    /// <summary>
    /// Something a plugin can screen in a batch task, such as the employees of one database.
    /// </summary>
    public interface IBatchInquiryTarget
    {
        string TargetID { get; }

        string TargetName { get; }

        string Tag { get; }

        /// <summary>
        /// The parts of the target that can be chosen one by one; null when it has none.
        /// </summary>
        List<IBatchInquiryTargetScope> Scopes { get; }
    }
}
