// Stand-in for Outlook's interop types: Outlook is a whole program and can't be had here. A plain
// in-process mailbox with the folders and members that the console calls; a sent mail moves to
// the folder it names for sent copies.
using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace Microsoft.Office.Interop.Outlook
{
    /// <summary>
    /// Mail never leaves the process: every Application shares one in-memory mailbox, and Send only
    /// moves the item into a folder instead of transmitting it.
    /// </summary>
    public enum OlDefaultFolders { olFolderOutbox = 4, olFolderSentMail = 5, olFolderDrafts = 16 }

    public enum OlItemType { olMailItem = 0 }

    public class Application
    {
        private static readonly NameSpace mapi = new NameSpace();

        /// <summary>
        /// The type is ignored; Outlook supports only MAPI.
        /// </summary>
        public NameSpace GetNamespace(string type) => mapi;
    }

    public class NameSpace
    {
        private readonly Dictionary<OlDefaultFolders, MAPIFolder> folders = new Dictionary<OlDefaultFolders, MAPIFolder>();

        public void Logon(object profile, object password, object showDialog, object newSession) { }

        public MAPIFolder GetDefaultFolder(OlDefaultFolders folder)
        {
            lock (folders)
            {
                if (!folders.TryGetValue(folder, out var result)) folders[folder] = result = new MAPIFolder(this);
                return result;
            }
        }
    }

    public class MAPIFolder
    {
        internal MAPIFolder(NameSpace session) { Session = session; Items = new Items(this); }

        internal NameSpace Session { get; }

        public Items Items { get; }
    }

    public class Items : IEnumerable
    {
        private readonly MAPIFolder folder;
        internal readonly List<MailItem> List = new List<MailItem>();

        internal Items(MAPIFolder folder) { this.folder = folder; }

        public MailItem Add(object type)
        {
            var item = new MailItem { Parent = folder };
            List.Add(item);
            return item;
        }

        /// <summary>Understands the filter form [subject]="text".</summary>
        public object Find(string filter)
        {
            const string prefix = "[subject]=\"";
            // Other filters throw ArgumentException, where Outlook accepts filters on other
            // properties.
            if (!filter.StartsWith(prefix) || !filter.EndsWith("\"")) throw new System.ArgumentException(filter);
            string subject = filter.Substring(prefix.Length, filter.Length - prefix.Length - 1);
            return List.FirstOrDefault(m => m.Subject == subject);
        }

        public IEnumerator GetEnumerator() => List.ToList().GetEnumerator();
    }

    public class MailItem
    {
        internal MAPIFolder Parent { get; set; }

        public string Subject { get; set; }
        public string To { get; set; }
        public string CC { get; set; }
        public string BCC { get; set; }
        public string Body { get; set; }
        public MAPIFolder SaveSentMessageFolder { get; set; }

        public object Copy()
        {
            var copy = (MailItem)MemberwiseClone();
            Parent.Items.List.Add(copy);
            return copy;
        }

        public void Send()
        {
            Parent?.Items.List.Remove(this);
            Parent = SaveSentMessageFolder ?? Parent?.Session.GetDefaultFolder(OlDefaultFolders.olFolderSentMail);
            Parent?.Items.List.Add(this);
        }
    }
}
