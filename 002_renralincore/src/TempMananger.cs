/*
 * Hands out temporary file paths under a Temp folder beside the executing assembly and remembers
 * them for cleanup. The static constructor creates that folder, then tries to move into a
 * subfolder named after the current user id. If building the framework throws, paths stay in the
 * shared Temp folder, and GetTempFile retries on each call until the user folder is set up.
 * Dispose later deletes the remembered files and the folder.
 */
using renralin.core.Models;
using renralin.console.shared;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace renralin.core
{
    public class TempMananger
    {
        /// <summary>
        /// Set true only after the user subfolder has been appended to _path; until then _path is
        /// the shared Temp folder.
        /// </summary>
        private static bool _loaded;
        private static string _path;
        private static List<string> _files;

        static TempMananger()
        {
            _files = new List<string>();
            _path = Path.GetDirectoryName(global::System.Reflection.Assembly.GetExecutingAssembly().Location);
            _path = Path.Combine(_path, "Temp");
            if (!Directory.Exists(_path))
            {
                Directory.CreateDirectory(_path);
            }
            CreateTempPath();
            
        }

        private static Framework CreateFramework()
        {
            // Any exception while building the framework is swallowed and returned as null, so the
            // static constructor does not fail on it.
            try
            {
                return Framework.CreateRenralinFramework();
            }
            catch
            {
                return null;
            }
        }

        private static void CreateTempPath()
        {
            var framework = CreateFramework();
            if(framework != null)
            {
                CreateTempPath(framework);
            }
        }

        private static void CreateTempPath(Framework framework)
        {
            // Appends to _path, so it must succeed only once; GetTempFile calls it only while
            // _loaded is false.
            _path = Path.Combine(_path, framework.User.Id.ToString());
            LogProvider.Info("Temp Pfad: " + _path);
            if (!Directory.Exists(_path))
            {
                LogProvider.Info("Temp Pfad wird angelegt.");
                Directory.CreateDirectory(_path);
            }
            _loaded = true;
        }

        /// <summary>
        /// May still be the shared Temp folder if the user folder has not been set up.
        /// </summary>
        public static string TempDirectory => _path;

        public static string GetTempFile() => GetTempFile("tmp");

        public static string GetTempFile(string extension) => GetTempFile(Guid.NewGuid().ToString(), extension);

        /// <summary>
        /// Example: GetTempFile("report", "pdf") yields &lt;assembly dir&gt;\Temp\&lt;user
        /// id&gt;\report.pdf. Any existing file at that path is deleted first, so the caller gets a
        /// free path, and the path is recorded once for Dispose.
        /// </summary>
        public static string GetTempFile(string name, string extension)
        {
            if (!_loaded)
            {
                CreateTempPath();
            }

            var file = Path.Combine(_path, name + "."  + extension);
            LogProvider.Info("Temporäre Datei: " + file);
            if (File.Exists(file))
            {
                LogProvider.Info("Lösche Temporäre Datei");
                File.Delete(file);
            }

            if (!_files.Contains(file))
            {
                _files.Add(file);
            }

            return file;
        }

        /// <summary>
        /// Not IDisposable, so it must be called explicitly. A file that fails to delete is logged
        /// and skipped. The folder is removed only when no files remain in it and the user folder
        /// was set up; the shared Temp folder is never removed.
        /// </summary>
        public static void Dispose()
        {
            if (_files.Any())
            {
                foreach (var item in _files)
                {
                    try
                    {
                        if (File.Exists(item))
                        {
                            LogProvider.Info("Lösche Tempfile: " + item);
                            File.Delete(item);
                        }
                    }
                    catch (Exception ex)
                    {
                        LogProvider.Error(ex);
                    }
                }
            }

            // GetFiles checks only files directly in the folder; the recursive delete also removes
            // any subfolders left inside it.
            if (_loaded && Directory.Exists(_path) && Directory.GetFiles(_path).Count() == 0)
            {
                LogProvider.Info("Lösche Temppfad: " + _path);
                try
                {
                    Directory.Delete(_path, true);
                }
                catch (Exception ex)
                {
                    LogProvider.Error(ex);
                }
            }
        }
    }
}
