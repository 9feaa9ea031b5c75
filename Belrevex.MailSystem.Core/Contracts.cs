/*
 * Declares the mail system's two contracts: one exposes sender, recipient, encoding, log level and
 * the SMTP, IMAP and Graph access values, with Load returning the settings once their values are
 * read; the other turns a value into its stored encrypted form and back. Neither says where the
 * values are kept or how they are encrypted; that is left to the implementations.
 */
namespace Belrevex.MailSystem.Core.Contracts
{
    /// <summary>The mail settings: where they come from is the provider's business.</summary>
    public interface ISettingsProvider
    {
        string DisplayName { get; }
        string Encoding { get; }
        string GraphAuthority { get; }
        string GraphClientId { get; }
        string GraphClientSecret { get; }
        string GraphUserName { get; }
        bool IMAPActive { get; }
        string IMAPPassword { get; }
        int IMAPPort { get; }
        string IMAPServer { get; }
        bool IMAPSsl { get; }
        string IMAPUserName { get; }
        int LogLevel { get; }
        string Recipient { get; }
        string Sender { get; }
        bool SMTPActive { get; }
        string SMTPPassword { get; }
        int SMTPPort { get; }
        string SMTPServer { get; }
        bool SMTPSsl { get; }
        string SMTPUserName { get; }
        string Type { get; }

        /// <summary>The settings with their values read.</summary>
        ISettingsProvider Load();
    }

    /// <summary>Encrypts the stored passwords.</summary>
    public interface ICrypoProvider
    {
        string Encrypt(string value);
        string Decrypt(string value);
    }
}
