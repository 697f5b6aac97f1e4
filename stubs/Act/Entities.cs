// Stand-in for the host SDK's contacts, companies, groups, lookups, phones and opportunities:
// entities, lists, field descriptors and managers working on the in-memory XmlDatabase.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;
using Act.Framework.Companies;
using Act.Framework.ComponentModel;
using Act.Framework.Database;
using Act.Framework.Groups;
using Act.Framework.MutableEntities;

namespace Act.Framework.Contacts
{
    public class Contact : MutableEntity
    {
        public string FullName => Text("TBL_CONTACT.FULLNAME");
        public string Company => Text("TBL_CONTACT.COMPANYNAME");
        /// <summary>The linked company's ID, Guid.Empty for none.</summary>
        public Guid CompanyID { get; set; }
    }

    public class ContactList : ReadOnlyCollection<Contact>
    {
        public ContactList(IList<Contact> contacts) : base(contacts) { }
    }

    public class ContactFieldDescriptor : MutableEntityFieldDescriptor
    {
        public ContactFieldDescriptor(string realName, string displayName, FieldDataType type)
            : base(realName, displayName, type) { }
    }

    /// <summary>
    /// GetContactFieldDescriptor ignores its realName flag and always matches the real
    /// "TABLE.COLUMN" name, and the company and group lookups do the same. In the host SDK a false
    /// flag means the name is a display name, so a call passing a display name with false works
    /// there but throws here.
    /// </summary>
    public class ContactManager
    {
        readonly XmlDatabase db;
        internal ContactManager(XmlDatabase db) { this.db = db; }

        /// <summary>The field of that real name, e.g. "TBL_CONTACT.FULLNAME"; throws for an unknown name.</summary>
        public ContactFieldDescriptor GetContactFieldDescriptor(string name, bool realName) => db.ContactField(name);

        public ContactFieldDescriptor[] GetFieldDescriptors() => db.ContactFields.ToArray();
        public Contact GetMyRecord() => db.Contacts.FirstOrDefault(c => c.ID == db.UserContactId);
        public ContactList GetContacts(SortCriteria[] sort) => new ContactList(SortCriteria.Apply(db.Contacts, sort));

        /// <summary>A list of the one contact; empty for null.</summary>
        public ContactList GetContactAsContactList(Contact contact) =>
            new ContactList(contact == null ? new List<Contact>() : new List<Contact> { contact });

        /// <summary>The company linked to the contact, or null.</summary>
        public Company GetLinkedCompany(Contact contact) => db.Companies.FirstOrDefault(c => c.ID == contact.CompanyID);
    }
}

namespace Act.Framework.Companies
{
    public class Company : MutableEntity
    {
        public string Name => Text("TBL_COMPANY.NAME");
        public Guid ParentID { get; set; }
        public bool HasSubCompanies { get; internal set; }
    }

    public class CompanyList : ReadOnlyCollection<Company>
    {
        public CompanyList(IList<Company> companies) : base(companies) { }
    }

    public class CompanyFieldDescriptor : MutableEntityFieldDescriptor
    {
        public CompanyFieldDescriptor(string realName) : base(realName, realName, FieldDataType.Character) { }
    }

    public class CompanyManager
    {
        readonly XmlDatabase db;
        internal CompanyManager(XmlDatabase db) { this.db = db; }

        /// <summary>Any name "TBL_COMPANY.*"; throws for another table.</summary>
        public CompanyFieldDescriptor GetCompanyFieldDescriptor(string name, bool realName) =>
            name != null && name.StartsWith("TBL_COMPANY.", StringComparison.OrdinalIgnoreCase)
                ? new CompanyFieldDescriptor(name) : throw new ArgumentException("Unknown company field: " + name);

        public CompanyList GetCompaniesByID(SortCriteria[] sort, Guid[] ids) => Get(sort, c => ids.Contains(c.ID));
        public CompanyList GetTopLevelCompanies(SortCriteria[] sort) => Get(sort, c => c.ParentID == Guid.Empty);
        public CompanyList GetSubCompanies(Company parent, SortCriteria[] sort) => Get(sort, c => c.ParentID == parent.ID);

        /// <summary>A list of the one company; empty for null.</summary>
        public CompanyList GetCompanyAsCompanyList(Company company) =>
            new CompanyList(company == null ? new List<Company>() : new List<Company> { company });

        internal CompanyList Get(SortCriteria[] sort, Func<Company, bool> where) =>
            new CompanyList(SortCriteria.Apply(db.Companies.Where(where), sort));
    }
}

namespace Act.Framework.Groups
{
    public class Group : MutableEntity
    {
        public string Name => Text("TBL_GROUP.NAME");
        public Guid ParentID { get; set; }
        public bool HasSubGroups { get; internal set; }
    }

    public class GroupList : ReadOnlyCollection<Group>
    {
        public GroupList(IList<Group> groups) : base(groups) { }
    }

    public class GroupFieldDescriptor : MutableEntityFieldDescriptor
    {
        public GroupFieldDescriptor(string realName) : base(realName, realName, FieldDataType.Character) { }
    }

    public class GroupManager
    {
        readonly XmlDatabase db;
        internal GroupManager(XmlDatabase db) { this.db = db; }

        /// <summary>Any name "TBL_GROUP.*"; throws for another table.</summary>
        public GroupFieldDescriptor GetGroupFieldDescriptor(string name, bool realName) =>
            name != null && name.StartsWith("TBL_GROUP.", StringComparison.OrdinalIgnoreCase)
                ? new GroupFieldDescriptor(name) : throw new ArgumentException("Unknown group field: " + name);

        public GroupList GetGroupsByID(SortCriteria[] sort, Guid[] ids) => Get(sort, g => ids.Contains(g.ID));
        public GroupList GetTopLevelGroups(SortCriteria[] sort) => Get(sort, g => g.ParentID == Guid.Empty);
        public GroupList GetSubGroups(Group parent, SortCriteria[] sort) => Get(sort, g => g.ParentID == parent.ID);

        internal GroupList Get(SortCriteria[] sort, Func<Group, bool> where) =>
            new GroupList(SortCriteria.Apply(db.Groups.Where(where), sort));
    }
}

namespace Act.Framework.Lookups
{
    public enum OperatorEnum { EqualTo, StartsWith, Contains }

    public class LookupManager
    {
        readonly XmlDatabase db;
        internal LookupManager(XmlDatabase db) { this.db = db; }

        public CompanyLookup LookupCompaniesReplace(string value, OperatorEnum op, PropertyDescriptor field) =>
            new CompanyLookup(db.Companies.Where(c => Matches(field.GetValue(c), value, op)).ToList());

        public GroupLookup LookupGroupsReplace(string value, OperatorEnum op, PropertyDescriptor field) =>
            new GroupLookup(db.Groups.Where(g => Matches(field.GetValue(g), value, op)).ToList());

        static bool Matches(object fieldValue, string value, OperatorEnum op)
        {
            string s = Convert.ToString(fieldValue) ?? "";
            value = value ?? "";
            switch (op)
            {
                case OperatorEnum.StartsWith: return s.StartsWith(value, StringComparison.CurrentCultureIgnoreCase);
                case OperatorEnum.Contains: return s.IndexOf(value, StringComparison.CurrentCultureIgnoreCase) >= 0;
                default: return string.Equals(s, value, StringComparison.CurrentCultureIgnoreCase);
            }
        }
    }

    public class CompanyLookup
    {
        readonly List<Company> found;
        internal CompanyLookup(List<Company> found) { this.found = found; }
        public CompanyList GetCompanies(SortCriteria[] sort) => new CompanyList(SortCriteria.Apply(found, sort));
    }

    public class GroupLookup
    {
        readonly List<Group> found;
        internal GroupLookup(List<Group> found) { this.found = found; }
        public GroupList GetGroups(SortCriteria[] sort) => new GroupList(SortCriteria.Apply(found, sort));
    }
}

namespace Act.Framework.Phones
{
    /// <summary>A phone value; CountryCode is "" when the stored text has none.</summary>
    public class PhoneNumber
    {
        public PhoneNumber(string countryCode, string number) { CountryCode = countryCode; Number = number; }
        public string CountryCode { get; }
        public string Number { get; }

        /// <summary>"+49 89 1234" gives "49" and "89 1234" (the code ends at the first blank); "089 1234" gives "" and "089 1234".</summary>
        public static PhoneNumber Parse(string text)
        {
            text = (text ?? "").Trim();
            if (!text.StartsWith("+")) return new PhoneNumber("", text);
            int blank = text.IndexOf(' ');
            return blank < 0 ? new PhoneNumber(text.Substring(1), "") : new PhoneNumber(text.Substring(1, blank - 1), text.Substring(blank + 1).Trim());
        }

        public override string ToString() => CountryCode == "" ? Number : "+" + CountryCode + " " + Number;
    }

    public class PhoneNumberFieldDescriptor
    {
        readonly PropertyDescriptor descriptor;
        internal PhoneNumberFieldDescriptor(PropertyDescriptor descriptor) { this.descriptor = descriptor; }
        public string Name => descriptor.Name;
        public PhoneNumber GetValue(object contact) => PhoneNumber.Parse(Convert.ToString(descriptor.GetValue(contact)));
    }

    public class PhoneManager
    {
        readonly XmlDatabase db;
        internal PhoneManager(XmlDatabase db) { this.db = db; }

        /// <summary>The contact field of that name, read as a PhoneNumber; throws for an unknown name.</summary>
        public PhoneNumberFieldDescriptor GetPhoneNumberFieldDescriptor(string name) =>
            new PhoneNumberFieldDescriptor(db.ContactField(name));
    }
}

namespace Act.Framework.Opportunities
{
    /// <summary>An opportunity holding its values by column name, e.g. opp["NAME"].</summary>
    public class Opportunity : MutableEntity { }

    /// <summary>A product of an opportunity holding its values by column name, e.g. p["UNITDISCOUNT"].</summary>
    public class Product : MutableEntity { }

    public class OpportunityManager
    {
        /// <summary>The fixed columns of TBL_OPPORTUNITY.</summary>
        public static readonly string[] Columns = { "NAME", "STATUS", "STAGE", "PROBABILITY", "TOTAL", "CLOSEDATE" };

        /// <summary>A column name without table prefix; throws for an unknown one.</summary>
        public MutableEntityFieldDescriptor GetFieldDescriptor(string name) =>
            Columns.Contains(name, StringComparer.OrdinalIgnoreCase)
                ? new MutableEntityFieldDescriptor("TBL_OPPORTUNITY", name.ToUpperInvariant(), name, FieldDataType.Character, name)
                : throw new ArgumentException("Unknown opportunity field: " + name);
    }

    public class ProductManager
    {
        /// <summary>The fixed columns of TBL_OPPORTUNITY_PRODUCT.</summary>
        public static readonly string[] Columns = { "NAME", "ITEMNUMBER", "QUANTITY", "PRICE", "UNITDISCOUNT", "TOTAL" };

        public DBFieldDescriptor[] GetOpportunityProductFieldDescriptors() =>
            Columns.Select(c => new DBFieldDescriptor("TBL_OPPORTUNITY_PRODUCT", c, c, FieldDataType.Character, c)).ToArray();
    }
}
