namespace BELREVEX.Sanktionslisten.Core.Resources {
    using System.ComponentModel;

    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    public class StringResources {

        private static global::System.Resources.ResourceManager resourceMan;

        private static global::System.Globalization.CultureInfo resourceCulture;

        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal StringResources() {
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("BELREVEX.Sanktionslisten.Core.Resources.StringResources", typeof(StringResources).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }

        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }

        public static string Configuration {
            get {
                return ResourceManager.GetString("Configuration", resourceCulture);
            }
        }
        
        public static string ConfigurationMissingRequest {
            get {
                return ResourceManager.GetString("ConfigurationMissingRequest", resourceCulture);
            }
        }
        
        public static string ConsoleParameterMissing {
            get {
                return ResourceManager.GetString("ConsoleParameterMissing", resourceCulture);
            }
        }
        
        public static string ConsoleParameterUnknown {
            get {
                return ResourceManager.GetString("ConsoleParameterUnknown", resourceCulture);
            }
        }
        
        public static string day {
            get {
                return ResourceManager.GetString("day", resourceCulture);
            }
        }
        
        public static string Delete {
            get {
                return ResourceManager.GetString("Delete", resourceCulture);
            }
        }
        
        public static string Download {
            get {
                return ResourceManager.GetString("Download", resourceCulture);
            }
        }
        
        public static string DownloadCredentialsDemo {
            get {
                return ResourceManager.GetString("DownloadCredentialsDemo", resourceCulture);
            }
        }
        
        public static string DownloadCredentialsOK {
            get {
                return ResourceManager.GetString("DownloadCredentialsOK", resourceCulture);
            }
        }
        
        public static string DownloadCredentialsTestFailed {
            get {
                return ResourceManager.GetString("DownloadCredentialsTestFailed", resourceCulture);
            }
        }
        
        public static string DownloadCredentialsTestRequired {
            get {
                return ResourceManager.GetString("DownloadCredentialsTestRequired", resourceCulture);
            }
        }
        
        public static string Downloader_ExtractingFile {
            get {
                return ResourceManager.GetString("Downloader_ExtractingFile", resourceCulture);
            }
        }
        
        public static string Downloader_ValidateNewFileSucceeded {
            get {
                return ResourceManager.GetString("Downloader_ValidateNewFileSucceeded", resourceCulture);
            }
        }
        
        public static string Downloader_ValidatingNewFile {
            get {
                return ResourceManager.GetString("Downloader_ValidatingNewFile", resourceCulture);
            }
        }
        
        public static string DownloaderDownloadSuccess {
            get {
                return ResourceManager.GetString("DownloaderDownloadSuccess", resourceCulture);
            }
        }
        
        public static string DownloaderNoLocalFile {
            get {
                return ResourceManager.GetString("DownloaderNoLocalFile", resourceCulture);
            }
        }
        
        public static string DownloaderNoRemoteFile {
            get {
                return ResourceManager.GetString("DownloaderNoRemoteFile", resourceCulture);
            }
        }
        
        public static string DownloaderNoUpdateRequired {
            get {
                return ResourceManager.GetString("DownloaderNoUpdateRequired", resourceCulture);
            }
        }
        
        public static string DownloaderNoXmlFileFound {
            get {
                return ResourceManager.GetString("DownloaderNoXmlFileFound", resourceCulture);
            }
        }
        
        public static string DownloaderSearchingRemoteFile {
            get {
                return ResourceManager.GetString("DownloaderSearchingRemoteFile", resourceCulture);
            }
        }
        
        public static string DownloaderUpdateRequired {
            get {
                return ResourceManager.GetString("DownloaderUpdateRequired", resourceCulture);
            }
        }
        
        public static string DownloadFailed {
            get {
                return ResourceManager.GetString("DownloadFailed", resourceCulture);
            }
        }
        
        public static string DownloadPasswordMissing {
            get {
                return ResourceManager.GetString("DownloadPasswordMissing", resourceCulture);
            }
        }
        
        public static string DownloadRequest {
            get {
                return ResourceManager.GetString("DownloadRequest", resourceCulture);
            }
        }
        
        public static string DownloadUserMissing {
            get {
                return ResourceManager.GetString("DownloadUserMissing", resourceCulture);
            }
        }

        public static string Edit {
            get {
                return ResourceManager.GetString("Edit", resourceCulture);
            }
        }

        public static string EditCommonWordsInfo {
            get {
                return ResourceManager.GetString("EditCommonWordsInfo", resourceCulture);
            }
        }
        
        public static string EditSynonymWordsInfo {
            get {
                return ResourceManager.GetString("EditSynonymWordsInfo", resourceCulture);
            }
        }

        public static string Enabled {
            get {
                return ResourceManager.GetString("Enabled", resourceCulture);
            }
        }
        
        public static string Error {
            get {
                return ResourceManager.GetString("Error", resourceCulture);
            }
        }
        
        public static string ErrorCaptitals {
            get {
                return ResourceManager.GetString("ErrorCaptitals", resourceCulture);
            }
        }
        
        public static string ErrorLoadingFile {
            get {
                return ResourceManager.GetString("ErrorLoadingFile", resourceCulture);
            }
        }
        
        public static string ErrorSanctionlistFileNotFound {
            get {
                return ResourceManager.GetString("ErrorSanctionlistFileNotFound", resourceCulture);
            }
        }
        
        public static string ErrorWithParameter {
            get {
                return ResourceManager.GetString("ErrorWithParameter", resourceCulture);
            }
        }
        
        public static string EveryDay {
            get {
                return ResourceManager.GetString("EveryDay", resourceCulture);
            }
        }
        
        public static string EveryMonth {
            get {
                return ResourceManager.GetString("EveryMonth", resourceCulture);
            }
        }
        
        public static string EveryWorkDay {
            get {
                return ResourceManager.GetString("EveryWorkDay", resourceCulture);
            }
        }

        public static string first {
            get {
                return ResourceManager.GetString("first", resourceCulture);
            }
        }

        public static string fourth {
            get {
                return ResourceManager.GetString("fourth", resourceCulture);
            }
        }
        
        public static string InquiryItemResultError {
            get {
                return ResourceManager.GetString("InquiryItemResultError", resourceCulture);
            }
        }
        
        public static string InquiryItemResultNoMatches {
            get {
                return ResourceManager.GetString("InquiryItemResultNoMatches", resourceCulture);
            }
        }
        
        public static string InquiryItemResultPossibleMatches {
            get {
                return ResourceManager.GetString("InquiryItemResultPossibleMatches", resourceCulture);
            }
        }
        
        public static string InquiryItemResultUnknown {
            get {
                return ResourceManager.GetString("InquiryItemResultUnknown", resourceCulture);
            }
        }

        public static string last {
            get {
                return ResourceManager.GetString("last", resourceCulture);
            }
        }
        
        public static string LicenseInfo {
            get {
                return ResourceManager.GetString("LicenseInfo", resourceCulture);
            }
        }
        
        public static string LicenseInvalid {
            get {
                return ResourceManager.GetString("LicenseInvalid", resourceCulture);
            }
        }
        
        public static string LicenseInvalidForBatchScope {
            get {
                return ResourceManager.GetString("LicenseInvalidForBatchScope", resourceCulture);
            }
        }
        
        public static string LicenseInvalidForPlugin {
            get {
                return ResourceManager.GetString("LicenseInvalidForPlugin", resourceCulture);
            }
        }
        
        public static string Logfile {
            get {
                return ResourceManager.GetString("Logfile", resourceCulture);
            }
        }
        
        public static string LogFileNotFound {
            get {
                return ResourceManager.GetString("LogFileNotFound", resourceCulture);
            }
        }
        
        public static string Month1 {
            get {
                return ResourceManager.GetString("Month1", resourceCulture);
            }
        }
        
        public static string Month10 {
            get {
                return ResourceManager.GetString("Month10", resourceCulture);
            }
        }
        
        public static string Month11 {
            get {
                return ResourceManager.GetString("Month11", resourceCulture);
            }
        }
        
        public static string Month12 {
            get {
                return ResourceManager.GetString("Month12", resourceCulture);
            }
        }
        
        public static string Month2 {
            get {
                return ResourceManager.GetString("Month2", resourceCulture);
            }
        }
        
        public static string Month3 {
            get {
                return ResourceManager.GetString("Month3", resourceCulture);
            }
        }
        
        public static string Month4 {
            get {
                return ResourceManager.GetString("Month4", resourceCulture);
            }
        }
        
        public static string Month5 {
            get {
                return ResourceManager.GetString("Month5", resourceCulture);
            }
        }
        
        public static string Month6 {
            get {
                return ResourceManager.GetString("Month6", resourceCulture);
            }
        }
        
        public static string Month7 {
            get {
                return ResourceManager.GetString("Month7", resourceCulture);
            }
        }
        
        public static string Month8 {
            get {
                return ResourceManager.GetString("Month8", resourceCulture);
            }
        }
        
        public static string Month9 {
            get {
                return ResourceManager.GetString("Month9", resourceCulture);
            }
        }
        
        public static string NoSanctionListTypeEnabled {
            get {
                return ResourceManager.GetString("NoSanctionListTypeEnabled", resourceCulture);
            }
        }
        
        public static string PluginNotFoundError {
            get {
                return ResourceManager.GetString("PluginNotFoundError", resourceCulture);
            }
        }
        
        public static string ReadConfigFileException {
            get {
                return ResourceManager.GetString("ReadConfigFileException", resourceCulture);
            }
        }
        
        public static string RecurrenceDescDaily {
            get {
                return ResourceManager.GetString("RecurrenceDescDaily", resourceCulture);
            }
        }
        
        public static string RecurrenceDescMonthly {
            get {
                return ResourceManager.GetString("RecurrenceDescMonthly", resourceCulture);
            }
        }
        
        public static string RecurrenceDescMonthlyWeekday {
            get {
                return ResourceManager.GetString("RecurrenceDescMonthlyWeekday", resourceCulture);
            }
        }
        
        public static string RecurrenceDescOnce {
            get {
                return ResourceManager.GetString("RecurrenceDescOnce", resourceCulture);
            }
        }
        
        public static string RecurrenceDescWeekly {
            get {
                return ResourceManager.GetString("RecurrenceDescWeekly", resourceCulture);
            }
        }
        
        public static string RecurrenceDescWeeklyIntervalOne {
            get {
                return ResourceManager.GetString("RecurrenceDescWeeklyIntervalOne", resourceCulture);
            }
        }
        
        public static string RecurrenceMonthlyNoDay {
            get {
                return ResourceManager.GetString("RecurrenceMonthlyNoDay", resourceCulture);
            }
        }
        
        public static string RecurrenceMonthlyNoMonth {
            get {
                return ResourceManager.GetString("RecurrenceMonthlyNoMonth", resourceCulture);
            }
        }
        
        public static string RecurrenceMonthlyNoWeek {
            get {
                return ResourceManager.GetString("RecurrenceMonthlyNoWeek", resourceCulture);
            }
        }

        public static string RecurrenceWeeklyNoWeekday {
            get {
                return ResourceManager.GetString("RecurrenceWeeklyNoWeekday", resourceCulture);
            }
        }
        
        public static string SanctionListFileINFODemo {
            get {
                return ResourceManager.GetString("SanctionListFileINFODemo", resourceCulture);
            }
        }
        
        public static string SanctionListFileINFODisabled {
            get {
                return ResourceManager.GetString("SanctionListFileINFODisabled", resourceCulture);
            }
        }
        
        public static string SanctionListFileINFOMissing {
            get {
                return ResourceManager.GetString("SanctionListFileINFOMissing", resourceCulture);
            }
        }
        
        public static string SanctionListFileIssueFileMissing {
            get {
                return ResourceManager.GetString("SanctionListFileIssueFileMissing", resourceCulture);
            }
        }
        
        public static string SanctionListFileIssueNoFilesFound {
            get {
                return ResourceManager.GetString("SanctionListFileIssueNoFilesFound", resourceCulture);
            }
        }
        
        public static string SanctionListFileIssueParamtersChanged {
            get {
                return ResourceManager.GetString("SanctionListFileIssueParamtersChanged", resourceCulture);
            }
        }
        
        public static string SanctionListFileIssueUpdateAvailable {
            get {
                return ResourceManager.GetString("SanctionListFileIssueUpdateAvailable", resourceCulture);
            }
        }
        
        public static string SanctionListsDownloadFinished {
            get {
                return ResourceManager.GetString("SanctionListsDownloadFinished", resourceCulture);
            }
        }
        
        public static string second {
            get {
                return ResourceManager.GetString("second", resourceCulture);
            }
        }
        
        public static string SLFileInfoDownloadDate {
            get {
                return ResourceManager.GetString("SLFileInfoDownloadDate", resourceCulture);
            }
        }
        
        public static string SLFileInfoDownloadSuccessful {
            get {
                return ResourceManager.GetString("SLFileInfoDownloadSuccessful", resourceCulture);
            }
        }
        
        public static string SLFileInfoFileDate {
            get {
                return ResourceManager.GetString("SLFileInfoFileDate", resourceCulture);
            }
        }
        
        public static string SLFileInfoFileName {
            get {
                return ResourceManager.GetString("SLFileInfoFileName", resourceCulture);
            }
        }
        
        public static string SLFileInfoNoUpdateAvailable {
            get {
                return ResourceManager.GetString("SLFileInfoNoUpdateAvailable", resourceCulture);
            }
        }
        
        public static string SLFileInfoUpdateAvailable {
            get {
                return ResourceManager.GetString("SLFileInfoUpdateAvailable", resourceCulture);
            }
        }
        
        public static string SLFileValidationFailed {
            get {
                return ResourceManager.GetString("SLFileValidationFailed", resourceCulture);
            }
        }
        
        public static string TaskDeleteConfirm {
            get {
                return ResourceManager.GetString("TaskDeleteConfirm", resourceCulture);
            }
        }
        
        public static string TaskEditExisting {
            get {
                return ResourceManager.GetString("TaskEditExisting", resourceCulture);
            }
        }
        
        public static string TaskEditNew {
            get {
                return ResourceManager.GetString("TaskEditNew", resourceCulture);
            }
        }
        
        public static string TaskErrorNameAlreadyTaken {
            get {
                return ResourceManager.GetString("TaskErrorNameAlreadyTaken", resourceCulture);
            }
        }
        
        public static string TaskErrorNameInvalid {
            get {
                return ResourceManager.GetString("TaskErrorNameInvalid", resourceCulture);
            }
        }
        
        public static string TaskErrorNameMissing {
            get {
                return ResourceManager.GetString("TaskErrorNameMissing", resourceCulture);
            }
        }
        
        public static string TaskErrorNoTargets {
            get {
                return ResourceManager.GetString("TaskErrorNoTargets", resourceCulture);
            }
        }
        
        public static string TaskErrorTargetUnknown {
            get {
                return ResourceManager.GetString("TaskErrorTargetUnknown", resourceCulture);
            }
        }
        
        public static string TaskFinished {
            get {
                return ResourceManager.GetString("TaskFinished", resourceCulture);
            }
        }
        
        public static string TaskLoadException {
            get {
                return ResourceManager.GetString("TaskLoadException", resourceCulture);
            }
        }
        
        public static string TaskRegisterElevationCancelled {
            get {
                return ResourceManager.GetString("TaskRegisterElevationCancelled", resourceCulture);
            }
        }
        
        public static string TaskRunNowConsole {
            get {
                return ResourceManager.GetString("TaskRunNowConsole", resourceCulture);
            }
        }
        
        public static string TaskRunNowInternal {
            get {
                return ResourceManager.GetString("TaskRunNowInternal", resourceCulture);
            }
        }
        
        public static string TaskSaveError {
            get {
                return ResourceManager.GetString("TaskSaveError", resourceCulture);
            }
        }
        
        public static string TaskStart {
            get {
                return ResourceManager.GetString("TaskStart", resourceCulture);
            }
        }
        
        public static string TaskTargetExec {
            get {
                return ResourceManager.GetString("TaskTargetExec", resourceCulture);
            }
        }
        
        public static string TaskTargetExecNoScopeEnabled {
            get {
                return ResourceManager.GetString("TaskTargetExecNoScopeEnabled", resourceCulture);
            }
        }
        
        public static string TaskTargetSettings {
            get {
                return ResourceManager.GetString("TaskTargetSettings", resourceCulture);
            }
        }
        
        public static string third {
            get {
                return ResourceManager.GetString("third", resourceCulture);
            }
        }
        
        public static string WeekdayFriday {
            get {
                return ResourceManager.GetString("WeekdayFriday", resourceCulture);
            }
        }
        
        public static string WeekdayMonday {
            get {
                return ResourceManager.GetString("WeekdayMonday", resourceCulture);
            }
        }
        
        public static string WeekdaySaturday {
            get {
                return ResourceManager.GetString("WeekdaySaturday", resourceCulture);
            }
        }
        
        public static string WeekdaySunday {
            get {
                return ResourceManager.GetString("WeekdaySunday", resourceCulture);
            }
        }
        
        public static string WeekdayThursday {
            get {
                return ResourceManager.GetString("WeekdayThursday", resourceCulture);
            }
        }
        
        public static string WeekdayTuesday {
            get {
                return ResourceManager.GetString("WeekdayTuesday", resourceCulture);
            }
        }
        
        public static string WeekdayWednesday {
            get {
                return ResourceManager.GetString("WeekdayWednesday", resourceCulture);
            }
        }

        public static string workday {
            get {
                return ResourceManager.GetString("workday", resourceCulture);
            }
        }
    }
}
