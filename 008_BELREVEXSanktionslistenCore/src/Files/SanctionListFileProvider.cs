using BELREVEX.Sanktionslisten.Core.Config.Reguvis;
using BELREVEX.Sanktionslisten.Core.Main.SanctionLists;
using BELREVEX.Sanktionslisten.Core.Resources;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml.Linq;

namespace BELREVEX.Sanktionslisten.Core.Files
{
    public static class SanctionListFileProvider
    {
        /// <summary>
        /// Loads a SanctionList from File
        /// </summary>
        /// <param name="config">ReguvisConfig with basepath</param>
        /// <param name="listConfig">SLConfig with ListId</param>
        /// <returns></returns>
        internal static SanctionList LoadFromFile(ReguvisConfig config, SanctionListConfig listConfig)
        {
            SanctionListFileInfo fileInfo = GetLatestSanctionListFileInfo(config, listConfig);
            // No folder or no matching file for the list is reported as its own error before any
            // parsing.
            if (fileInfo == null)
                throw new Exception(string.Format(StringResources.ErrorSanctionlistFileNotFound, listConfig.ListId));

            try
            {
                return ConstructSanctionListObject(listConfig, fileInfo);
            }
            catch (Exception exception)
            {
                // Wraps parse and construction failures with the file path, keeping the cause as
                // the inner exception.
                throw new Exception(String.Format(StringResources.ErrorLoadingFile, fileInfo.FilePath), exception);
            }
        }

        /// <summary>
        /// Validates sanction list XML file
        /// </summary>
        /// <param name="config">List config</param>
        /// <param name="filePath">File path</param>
        internal static void ValidateSanctionListFile(SanctionListConfig config, string filePath)
        {
            try
            {
                // The list is built fully and then dropped; only the absence of an exception
                // matters.
                ConstructSanctionListObject(config, filePath);
            }
            catch (Exception e)
            {
                throw new Exception(String.Format(StringResources.SLFileValidationFailed, e.Message), e);
            }
        }

        /// <summary>
        /// Create fileInfo from SLConfig with BasePath
        /// </summary>
        /// <param name="listConfig">Sanclistconfig</param>
        /// <param name="filePath">FilePath of XML File</param>
        /// <returns></returns>
        private static SanctionList ConstructSanctionListObject(SanctionListConfig listConfig, string filePath)
        {
            SanctionListFileInfo fileInfo = new SanctionListFileInfo(filePath);
            return ConstructSanctionListObject(listConfig, fileInfo);
        }

        /// <summary>
        /// Create list from config and fileinfo
        /// </summary>
        /// <param name="listConfig">List config</param>
        /// <param name="fileInfo">List file info</param>
        /// <returns></returns>
        private static SanctionList ConstructSanctionListObject(SanctionListConfig listConfig, SanctionListFileInfo fileInfo)
        {
            XDocument doc = XDocument.Load(fileInfo.FilePath);
            return new SanctionList(listConfig, fileInfo, doc);
        }

        /// <summary>
        /// Retrieves SanctionListFileInfo that represents the most current database for a sanctionlist
        /// </summary>
        /// <param name="reguvisConfig">Basepath of the database</param>
        /// <param name="list">the SL</param>
        /// <returns>SanctionListFileInfo</returns>
        public static SanctionListFileInfo GetLatestSanctionListFileInfo(ReguvisConfig reguvisConfig, SanctionListBase list)
        {
            string path = Path.Combine(reguvisConfig.LocalDataBasePath, list.ListId);
            // A missing list folder means no data yet and gives null, not an error.
            if (!Directory.Exists(path))
                return null;

            var infos = new List<SanctionListFileInfo>();
            // The prefix is lowercased; on a case-insensitive file system this still matches
            // mixed-case names.
            string searchPattern = list.FileNamePrefix.ToLower() + "*.xml";
            var files = Directory.EnumerateFiles(path, searchPattern);

            foreach (var file in files)
            {
                infos.Add(new SanctionListFileInfo(file));
            }

            // Newest means the highest number in the file name, not the file date; on equal
            // numbers the first enumerated file wins, and with no files the result is null.
            return infos.OrderByDescending(f => f.FileNumber).FirstOrDefault();
        }

        /// <summary>
        /// Name of the staging folder of a downloaded list file: the file name without extension.
        /// </summary>
        internal static string GetDestinationFolder(string fileName)
        {
            return Path.GetFileNameWithoutExtension(fileName);
        }

        /// <summary>
        /// Extracts number from passed file name. Returns 0 otherwise.
        /// </summary>
        /// <param name="fileName">File name</param>
        /// <returns>Number extracted from the file name</returns>
        internal static int ExtractNumber(string fileName)
        {
            string name = Path.GetFileNameWithoutExtension(fileName);
            int pos = -1;
            int count = 0;

            // Scans from the end and keeps the last run of digits, e.g. "list_12_0345" gives
            // "0345" → 345.
            for (int i = (name.Length - 1); i >= 0; i--)
            {
                if (Char.IsDigit(name[i]))
                {
                    pos = i;
                    count += 1;
                }
                else if (count > 0)
                {
                    break;
                }
            }

            int result;
            // A run too long for int fails TryParse and gives 0, just like no digits.
            return (count > 0 && Int32.TryParse(name.Substring(pos, count), out result)) ? result : 0;
        }
    }
}
