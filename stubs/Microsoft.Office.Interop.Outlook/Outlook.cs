// Stands in for Outlook (the Microsoft.Office.Interop.Outlook host): one in-memory profile per
// process, with the default folders; a sent mail item goes into Sent Items.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;

namespace Microsoft.Office.Interop.Outlook
{
    public enum OlItemType { olMailItem = 0, olContactItem = 2 }

    public enum OlDefaultFolders
    {
        olFolderDeletedItems = 3, olFolderOutbox = 4, olFolderSentMail = 5, olFolderInbox = 6, olFolderContacts = 10
    }

    public class Application
    {
        static readonly NameSpace session = new NameSpace();

        public object CreateItem(OlItemType ItemType)
        {
            if (ItemType == OlItemType.olContactItem) return new ContactItem();
            return new MailItem(session);
        }

        public NameSpace GetNamespace(string Type)
        {
            if (!string.Equals(Type, "MAPI", StringComparison.OrdinalIgnoreCase))
                throw new ArgumentException("Unknown namespace type: " + Type);
            return session;
        }
    }

    public class NameSpace
    {
        readonly Dictionary<OlDefaultFolders, MAPIFolder> folders = new Dictionary<OlDefaultFolders, MAPIFolder>();

        public MAPIFolder GetDefaultFolder(OlDefaultFolders FolderType)
        {
            lock (folders)
            {
                MAPIFolder folder;
                if (!folders.TryGetValue(FolderType, out folder)) folders[FolderType] = folder = new MAPIFolder();
                return folder;
            }
        }
    }

    public class MAPIFolder
    {
        public Items Items { get; } = new Items();
    }

    public class Items : IEnumerable
    {
        readonly List<object> list = new List<object>();
        public int Count { get { lock (list) return list.Count; } }
        public object Add(object Item) { lock (list) list.Add(Item); return Item; }
        public IEnumerator GetEnumerator() { lock (list) return list.ToArray().GetEnumerator(); }
    }

    public class ContactItem
    {
        public string Email1DisplayName { get; set; }
        public string Email1Address { get; set; }
    }

    public interface _MailItem
    {
        string To { get; set; }
        string CC { get; set; }
        string Subject { get; set; }
        string HTMLBody { get; set; }
        Attachments Attachments { get; }
        int Size { get; }
        bool Sent { get; }
        void Send();
    }

    public class MailItem : _MailItem
    {
        readonly NameSpace session;
        internal MailItem(NameSpace session) { this.session = session; }

        public string To { get; set; }
        public string CC { get; set; }
        public string Subject { get; set; }
        public string HTMLBody { get; set; }
        public Attachments Attachments { get; } = new Attachments();
        public bool Sent { get; private set; }

        /// <summary>Bytes of the subject, body and attachments.</summary>
        public int Size
        {
            get
            {
                int size = (Subject ?? "").Length + (HTMLBody ?? "").Length;
                foreach (Attachment a in Attachments) size += a.Size;
                return size;
            }
        }

        public void Send()
        {
            if (string.IsNullOrEmpty(To) && string.IsNullOrEmpty(CC))
                throw new InvalidOperationException("There must be at least one name or contact group in the To, Cc, or Bcc box.");
            if (Sent) throw new InvalidOperationException("The item has been moved or deleted.");
            Sent = true;
            session.GetDefaultFolder(OlDefaultFolders.olFolderSentMail).Items.Add(this);
        }
    }

    public class Attachments : IEnumerable
    {
        readonly List<Attachment> list = new List<Attachment>();
        public int Count => list.Count;

        public Attachment Add(object Source, object Type = null, object Position = null, object DisplayName = null)
        {
            string path = Convert.ToString(Source);
            var info = new FileInfo(path);
            if (!info.Exists) throw new FileNotFoundException("Cannot find this file.", path);
            var a = new Attachment { PathName = info.FullName, FileName = info.Name, Size = (int)info.Length,
                DisplayName = DisplayName == null ? info.Name : Convert.ToString(DisplayName) };
            list.Add(a);
            return a;
        }

        public IEnumerator GetEnumerator() => list.GetEnumerator();
    }

    public class Attachment
    {
        public string PathName { get; internal set; }
        public string FileName { get; internal set; }
        public string DisplayName { get; set; }
        public int Size { get; internal set; }
    }
}
