/*
 * Sends one mail over SMTP. SendMail loads the settings afresh on each call and throws when SMTP
 * is switched off or has no server. Otherwise it builds a MailMessage from the settings' sender
 * and reply address and the mail's recipients, text and attachment files. It sends the message
 * through an SmtpClient that logs in only when a user name is set. Message and client are disposed
 * after the send, also when it fails.
 */
using System;
using System.Linq;
using System.Net;
using System.Net.Mail;
using Belrevex.MailSystem.Core.Contracts;

namespace Belrevex.MailSystem.Core
{
    /// <summary>Sends mails over SMTP with the settings of its provider.</summary>
    public class MailProvider
    {
        private readonly ISettingsProvider settingsProvider;

        public MailProvider(ISettingsProvider settingsProvider) { this.settingsProvider = settingsProvider; }

        public void SendMail(Models.Mail mail)
        {
            var settings = settingsProvider.Load();
            if (!settings.SMTPActive || string.IsNullOrWhiteSpace(settings.SMTPServer))
                throw new InvalidOperationException("Der Mailversand über SMTP ist nicht eingerichtet.");
            // An empty Encoding setting means UTF-8; any other name goes to Encoding.GetEncoding,
            // which throws for a name it does not know.
            var encoding = string.IsNullOrWhiteSpace(settings.Encoding) ? System.Text.Encoding.UTF8 : System.Text.Encoding.GetEncoding(settings.Encoding);
            // UTF-8 without its byte-order mark, which would otherwise begin the body of a mail with attachments.
            if (encoding.CodePage == 65001) encoding = new System.Text.UTF8Encoding(false);

            using (var message = new MailMessage())
            using (var client = new SmtpClient(settings.SMTPServer, settings.SMTPPort) { EnableSsl = settings.SMTPSsl })
            {
                // Without a display name, the sender address is also shown as the name.
                message.From = new MailAddress(settings.Sender, string.IsNullOrWhiteSpace(settings.DisplayName) ? settings.Sender : settings.DisplayName, encoding);
                if (!string.IsNullOrWhiteSpace(settings.Recipient)) message.ReplyToList.Add(settings.Recipient);
                // Blank entries are skipped and the rest trimmed; MailAddressCollection.Add throws
                // on an address it cannot parse.
                foreach (var to in mail.Recipient.Where(r => !string.IsNullOrWhiteSpace(r))) message.To.Add(to.Trim());
                foreach (var cc in mail.RecipientCC.Where(r => !string.IsNullOrWhiteSpace(r))) message.CC.Add(cc.Trim());
                foreach (var bcc in mail.RecipientBcc.Where(r => !string.IsNullOrWhiteSpace(r))) message.Bcc.Add(bcc.Trim());
                message.Subject = mail.Subject;
                message.SubjectEncoding = encoding;
                message.Body = mail.Body;
                message.BodyEncoding = encoding;
                foreach (var attachment in mail.Attachments) message.Attachments.Add(new System.Net.Mail.Attachment(attachment.FileName));
                if (!string.IsNullOrWhiteSpace(settings.SMTPUserName))
                    client.Credentials = new NetworkCredential(settings.SMTPUserName, settings.SMTPPassword);
                client.Send(message);
            }
        }
    }
}
