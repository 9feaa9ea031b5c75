using BELREVEX.Sanktionslisten.Core.Config;
using BELREVEX.Sanktionslisten.Core.Licensing;
using BELREVEX.Sanktionslisten.Core.Plugins;
using BELREVEX.Sanktionslisten.Core.Shared.Files;
using BELREVEX.Sanktionslisten.Core.Shared.Logging;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;

namespace BELREVEX.Sanktionslisten.Core.Main
{
    /// <summary>
    /// What a run of the program works with: the configuration from its base folder and the
    /// plugins from its plugin folder.
    /// </summary>
    public class ApplicationContext
    {
        private static readonly List<string> resolveFolders = new List<string>();

        public MainConfig Config { get; }

        /// <summary>
        /// Every plugin found, or null when the plugin folder is missing.
        /// </summary>
        public List<IPlugin> AllPlugins { get; }

        /// <summary>
        /// The plugins that the licence covers.
        /// </summary>
        public List<IPlugin> LicensedPlugins => AllPlugins?.Where(License.LicenseForPlugin).ToList() ?? new List<IPlugin>();

        public ApplicationContext()
        {
            Config = new MainConfig();
            AllPlugins = LoadPlugins(FolderProvider.GetPluginsFolder());
        }

        private static List<IPlugin> LoadPlugins(string folder)
        {
            if (!Directory.Exists(folder)) return null;
            lock (resolveFolders)
            {
                if (!resolveFolders.Contains(folder))
                {
                    resolveFolders.Add(folder);
                    AppDomain.CurrentDomain.AssemblyResolve += ResolveAssembly;
                }
            }

            var plugins = new List<IPlugin>();
            foreach (var file in Directory.EnumerateFiles(folder, "*.dll"))
            {
                try
                {
                    var types = Assembly.LoadFrom(file).GetTypes()
                        .Where(t => typeof(IPlugin).IsAssignableFrom(t) && !t.IsAbstract && !t.IsInterface);
                    foreach (var type in types)
                    {
                        var plugin = (IPlugin)Activator.CreateInstance(type);
                        lock (resolveFolders)
                        {
                            resolveFolders.AddRange(plugin.AssemblyResolveFolders?.Except(resolveFolders) ?? Enumerable.Empty<string>());
                        }
                        plugins.Add(plugin);
                    }
                }
                catch (Exception ex)
                {
                    TraceLog.LogError(file + ": " + ex.Message);
                }
            }
            return plugins;
        }

        /// <summary>
        /// Looks for an assembly that a plugin needs in the plugin folder and in the folders that
        /// the plugins name.
        /// </summary>
        private static Assembly ResolveAssembly(object sender, ResolveEventArgs args)
        {
            var fileName = new AssemblyName(args.Name).Name + ".dll";
            string[] folders;
            lock (resolveFolders)
            {
                folders = resolveFolders.ToArray();
            }
            var path = folders.Select(f => Path.Combine(f, fileName)).FirstOrDefault(File.Exists);
            return path == null ? null : Assembly.LoadFrom(path);
        }
    }
}
