// Stand-in for the host's database: one XML file loaded into memory, written back by Save.
// Loaded databases are registered by name, so every ActFramework logging on to that name shares one.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using Act.Framework.Companies;
using Act.Framework.Contacts;
using Act.Framework.Groups;
using Act.Framework.Histories;
using Act.Framework.MutableEntities;

namespace Act.Framework.Database
{
    public class XmlDatabase
    {
        static readonly Dictionary<string, XmlDatabase> loaded = new Dictionary<string, XmlDatabase>(StringComparer.OrdinalIgnoreCase);
        static readonly CultureInfo Inv = CultureInfo.InvariantCulture;
        string templates, attachments;

        public string FilePath { get; private set; }
        public string Name { get; private set; }
        public string Host { get; private set; }
        public Version Version { get; private set; }
        public Guid UserId { get; private set; }
        public string UserLogOn { get; private set; }
        public string Password { get; private set; }
        public Guid UserContactId { get; private set; }
        public string TemplatesFolder => Folder(templates);
        public string AttachmentsFolder => Folder(attachments);
        public List<ContactFieldDescriptor> ContactFields { get; } = new List<ContactFieldDescriptor>();
        public List<Contact> Contacts { get; } = new List<Contact>();
        public List<Company> Companies { get; } = new List<Company>();
        public List<Group> Groups { get; } = new List<Group>();
        public List<HistoryType> HistoryTypes { get; } = new List<HistoryType>();
        public List<History> Histories { get; } = new List<History>();

        /// <summary>The loaded database of that name, or null.</summary>
        public static XmlDatabase Find(string name) =>
            name != null && loaded.TryGetValue(name, out var db) ? db : null;

        /// <summary>"localhost", "." and this machine's name are this machine, as is the host written in the file.</summary>
        internal bool IsHost(string host) =>
            new[] { Host, "localhost", ".", Environment.MachineName }.Contains(host ?? "", StringComparer.OrdinalIgnoreCase);

        string Folder(string relative) => Path.GetFullPath(Path.Combine(Path.GetDirectoryName(FilePath), relative));

        /// <summary>Loads the file and registers it under its name (replacing one loaded before).</summary>
        public static XmlDatabase Load(string path)
        {
            var root = XDocument.Load(path).Root;
            var user = root.Element("user");
            var db = new XmlDatabase
            {
                FilePath = Path.GetFullPath(path),
                Name = (string)root.Attribute("name"),
                Host = (string)root.Attribute("host") ?? "localhost",
                Version = new Version((string)root.Attribute("version")),
                templates = (string)root.Attribute("templates") ?? "Templates",
                attachments = (string)root.Attribute("attachments") ?? "Attachments",
                UserId = (Guid)user.Attribute("id"),
                UserLogOn = (string)user.Attribute("logon"),
                Password = (string)user.Attribute("password") ?? "",
                UserContactId = (Guid?)user.Attribute("contact") ?? Guid.Empty,
            };
            foreach (var f in Items(root, "contactFields"))
                db.ContactFields.Add(new ContactFieldDescriptor((string)f.Attribute("name"), (string)f.Attribute("display"),
                    (FieldDataType)Enum.Parse(typeof(FieldDataType), (string)f.Attribute("type") ?? "Character", true)));
            foreach (var e in Items(root, "contacts"))
                db.Contacts.Add(ReadValues(e, new Contact { CompanyID = (Guid?)e.Attribute("company") ?? Guid.Empty }, db.TypeOf));
            foreach (var e in Items(root, "companies"))
                db.Companies.Add(ReadValues(e, new Company { ParentID = (Guid?)e.Attribute("parent") ?? Guid.Empty }, n => FieldDataType.Character));
            foreach (var e in Items(root, "groups"))
                db.Groups.Add(ReadValues(e, new Group { ParentID = (Guid?)e.Attribute("parent") ?? Guid.Empty }, n => FieldDataType.Character));
            foreach (var c in db.Companies) c.HasSubCompanies = db.Companies.Any(s => s.ParentID == c.ID);
            foreach (var g in db.Groups) g.HasSubGroups = db.Groups.Any(s => s.ParentID == g.ID);
            foreach (var e in Items(root, "historyTypes"))
                db.HistoryTypes.Add(new HistoryType((int)e.Attribute("id"), (string)e.Attribute("name")));
            foreach (var e in Items(root, "histories"))
            {
                string attachment = (string)e.Attribute("attachment");
                db.Histories.Add(new History
                {
                    ID = (Guid)e.Attribute("id"),
                    Type = db.HistoryTypes.First(t => t.HistoryTypeId == (int)e.Attribute("type")),
                    StartTime = DateTime.Parse((string)e.Attribute("start"), Inv),
                    EndTime = DateTime.Parse((string)e.Attribute("end"), Inv),
                    Regarding = (string)e.Attribute("regarding"),
                    Details = e.Value,
                    AttachmentFileName = string.IsNullOrEmpty(attachment) ? null : db.Folder(attachment),
                    Contacts = new ContactList(ByIds(db.Contacts, e, "contacts")),
                    Groups = new GroupList(ByIds(db.Groups, e, "groups")),
                    Companies = new CompanyList(ByIds(db.Companies, e, "companies")),
                });
            }
            loaded[db.Name] = db;
            return db;
        }

        /// <summary>Writes the database back to its file.</summary>
        public void Save()
        {
            string dir = Path.GetDirectoryName(FilePath) + Path.DirectorySeparatorChar;
            var root = new XElement("database",
                new XAttribute("name", Name), new XAttribute("host", Host), new XAttribute("version", Version),
                new XAttribute("templates", templates), new XAttribute("attachments", attachments),
                new XElement("user", new XAttribute("id", UserId), new XAttribute("logon", UserLogOn),
                    new XAttribute("password", Password), new XAttribute("contact", UserContactId)),
                new XElement("contactFields", ContactFields.Select(f => new XElement("field", new XAttribute("name", f.Name),
                    new XAttribute("display", f.DisplayName), new XAttribute("type", f.ACTFieldType)))),
                new XElement("contacts", Contacts.Select(c => WriteValues(new XElement("contact", new XAttribute("id", c.ID),
                    c.CompanyID == Guid.Empty ? null : new XAttribute("company", c.CompanyID)), c))),
                new XElement("companies", Companies.Select(c => WriteValues(new XElement("company", new XAttribute("id", c.ID),
                    c.ParentID == Guid.Empty ? null : new XAttribute("parent", c.ParentID)), c))),
                new XElement("groups", Groups.Select(g => WriteValues(new XElement("group", new XAttribute("id", g.ID),
                    g.ParentID == Guid.Empty ? null : new XAttribute("parent", g.ParentID)), g))),
                new XElement("historyTypes", HistoryTypes.Select(t => new XElement("historyType",
                    new XAttribute("id", t.HistoryTypeId), new XAttribute("name", t.Name)))),
                new XElement("histories", Histories.Select(h => new XElement("history",
                    new XAttribute("id", h.ID), new XAttribute("type", h.Type.HistoryTypeId),
                    new XAttribute("start", h.StartTime.ToString("s")), new XAttribute("end", h.EndTime.ToString("s")),
                    new XAttribute("regarding", h.Regarding ?? ""),
                    h.AttachmentFileName == null ? null : new XAttribute("attachment",
                        h.AttachmentFileName.StartsWith(dir) ? h.AttachmentFileName.Substring(dir.Length) : h.AttachmentFileName),
                    new XAttribute("contacts", Ids(h.Contacts)), new XAttribute("groups", Ids(h.Groups)),
                    new XAttribute("companies", Ids(h.Companies)), h.Details ?? ""))));
            new XDocument(root).Save(FilePath);
        }

        internal ContactFieldDescriptor ContactField(string name) =>
            ContactFields.FirstOrDefault(f => string.Equals(f.Name, name, StringComparison.OrdinalIgnoreCase))
            ?? throw new ArgumentException("Unknown contact field: " + name);

        FieldDataType TypeOf(string field) =>
            ContactFields.FirstOrDefault(f => string.Equals(f.Name, field, StringComparison.OrdinalIgnoreCase))?.ACTFieldType ?? FieldDataType.Character;

        static IEnumerable<XElement> Items(XElement root, string list) => root.Element(list)?.Elements() ?? Enumerable.Empty<XElement>();

        static T ReadValues<T>(XElement e, T entity, Func<string, FieldDataType> typeOf) where T : MutableEntity
        {
            entity.ID = (Guid)e.Attribute("id");
            foreach (var v in e.Elements("value"))
            {
                string field = (string)v.Attribute("field"), text = v.Value;
                switch (typeOf(field))
                {
                    case FieldDataType.Logical: entity[field] = text == "1" || text.Equals("true", StringComparison.OrdinalIgnoreCase); break;
                    case FieldDataType.Date:
                    case FieldDataType.DateTime: entity[field] = text == "" ? (object)null : DateTime.Parse(text, Inv); break;
                    case FieldDataType.Number:
                    case FieldDataType.Currency: entity[field] = text == "" ? (object)null : decimal.Parse(text, Inv); break;
                    default: entity[field] = text; break;
                }
            }
            return entity;
        }

        static XElement WriteValues(XElement e, MutableEntity entity)
        {
            foreach (var v in entity.Values)
                e.Add(new XElement("value", new XAttribute("field", v.Key),
                    v.Value is DateTime d ? d.ToString("s") : v.Value is bool b ? (b ? "true" : "false") : Convert.ToString(v.Value, Inv)));
            return e;
        }

        static List<T> ByIds<T>(List<T> all, XElement e, string attribute) where T : MutableEntity
        {
            var ids = ((string)e.Attribute(attribute) ?? "").Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries).Select(Guid.Parse).ToList();
            return all.Where(x => ids.Contains(x.ID)).ToList();
        }

        static string Ids<T>(IEnumerable<T> items) where T : MutableEntity => string.Join(" ", items.Select(x => x.ID));
    }
}
