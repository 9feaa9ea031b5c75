/*
 * Keeps all mail settings in memory as plain properties. Load returns the object itself;
 * DBSettingsProvider overrides it to fill a new instance from a database, and MailProvider calls
 * it before each send.
 */
using Belrevex.MailSystem.Core.Contracts;

namespace Belrevex.MailSystem.Core.Provider
{
    /// <summary>Mail settings held in memory.</summary>
    public class SimpleSettingsProvider : ISettingsProvider
    {
        public string DisplayName { get; set; }
        public string Encoding { get; set; }
        public string GraphAuthority { get; set; }
        public string GraphClientId { get; set; }
        public string GraphClientSecret { get; set; }
        public string GraphUserName { get; set; }
        public bool IMAPActive { get; set; }
        public string IMAPPassword { get; set; }
        public int IMAPPort { get; set; }
        public string IMAPServer { get; set; }
        public bool IMAPSsl { get; set; }
        public string IMAPUserName { get; set; }
        public int LogLevel { get; set; }
        public string Recipient { get; set; }
        public string Sender { get; set; }
        /// <summary>
        /// SMTP counts as switched on and uses port 25 until a setting says otherwise.
        /// </summary>
        public bool SMTPActive { get; set; } = true;
        public string SMTPPassword { get; set; }
        public int SMTPPort { get; set; } = 25;
        public string SMTPServer { get; set; }
        public bool SMTPSsl { get; set; }
        public string SMTPUserName { get; set; }
        public string Type { get; set; }

        /// <summary>
        /// Virtual so that a subclass can read the settings from elsewhere; here the stored values
        /// are the settings.
        /// </summary>
        public virtual ISettingsProvider Load() => this;
    }
}
