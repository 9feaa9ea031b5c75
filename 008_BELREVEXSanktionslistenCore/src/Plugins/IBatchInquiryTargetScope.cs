namespace BELREVEX.Sanktionslisten.Core.Plugins
{
    /// <summary>
    /// One part of a batch target, licensed as feature "plugin-LicenseName".
    /// </summary>
    public interface IBatchInquiryTargetScope
    {
        bool Enabled { get; set; }

        /// <summary>
        /// Whether the scope is chosen when its target is switched on.
        /// </summary>
        bool BatchOptOut { get; }

        /// <summary>
        /// Name of the scope; also its element name in the task file.
        /// </summary>
        string Name { get; }

        string DisplayName { get; }

        string LicenseName { get; }

        /// <summary>
        /// Settings of the scope, or null when it has none.
        /// </summary>
        IBatchInquiryScopeSettings ScopeSettings { get; }

        IBatchInquiryTargetScope Clone();
    }
}
