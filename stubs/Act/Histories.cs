// Stand-in for the host SDK's histories and supplemental files (attachments): entries are kept
// in the in-memory XmlDatabase and written back with it; attachments are copied into its folder.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Act.Framework.Companies;
using Act.Framework.Contacts;
using Act.Framework.Database;
using Act.Framework.Groups;
using Act.Framework.SupplementalFiles;

namespace Act.Framework.Histories
{
    public class HistoryType
    {
        public HistoryType(int id, string name) { HistoryTypeId = id; Name = name; }
        public int HistoryTypeId { get; }
        public string Name { get; }
        public override string ToString() => Name;
    }

    public class History
    {
        public Guid ID { get; set; } = Guid.NewGuid();
        public HistoryType Type { get; set; }
        public DateTime StartTime { get; set; }
        public DateTime EndTime { get; set; }
        public string Regarding { get; set; }
        public string Details { get; set; }
        /// <summary>The stored attachment's full path, or null.</summary>
        public string AttachmentFileName { get; set; }
        public ContactList Contacts { get; set; }
        public GroupList Groups { get; set; }
        public CompanyList Companies { get; set; }
    }

    public class HistoryManager
    {
        readonly XmlDatabase db;
        internal HistoryManager(XmlDatabase db) { this.db = db; }

        public HistoryType[] GetHistoryTypes() => db.HistoryTypes.ToArray();

        /// <summary>Stores one entry for the given contacts, groups and companies (null lists count as empty).</summary>
        public History CreateHistory(ContactList contacts, GroupList groups, CompanyList companies, Guid relatedId,
            HistoryType type, bool isPrivate, DateTime startTime, DateTime endTime, string regarding, string details,
            Attachment attachment)
        {
            var history = new History
            {
                Type = type ?? throw new ArgumentNullException(nameof(type)),
                StartTime = startTime,
                EndTime = endTime,
                Regarding = regarding,
                Details = details,
                AttachmentFileName = attachment?.FileName,
                Contacts = new ContactList(contacts?.ToList() ?? new List<Contact>()),
                Groups = new GroupList(groups?.ToList() ?? new List<Group>()),
                Companies = new CompanyList(companies?.ToList() ?? new List<Company>()),
            };
            db.Histories.Add(history);
            return history;
        }

        public History[] GetHistories() => db.Histories.ToArray();
        public History[] GetHistories(Contact contact) => db.Histories.Where(h => h.Contacts.Any(c => c.ID == contact.ID)).ToArray();
    }
}

namespace Act.Framework.SupplementalFiles
{
    public enum AttachmentMate { History }

    public class Attachment
    {
        internal Attachment(AttachmentMate mate, string fileName, string displayName)
        {
            Mate = mate;
            FileName = fileName;
            DisplayName = displayName;
        }

        public AttachmentMate Mate { get; }
        /// <summary>The stored copy's full path.</summary>
        public string FileName { get; }
        public string DisplayName { get; }
    }

    public class SupplementalFileManager
    {
        readonly XmlDatabase db;
        internal SupplementalFileManager(XmlDatabase db) { this.db = db; }

        /// <summary>Copies the file into the database's attachments folder as "name.ext" ("name (2).ext" ... when taken).</summary>
        public Attachment CreateAttachment(AttachmentMate mate, string fileName, string displayName, bool reserved)
        {
            string source = fileName.Replace('\\', '/');
            string name = (displayName ?? "").TrimEnd('.');
            if (name == "") name = Path.GetFileNameWithoutExtension(source);
            string ext = Path.GetExtension(source);
            Directory.CreateDirectory(db.AttachmentsFolder);
            string target = Path.Combine(db.AttachmentsFolder, name + ext);
            for (int i = 2; File.Exists(target); i++)
                target = Path.Combine(db.AttachmentsFolder, name + " (" + i + ")" + ext);
            File.Copy(source, target);
            return new Attachment(mate, target, name);
        }
    }
}
