/*
 * Builds every path of the program from the folder the current AppDomain runs from, so the Tasks
 * and Plugins folders and the helper executable move with the installation. The paths are only
 * combined here; nothing checks that they exist or creates them.
 */
using System;
using System.IO;

namespace BELREVEX.Sanktionslisten.Core.Shared.Files
{
    /// <summary>
    /// The folders of the program: its base folder is the folder it runs from.
    /// </summary>
    public static class FolderProvider
    {
        public const string TaskRegisterHelperExeName = "BELREVEX.Sanktionslisten.TaskRegisterHelper.exe";

        public static string GetBaseFolder()
        {
            return AppDomain.CurrentDomain.BaseDirectory;
        }

        public static string GetTasksFolder()
        {
            return Path.Combine(GetBaseFolder(), "Tasks");
        }

        public static string GetPluginsFolder()
        {
            return Path.Combine(GetBaseFolder(), "Plugins");
        }

        public static string GetTaskRegisterHelperExePath()
        {
            return Path.Combine(GetBaseFolder(), TaskRegisterHelperExeName);
        }
    }
}
