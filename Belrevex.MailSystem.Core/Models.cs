/*
 * Holds the data of one outgoing mail for MailProvider: lists of To, CC and Bcc addresses, the
 * subject, the body and the attachments. Each list starts empty, and an Attachment is just the
 * path of a file to send.
 */
using System.Collections.Generic;

namespace Belrevex.MailSystem.Core.Models
{
    public class Mail
    {
        public List<string> Recipient { get; set; } = new List<string>();
        public List<string> RecipientCC { get; set; } = new List<string>();
        public List<string> RecipientBcc { get; set; } = new List<string>();
        public string Subject { get; set; }
        public string Body { get; set; }
        public List<Attachment> Attachments { get; } = new List<Attachment>();

        public void AddAttachment(Attachment attachment) => Attachments.Add(attachment);
    }

    /// <summary>A file sent with a mail.</summary>
    public class Attachment
    {
        public Attachment(string fileName) { FileName = fileName; }

        public string FileName { get; }
    }
}
