// Stand-in for ADOX as the program calls it (019 modGeneral: Catalog.Tables, Table.Columns,
// Column with Name, Type, Properties and ParentCatalog): the tables and columns of the SQLite
// database behind an ADODB stand-in connection; Columns.Append adds the column to the table.
// Own code, written from the callers.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using Mono.Data.Sqlite;

namespace ADOX
{
    public class Catalog
    {
        public ADODB.Connection ActiveConnection { get; set; }
        internal SqliteConnection Db { get { return ActiveConnection.Sqlite; } }
        public Tables Tables { get { return new Tables(this); } }

        internal List<string> Query(string sql, int column)
        {
            var list = new List<string>();
            using (var cmd = Db.CreateCommand()) { cmd.CommandText = sql; using (var r = cmd.ExecuteReader()) while (r.Read()) list.Add(Convert.ToString(r.GetValue(column))); }
            return list;
        }
    }

    public class Tables
    {
        readonly Catalog cat; readonly List<string> names;
        /// <summary>
        /// Views are left out here, while ADOX Tables lists views as well as tables.
        /// </summary>
        internal Tables(Catalog cat) { this.cat = cat; names = cat.Query("SELECT name FROM sqlite_master WHERE type='table' AND name NOT LIKE 'sqlite%' ORDER BY name", 0); }
        public int Count { get { return names.Count; } }
        public Table this[object Item]
        {
            get
            {
                string name = Item is string ? names.FirstOrDefault(n => string.Equals(n, (string)Item, StringComparison.OrdinalIgnoreCase)) : names[Convert.ToInt32(Item)];
                if (name == null) throw new ArgumentException("Item cannot be found in the collection: " + Item);
                return new Table(cat, name);
            }
        }
    }

    public class Table
    {
        readonly Catalog cat;
        internal Table(Catalog cat, string name) { this.cat = cat; Name = name; }
        public string Name { get; }
        public Columns Columns { get { return new Columns(cat, Name); } }
    }

    public class Columns
    {
        readonly Catalog cat; readonly string table; readonly List<string> names;
        internal Columns(Catalog cat, string table) { this.cat = cat; this.table = table; names = cat.Query("PRAGMA table_info([" + table + "])", 1); }
        public int Count { get { return names.Count; } }
        /// <summary>
        /// A name is not checked against the table, and the column comes back with only that name
        /// and the default type; ADOX throws for a missing name and gives the column's real type.
        /// </summary>
        public Column this[object Item] { get { return new Column { Name = Item is string ? (string)Item : names[Convert.ToInt32(Item)] }; } }

        /// <summary>Adds the column to the table: its type, default and (with a default) NOT NULL.</summary>
        public void Append(object Item)
        {
            var c = (Column)Item;
            string sql = "ALTER TABLE [" + table + "] ADD COLUMN [" + c.Name + "] " + TypeName(c.Type);
            object def = c.Properties["Default"].Value;
            if (def != null && !(def is DBNull))
            {
                if (def is bool) def = (bool)def ? -1 : 0;
                sql += " DEFAULT " + (def is string ? "'" + ((string)def).Replace("'", "''") + "'" : Convert.ToString(def, CultureInfo.InvariantCulture));
                if (false.Equals(c.Properties["Nullable"].Value)) sql += " NOT NULL";
            }
            using (var cmd = cat.Db.CreateCommand()) { cmd.CommandText = sql; cmd.ExecuteNonQuery(); }
        }

        static string TypeName(ADODB.DataTypeEnum t)
        {
            switch (t)
            {
                case ADODB.DataTypeEnum.adBoolean: return "BIT";
                case ADODB.DataTypeEnum.adDate: return "DATETIME";
                case ADODB.DataTypeEnum.adSmallInt: return "SHORT";
                case ADODB.DataTypeEnum.adInteger: return "LONG";
                case ADODB.DataTypeEnum.adSingle: return "SINGLE";
                case ADODB.DataTypeEnum.adDouble: return "DOUBLE";
                case ADODB.DataTypeEnum.adCurrency: return "CURRENCY";
                case ADODB.DataTypeEnum.adLongVarWChar: return "MEMO";
                case ADODB.DataTypeEnum.adLongVarBinary: return "LONGBINARY";
                default: return "TEXT(255)";
            }
        }
    }

    public class Column
    {
        public string Name { get; set; }
        public ADODB.DataTypeEnum Type { get; set; } = ADODB.DataTypeEnum.adVarWChar;
        public Catalog ParentCatalog { get; set; }
        public Properties Properties { get; } = new Properties();
    }

    public class Properties
    {
        readonly Dictionary<string, Property> map = new Dictionary<string, Property>(StringComparer.OrdinalIgnoreCase);
        /// <summary>
        /// Any name gives a new empty property in this stub, unlike ADOX, which throws for a
        /// property the provider does not define.
        /// </summary>
        public Property this[string Item] { get { Property p; if (!map.TryGetValue(Item, out p)) map[Item] = p = new Property(); return p; } }
    }

    public class Property { public object Value { get; set; } }
}
