// Stand-in for the host SDK's Act.Framework core: the framework (logon and managers), sorting,
// field descriptors and the entity base. Works on the in-memory XmlDatabase.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;
using System.Linq;
using Act.Framework.Companies;
using Act.Framework.ComponentModel;
using Act.Framework.Contacts;
using Act.Framework.Database;
using Act.Framework.Groups;
using Act.Framework.Histories;
using Act.Framework.Lookups;
using Act.Framework.MutableEntities;
using Act.Framework.Opportunities;
using Act.Framework.Phones;
using Act.Framework.SupplementalFiles;

namespace Act.Framework
{
    /// <summary>A logon to one database loaded by XmlDatabase.Load (found by its name).</summary>
    public class ActFramework
    {
        public XmlDatabase Store { get; private set; }
        public bool IsLoggedOn { get; private set; }
        public User CurrentUser { get; private set; }
        public string CurrentDatabase => Store?.Name;
        public string CurrentHost => Store?.Host;
        public ContactManager Contacts { get; private set; }
        public CompanyManager Companies { get; private set; }
        public GroupManager Groups { get; private set; }
        public HistoryManager Histories { get; private set; }
        public LookupManager Lookups { get; private set; }
        public OpportunityManager Opportunities { get; private set; }
        public ProductManager Products { get; private set; }
        public SupplementalFileManager SupplementalFileManager { get; private set; }
        public PhoneManager PhoneManager { get; private set; }

        public void LogOn(string user, string password, string host, string database)
        {
            var db = XmlDatabase.Find(database)
                ?? throw new InvalidOperationException("Database not found: " + database);
            if (!db.IsHost(host)) throw new InvalidOperationException("Host not found: " + host);
            if (!string.Equals(user, db.UserLogOn, StringComparison.OrdinalIgnoreCase) || (password ?? "") != db.Password)
                throw new UnauthorizedAccessException("Wrong user name or password.");
            Store = db;
            CurrentUser = new User(db.UserId, db.UserLogOn);
            Contacts = new ContactManager(db);
            Companies = new CompanyManager(db);
            Groups = new GroupManager(db);
            Histories = new HistoryManager(db);
            Lookups = new LookupManager(db);
            Opportunities = new OpportunityManager();
            Products = new ProductManager();
            SupplementalFileManager = new SupplementalFileManager(db);
            PhoneManager = new PhoneManager(db);
            IsLoggedOn = true;
        }

        public void LogOff() => IsLoggedOn = false;
    }

    public class User
    {
        public User(Guid id, string logOn) { ID = id; UserLogOn = logOn; }
        public Guid ID { get; }
        public string UserLogOn { get; }
    }

    /// <summary>Sorts a list by a descriptor's value; honoured by every method taking SortCriteria[].</summary>
    public class SortCriteria
    {
        public SortCriteria(PropertyDescriptor descriptor, ListSortDirection direction)
        {
            Descriptor = descriptor;
            Direction = direction;
        }

        public PropertyDescriptor Descriptor { get; }
        public ListSortDirection Direction { get; }

        internal static List<T> Apply<T>(IEnumerable<T> items, SortCriteria[] criteria)
        {
            IOrderedEnumerable<T> sorted = null;
            foreach (var c in (criteria ?? new SortCriteria[0]).Where(c => c?.Descriptor != null))
            {
                Func<T, object> key = e => c.Descriptor.GetValue(e);
                bool asc = c.Direction == ListSortDirection.Ascending;
                sorted = sorted == null
                    ? (asc ? items.OrderBy(key, ValueComparer.Instance) : items.OrderByDescending(key, ValueComparer.Instance))
                    : (asc ? sorted.ThenBy(key, ValueComparer.Instance) : sorted.ThenByDescending(key, ValueComparer.Instance));
            }
            return (sorted ?? items).ToList();
        }

        class ValueComparer : IComparer<object>
        {
            public static readonly ValueComparer Instance = new ValueComparer();
            public int Compare(object x, object y) =>
                x is string || y is string
                    ? string.Compare(Convert.ToString(x), Convert.ToString(y), StringComparison.CurrentCultureIgnoreCase)
                    : Comparer.Default.Compare(x, y);
        }
    }
}

namespace Act.Framework.Database
{
    public enum FieldDataType { Character, Memo, Number, Currency, Logical, Date, DateTime, PhoneNumber, Email, URL }
}

namespace Act.Framework.ComponentModel
{
    /// <summary>A field of a table: Name is "TABLE.COLUMN"; reads the entity's value stored under its key.</summary>
    public class DBFieldDescriptor : PropertyDescriptor
    {
        readonly string key, displayName;

        public DBFieldDescriptor(string tableName, string columnName, string displayName, FieldDataType type, string key)
            : base(tableName + "." + columnName, null)
        {
            TableName = tableName;
            ColumnName = columnName;
            this.displayName = displayName;
            ACTFieldType = type;
            this.key = key;
        }

        public string TableName { get; }
        public string ColumnName { get; }
        public FieldDataType ACTFieldType { get; }
        public override string DisplayName => displayName;
        public override Type ComponentType => typeof(MutableEntity);
        public override bool IsReadOnly => false;
        public override Type PropertyType => typeof(object);
        public override object GetValue(object component) => ((MutableEntity)component)[key];
        public override void SetValue(object component, object value) => ((MutableEntity)component)[key] = value;
        public override bool CanResetValue(object component) => false;
        public override void ResetValue(object component) { }
        public override bool ShouldSerializeValue(object component) => false;

        internal static string Table(string realName) => realName.Substring(0, Math.Max(0, realName.LastIndexOf('.')));
        internal static string Column(string realName) => realName.Substring(realName.LastIndexOf('.') + 1);
    }
}

namespace Act.Framework.MutableEntities
{
    /// <summary>An entity holding its values by field name (case-insensitive).</summary>
    public abstract class MutableEntity
    {
        internal readonly Dictionary<string, object> Values = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);

        public Guid ID { get; set; } = Guid.NewGuid();

        public object this[string name]
        {
            get => Values.TryGetValue(name, out var v) ? v : null;
            set => Values[name] = value;
        }

        /// <summary>The value of a field by its real name, e.g. "TBL_COMPANY.BUSINESS_CITY".</summary>
        public object Fields(string name, bool realName) => this[name];

        internal string Text(string name) => Convert.ToString(this[name], CultureInfo.CurrentCulture);
    }

    /// <summary>A field of an entity, read from the value stored under key.</summary>
    public class MutableEntityFieldDescriptor : DBFieldDescriptor
    {
        public MutableEntityFieldDescriptor(string tableName, string columnName, string displayName, FieldDataType type, string key)
            : base(tableName, columnName, displayName, type, key) { }

        /// <summary>A field keyed by its real name "TABLE.COLUMN".</summary>
        public MutableEntityFieldDescriptor(string realName, string displayName, FieldDataType type)
            : this(Table(realName), Column(realName), displayName, type, realName) { }
    }
}
