/*
 * Looks up the texts of the diagnostics output by key. Each property asks the one shared
 * ResourceManager for the resource whose key is the property's own name, taken through nameof, in
 * the culture held in Culture. Renaming a property therefore changes the key it reads, and a key
 * that the resources lack makes the property return null. Since the class is static, setting
 * Culture once changes the language of every text read after that.
 */
using System.Globalization;
using System.Resources;

namespace BELREVEX.Sanktionslisten.Core.Resources
{
    /// <summary>
    /// Texts of the diagnostics output (ResourceProvider.resx).
    /// </summary>
    public static class ResourceProvider
    {
        /// <summary>
        /// The manager is created once, and the base name must match the embedded resources of this
        /// assembly, or GetString throws MissingManifestResourceException on the first lookup.
        /// </summary>
        public static ResourceManager ResourceManager { get; } =
            new ResourceManager("BELREVEX.Sanktionslisten.Core.Resources.ResourceProvider", typeof(ResourceProvider).Assembly);

        /// <summary>
        /// While this is null, ResourceManager.GetString uses the current thread's UI culture, and
        /// it falls back to the neutral resources for any key a culture lacks.
        /// </summary>
        public static CultureInfo Culture { get; set; }

        /// <summary>
        /// The getter reads the text again on every call, so a change to Culture takes effect on
        /// the next read without restarting.
        /// </summary>
        public static string DiagnosticsStart => ResourceManager.GetString(nameof(DiagnosticsStart), Culture);
        public static string DiagnosticsCheckContext => ResourceManager.GetString(nameof(DiagnosticsCheckContext), Culture);
        public static string DiagnosticsEndCheckContext => ResourceManager.GetString(nameof(DiagnosticsEndCheckContext), Culture);
        public static string DiagnosticsNoPluginsLoaded => ResourceManager.GetString(nameof(DiagnosticsNoPluginsLoaded), Culture);
        public static string DiagnosticsAvailablePlugins => ResourceManager.GetString(nameof(DiagnosticsAvailablePlugins), Culture);
        public static string DiagnosticsPluginName => ResourceManager.GetString(nameof(DiagnosticsPluginName), Culture);
        public static string DiagnosticsPluginGUID => ResourceManager.GetString(nameof(DiagnosticsPluginGUID), Culture);
        public static string DiagnosticsAssemblyResolveFolders => ResourceManager.GetString(nameof(DiagnosticsAssemblyResolveFolders), Culture);
        /// <summary>
        /// The key includes the underscore and suffix exactly as written here, so the resource
        /// entry must carry the same full name.
        /// </summary>
        public static string DiagnosticsCheckContext_NoConfigExisting => ResourceManager.GetString(nameof(DiagnosticsCheckContext_NoConfigExisting), Culture);
        /// <summary>
        /// The Prefix_ and Hint_ texts are looked up like the Diagnostics ones; their prefix is
        /// part of the key, not added at run time.
        /// </summary>
        public static string Prefix_List => ResourceManager.GetString(nameof(Prefix_List), Culture);
        public static string Prefix_ListID => ResourceManager.GetString(nameof(Prefix_ListID), Culture);
        public static string DiagnosticsEnabled => ResourceManager.GetString(nameof(DiagnosticsEnabled), Culture);
        public static string DiagnosticsFile => ResourceManager.GetString(nameof(DiagnosticsFile), Culture);
        public static string DiagnosticsFileDate => ResourceManager.GetString(nameof(DiagnosticsFileDate), Culture);
        public static string DiagnosticsDownloadDate => ResourceManager.GetString(nameof(DiagnosticsDownloadDate), Culture);
        public static string Prefix_File => ResourceManager.GetString(nameof(Prefix_File), Culture);
        public static string Hint_ValidFile => ResourceManager.GetString(nameof(Hint_ValidFile), Culture);
        public static string DiagnosticsFileMissing => ResourceManager.GetString(nameof(DiagnosticsFileMissing), Culture);
        public static string DiagnosticsCheckTaskManager => ResourceManager.GetString(nameof(DiagnosticsCheckTaskManager), Culture);
        public static string Prefix_Task => ResourceManager.GetString(nameof(Prefix_Task), Culture);
        public static string Prefix_TaskEnabled => ResourceManager.GetString(nameof(Prefix_TaskEnabled), Culture);
        public static string Prefix_TaskListsAndInquiries => ResourceManager.GetString(nameof(Prefix_TaskListsAndInquiries), Culture);
        public static string Prefix_DownloadNewFiles => ResourceManager.GetString(nameof(Prefix_DownloadNewFiles), Culture);
        public static string Prefix_Recurrence => ResourceManager.GetString(nameof(Prefix_Recurrence), Culture);
        public static string Prefix_StartDate => ResourceManager.GetString(nameof(Prefix_StartDate), Culture);
        public static string Prefix_EndDate => ResourceManager.GetString(nameof(Prefix_EndDate), Culture);
        public static string Prefix_LastRun => ResourceManager.GetString(nameof(Prefix_LastRun), Culture);
        public static string Hint_LastRunNotKnown => ResourceManager.GetString(nameof(Hint_LastRunNotKnown), Culture);
        /// <summary>
        /// This is read like every other text, so it is null if the resources lack this key.
        /// </summary>
        public static string DiagnosticsDone => ResourceManager.GetString(nameof(DiagnosticsDone), Culture);
    }
}
