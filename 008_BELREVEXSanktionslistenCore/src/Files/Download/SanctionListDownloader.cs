/*
 * Downloads sanction list files from the configured remote service, checks them and stores them in
 * a local archive. The constructor creates one DownloadItem for each configured list type; these
 * items carry the state between the phases (new file name, whether a download is needed or has
 * succeeded, error message). Execute first refreshes each item's local file info. For each enabled
 * item it then reads a remote XML listing, finds the newest matching file name and compares file
 * numbers, downloading the zip only when the remote file is newer. After that, each successful
 * download is extracted, validated and moved into the archive, and the zip archive is trimmed.
 * Every request URI carries the user name, the decrypted password and a path as query parameters.
 */
using BELREVEX.Sanktionslisten.Core.Config.Reguvis;
using BELREVEX.Sanktionslisten.Core.Resources;
using BELREVEX.Sanktionslisten.Core.Shared;
using BELREVEX.Sanktionslisten.Core.Shared.Logging;
using BELREVEX.Sanktionslisten.Core.Tools;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.IO;
using System.IO.Compression;
using System.Diagnostics.CodeAnalysis;
using System.Xml.Linq;

namespace BELREVEX.Sanktionslisten.Core.Files.Download
{
	

	/// <summary>
	/// Stellt Methoden bereit die sich um das Downloaden und verarbeiten der Sanktionslistendateien kümmern.
	/// </summary>
	public class SanctionListDownloader
	{
		#region Felder

		/// <summary>
		/// The constructor creates these items once, and Execute and CheckForNewFiles work on the
		/// same instances.
		/// </summary>
		private readonly List<DownloadItem> _downloadItems;
		private ReguvisConfig _reguvisConfig;

		#endregion

		#region Eigenschaften

		/// <summary>
		/// Ruft die DownloadItems ab
		/// </summary>
		public List<DownloadItem> DownloadItems => _downloadItems;

		#endregion

		#region Konstruktor
		public SanctionListDownloader(ReguvisConfig config)
		{
			_reguvisConfig = config;

			// One item per entry in ListTypes, in configuration order; disabled lists are included
			// and filtered out later by Enabled.
			_downloadItems = _reguvisConfig.ListTypes.Select(x => new DownloadItem(x, _reguvisConfig)).ToList();

		}
		#endregion

		#region Öffentliche Methoden

		/// <summary>
		/// Durchläuft alle Downloadelemente und überprüft, ob neuere Daten zur Verfügung stehen.
		/// Wenn dies der Fall ist, wird die existierende Datei heruntergeladen.
		/// </summary>
		public void ExecuteSafe()
		{
			// Any exception from Execute is logged here and not passed on; the helpers already
			// catch and record most errors for each item.
			try
			{
				Execute();
			}
			catch (Exception exception)
			{
				TraceLog.LogException(exception);
			}
		}

		/// <summary>
		/// Works in two phases: checking and downloading share one WebClient, and validation runs
		/// only after that client is disposed, and only for items whose download succeeded.
		/// </summary>
		public void Execute()
		{
			// löst eine initiale Aktualisierung der Informationen der Elemente aus
			DownloadItems.ForEach(i => i.RefreshFileInfos());

			// Prüfung, ob Dateien heruntergeladen werden müssen
			using (var client = new WebClient())
			{
				foreach (var item in DownloadItems.Where(l => l.Enabled))
				{
					TraceLog.LogInfo(string.Format(StringResources.DownloaderSearchingRemoteFile, item.DisplayName));

					CheckForNewerFile(client, item);

					// An empty name means the listing request failed or no remote file matched.
					if (string.IsNullOrWhiteSpace(item.NewFileName))
					{
						TraceLog.LogInfo(string.Format(StringResources.DownloaderNoRemoteFile, item.DisplayName));
					}
					else
					{
						// Abgleich mit der lokalen Datei
						if (item.DownloadRequired)
						{
							DownloadAndExtractFile(client, item);
						}
						else
						{
							// CurrentFileInfo cannot be null here, because CheckForNewerFile sets
							// DownloadRequired to false only when a local file exists.
							TraceLog.LogInfo(string.Format(StringResources.DownloaderNoUpdateRequired, item.CurrentFileInfo.FileName, item.NewFileName));
						}
					}
				}
			}

			// Durchsicht aller erfolgreich heruntergeladenen Downloadelemente
			foreach (var item in DownloadItems.Where(d => d.DownloadSucceeded))
			{
				// Items whose download failed keep DownloadSucceeded unset, so they are skipped
				// here.
				ValidateNewFile(item);
			}
		}

		/// <summary>
		/// Runs only the checking phase and sets NewFileName, DownloadURL, DestinationFolder and
		/// DownloadRequired on each enabled item; nothing is downloaded, so callers can inspect
		/// DownloadItems.
		/// </summary>
		public void CheckForNewFiles()
		{
			DownloadItems.ForEach(i => i.RefreshFileInfos());

			// Prüfung, ob Dateien heruntergeladen werden müssen
			using (var client = new WebClient())
			{
				foreach (var item in DownloadItems.Where(l => l.Enabled))
				{
					CheckForNewerFile(client, item);
				}
			}
		}

		#endregion

		#region Helferfunktionen

		/// <summary>
		/// Example: local FileNumber 41 and NewFileNumber 42 mean a download is required; 42
		/// against 42 means it is not. Without a local file a download is always required.
		/// </summary>
		private void CheckForNewerFile(WebClient client, DownloadItem e)
		{
			e.NewFileName = GetFilenameFromHtml(client, e);

			if (string.IsNullOrWhiteSpace(e.NewFileName)) return;

			// The download URI is built from the item's Path, not from the listing path used in
			// GetFilenameFromHtml.
			e.DownloadURL = GetUri(e.Path);
			e.DestinationFolder = SanctionListFileProvider.GetDestinationFolder(e.NewFileName);

			if (e.CurrentFileInfo != null && e.CurrentFileInfo.FileNumber >= e.NewFileNumber)
			{
				e.DownloadRequired = false;
			}
			else
			{
				e.DownloadRequired = true;
			}
		}

		/// <summary>
		/// Before downloading, the extract folder is cleared. On failure only ErrorMessage is set
		/// and DownloadSucceeded stays unchanged, so Execute does not validate this item.
		/// </summary>
		private void DownloadAndExtractFile(WebClient client, DownloadItem e)
		{
			if (e.CurrentFileInfo == null)
			{
				TraceLog.LogInfo(string.Format(StringResources.DownloaderNoLocalFile, e.NewFileName));
			}
			else
			{
				TraceLog.LogInfo(string.Format(StringResources.DownloaderUpdateRequired, e.CurrentFileInfo.FileName, e.NewFileName));
			}

			try
			{
				FileTools.ClearDirectory(e.ExtractFolder);
				client.DownloadFile(e.DownloadURL, e.DownloadZipFilePath);

				TraceLog.LogInfo(string.Format(StringResources.DownloaderDownloadSuccess, e.DownloadZipFilePath));
				e.DownloadSucceeded = true;
			}
			catch (Exception exception)
			{
				e.ErrorMessage = StringResources.DownloadFailed;
				TraceLog.LogException(exception);
			}
		}

		/// <summary>
		/// Durchsucht die Ergebnisseite nach dem entsprechenden Hyperlink.
		/// </summary>
		private string GetFilenameFromHtml(WebClient webClient, DownloadItem item)
		{
			try
			{
				// The base path and the item's download path are joined with "/" to form the
				// listing path.
				var path = StringTools.AssembleNonEmpty("/", new string[] { _reguvisConfig.DownloadBasePath, item.DownloadPath });
				var doc = XDocument.Parse(webClient.DownloadString(GetUri(path)));
				// The listing is expected to contain file elements with a type attribute and a
				// filename child. Only "data" entries whose name starts with the prefix and ends
				// in ".xml", both compared in lower case, count, and the first one in document
				// order wins.
				var link = doc.Descendants("file").Where(f => f.Attribute("type").Value == "data")
					.Where(f => f.Element("filename").Value.ToLower().StartsWith(item.FileNamePrefix.ToLower()) && f.Element("filename").Value.ToLower().EndsWith(".xml"))
					.FirstOrDefault();

				// If nothing matched, link is null and this line throws; the catch logs it and
				// returns null, which callers treat as "no remote file".
				return link.Element("filename").Value;
			}
			catch (Exception exception)
			{
				TraceLog.LogException(exception);
				return null;
			}
		}

		/// <summary>
		/// 	Entpackt die heruntergeladene Datei und legt diese im Sanktionslisten-Archiv ab.
		/// </summary>
		private void ValidateNewFile(DownloadItem item)
		{
			try
			{
				TraceLog.LogInfo(string.Format(StringResources.Downloader_ExtractingFile, item.DownloadZipFilePath));

				// Only a ".zip" download is extracted; with any other extension the search below
				// finds only what is already in the extract folder.
				if (Path.GetExtension(item.DownloadZipFilePath).ToLower() == ".zip")
				{
					ZipFile.ExtractToDirectory(item.DownloadZipFilePath, item.ExtractFolder);
				}

				// Datei validieren
				var files = Directory.EnumerateFiles(item.ExtractFolder, $"{item.FileNamePrefix.ToLower()}*.xml");
				// If several XML files match the prefix pattern, only the first one found is used.
				var filepath = files.FirstOrDefault();

				if (string.IsNullOrWhiteSpace(filepath))
				{
					throw new Exception(string.Format(StringResources.DownloaderNoXmlFileFound, item.ListId));
				}

				TraceLog.LogInfo(string.Format(StringResources.Downloader_ValidatingNewFile, Path.GetFileName(filepath)));

				// An invalid file throws here and goes to the catch, so the archive is not cleared
				// and the current file stays in place.
				SanctionListFileProvider.ValidateSanctionListFile(item, filepath);
				item.DownloadRequired = false;

				TraceLog.LogInfo(string.Format(StringResources.Downloader_ValidateNewFileSucceeded, item.ArchivePath));

				// Zielverzeichnis bereinigen
				FileTools.ClearDirectory(item.ArchivePath);

				var destinationFilepath = Path.Combine(item.ArchivePath, Path.GetFileName(filepath));

				// Datei in Zielverzeichnis verschieben
				File.Move(filepath, destinationFilepath);
				// The item's procedure runs only after the new XML file has been moved into the
				// archive.
				item.ExecuteProcedureAndRefresh(_reguvisConfig);

				RemoveObsoleteFolders(item);
			}
			catch (Exception exception)
			{
				item.ErrorMessage = exception.Message;
				TraceLog.LogError(exception.Message);
			}
			finally
			{
				// Bereinigen
				FileTools.ClearDirectory(item.ExtractFolder);
			}
		}
		/// <summary>
		/// Moves the downloaded zip to ArchiveZipFilePath and then keeps only the three newest zips
		/// in that folder, ordered by creation time; with five zips, the two oldest are deleted.
		/// Failed single deletions are logged, and any other exception is swallowed so it cannot
		/// undo the archiving done before.
		/// </summary>
		private void RemoveObsoleteFolders(DownloadItem item)
		{
			try
			{
				// CreateDirectory returns the existing directory if it already exists, so it also
				// serves to get the folder for the cleanup below.
				var parentDirectory = Directory.CreateDirectory(Path.GetDirectoryName(item.ArchiveZipFilePath));

				if (File.Exists(item.ArchiveZipFilePath))
				{
					// The two-argument File.Move throws if the target exists, so an older zip with
					// the same name is deleted first.
					File.Delete(item.ArchiveZipFilePath);
				}

				File.Move(item.DownloadZipFilePath, item.ArchiveZipFilePath);

				foreach (var file in parentDirectory.GetFiles("*.zip").OrderByDescending(file => file.CreationTime).Skip(3))
				{
					// delete any zip file except the latest three in the folder
					try
					{
						file.Delete();
					}
					catch (Exception exception)
					{
						TraceLog.LogException(exception);
					}
				}
			} catch(Exception) { } // don't throw exception in this method
		}

		#endregion

		#region Statische Methoden

		/// <summary>
		/// 	Überprüft, ob der login an der angegebenen Url klappt.
		/// </summary>
		[SuppressMessage("Microsoft.Performance", "CA1804:RemoveUnusedLocals", MessageId = "resultDocument", Justification = "Keine Verwendung des Dokumentes.")]
		public static void TestCredentials(ReguvisConfig config)
		{
			// Requests the base URL with an empty path. Any result element means success; an error
			// element is thrown as an exception with its message text, which may be null. A
			// response with neither element returns without an exception.
			using (var client = new WebClient())
			{
				var result = client.DownloadString(GetUri(config.DownloadURL, config.Username, Encryption.Decrypt(config.PasswordEncrypted), ""));
				var resultDocument = XDocument.Parse(result);

				if (resultDocument.Descendants("result").Any()) return;

				if (resultDocument.Descendants("error").Any())
				{
					throw new Exception(resultDocument.Descendants("error").First().Element("message")?.Value);
				}
			}
		}

		#endregion
		/// <summary>
		/// Decrypts the stored password again on each call and uses the configured URL and user
		/// name.
		/// </summary>
		private Uri GetUri(string path)
		{
			return GetUri(_reguvisConfig.DownloadURL, _reguvisConfig.Username, Encryption.Decrypt(_reguvisConfig.PasswordEncrypted), path);
		}
		private static Uri GetUri(string url, string username, string pass, string path = "")
		{
			var uriBuilder = new UriBuilder(url);
			// User name and password are escaped and null becomes empty; the path is added
			// unchanged.
			uriBuilder.Query = "username=" + Uri.EscapeDataString(username ?? "") + "&password=" + Uri.EscapeDataString(pass ?? "") + "&path=" + path;
			return uriBuilder.Uri;
		}
	}
}
