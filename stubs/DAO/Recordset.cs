// Stand-in for DAO's Recordset, Fields, Field and Properties as the program calls them, over
// SQLite. Own code, written from the callers. The rows are read when the recordset opens; a
// recordset on one table (by name, or SELECT * FROM one table) can add, edit and delete rows,
// which are written at once. A table recordset's Index names an SQLite index of that table
// (the name itself or "<table>_<name>"; "PrimaryKey" is the key) and Seek("=", keys) finds by it.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;

namespace DAO
{
    public class Recordset
    {
        readonly Database db;
        readonly string table;          // base table when the rows can be changed
        readonly bool readOnly;
        readonly List<string> names = new List<string>();
        readonly List<DataTypeEnum> types = new List<DataTypeEnum>();
        List<object[]> rows = new List<object[]>();
        List<long> ids = new List<long>();
        int pos;
        bool deleted;
        object[] buffer;
        bool[] changed;
        string index;

        public Fields Fields { get; }
        // The table's name for a recordset opened on a table by name, else the SQL it was opened with.
        public string Name { get; }
        public EditModeEnum EditMode { get; private set; }
        public bool NoMatch { get; private set; }

        static readonly Regex wholeTable = new Regex(@"^\s*SELECT\s+\*\s+FROM\s+(\[[^\]]+\]|\w+)(\s+(WHERE|ORDER)\s.*)?$", RegexOptions.IgnoreCase | RegexOptions.Singleline);

        internal Recordset(Database db, string source, bool readOnly)
        {
            this.db = db; this.readOnly = readOnly;
            Name = source.Trim();
            string sql;
            var m = wholeTable.Match(source);
            if (Regex.IsMatch(source, @"^\s*(\[[^\]]+\]|\w+)\s*$")) { table = source.Trim().Trim('[', ']'); Name = table; sql = "SELECT rowid AS [MSysRowId], * FROM [" + table + "]"; }
            else if (m.Success) { table = m.Groups[1].Value.Trim('[', ']'); sql = Regex.Replace(Jet.Translate(source, null), @"^\s*SELECT\s+\*", "SELECT rowid AS [MSysRowId], *", RegexOptions.IgnoreCase); }
            else sql = Jet.Translate(source, null);
            var declared = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            if (table != null)
                using (var cmd = Jet.Command(db.Connection, "PRAGMA table_info([" + table + "])", null))
                using (var r = cmd.ExecuteReader())
                    while (r.Read()) declared[r.GetString(1)] = r.IsDBNull(2) ? "" : r.GetString(2);
            using (var cmd = Jet.Command(db.Connection, sql, null))
            using (var r = cmd.ExecuteReader())
            {
                int first = table != null ? 1 : 0;
                for (int i = first; i < r.FieldCount; i++)
                {
                    string name = r.GetName(i);
                    names.Add(name);
                    string decl;
                    types.Add(Jet.TypeOf(declared.TryGetValue(name, out decl) ? decl : r.GetDataTypeName(i)));
                }
                while (r.Read())
                {
                    var row = new object[names.Count];
                    for (int i = 0; i < row.Length; i++) row[i] = Jet.FromDb(Raw(r, i + first), types[i]);
                    rows.Add(row);
                    ids.Add(table != null ? Convert.ToInt64(r.GetValue(0)) : -1);
                }
            }
            Fields = new Fields(this);
        }

        // The stored value, without the provider's own conversion by declared type.
        static object Raw(Mono.Data.Sqlite.SqliteDataReader r, int i)
        {
            if (r.IsDBNull(i)) return DBNull.Value;
            try { return r.GetValue(i); } catch (FormatException) { return r.GetString(i); }
        }

        internal int FieldIndex(string name)
        {
            name = name.Trim().Trim('[', ']');
            int i = Jet.IndexOf(names, name);
            if (i < 0) throw new ArgumentException("Item not found in this collection: " + name);
            return i;
        }
        internal int FieldCount { get { return names.Count; } }
        internal string FieldName(int i) { return names[i]; }
        internal DataTypeEnum FieldType(int i) { return types[i]; }

        internal object GetValue(int i)
        {
            if (EditMode != EditModeEnum.dbEditNone) return buffer[i];
            if (deleted || pos < 0 || pos >= rows.Count) throw new InvalidOperationException("No current record.");
            return rows[pos][i];
        }

        internal void SetValue(int i, object value)
        {
            if (EditMode == EditModeEnum.dbEditNone) throw new InvalidOperationException("Update or CancelUpdate without AddNew or Edit.");
            buffer[i] = value == null ? DBNull.Value : value;
            changed[i] = true;
        }

        public bool EOF { get { return pos >= rows.Count; } }
        public bool BOF { get { return pos < 0 || rows.Count == 0; } }
        /// <summary>
        /// In DAO, a dynaset or snapshot's RecordCount counts only the records accessed so far,
        /// until MoveLast. Here every row is read when the recordset opens, so the full count shows
        /// at once.
        /// </summary>
        public int RecordCount { get { return rows.Count; } }

        /// <summary>
        /// DAO's MoveFirst and MoveLast raise "No current record" on an empty recordset. These two
        /// only set the position, so the error comes later from GetValue. After MoveLast on no
        /// rows, BOF is true but EOF is false.
        /// </summary>
        public void MoveFirst() { pos = 0; deleted = false; }
        public void MoveLast() { pos = rows.Count - 1; deleted = false; }
        public void MoveNext()
        {
            if (EOF && !deleted) throw new InvalidOperationException("No current record.");
            if (deleted) deleted = false; else pos++;
        }

        void Writable() { if (table == null || readOnly) throw new InvalidOperationException("Database or object is read-only."); }

        public void AddNew()
        {
            Writable();
            buffer = new object[names.Count];
            for (int i = 0; i < buffer.Length; i++) buffer[i] = DBNull.Value;
            changed = new bool[names.Count];
            EditMode = EditModeEnum.dbEditAdd;
        }

        public void Edit()
        {
            Writable();
            // DAO's Edit raises "No current record" after Delete or past the last row. Here
            // deleted is not checked, so Edit after Delete copies the row that moved into the
            // deleted row's place. Past the end, rows[pos] throws ArgumentOutOfRangeException.
            buffer = (object[])rows[pos].Clone();
            changed = new bool[names.Count];
            EditMode = EditModeEnum.dbEditInProgress;
        }

        /// <summary>Writes the AddNew or Edit buffer to the table. The arguments have no meaning here.</summary>
        public void Update(object UpdateType = null, object Force = null)
        {
            if (EditMode == EditModeEnum.dbEditNone) throw new InvalidOperationException("Update or CancelUpdate without AddNew or Edit.");
            var cols = new List<string>(); var values = new List<object>();
            for (int i = 0; i < names.Count; i++)
                if (changed[i]) { cols.Add("[" + names[i] + "]"); values.Add(Jet.ToDb(buffer[i], types[i])); }
            if (EditMode == EditModeEnum.dbEditAdd)
            {
                string sql = cols.Count == 0 ? "INSERT INTO [" + table + "] DEFAULT VALUES"
                    : "INSERT INTO [" + table + "] (" + string.Join(", ", cols) + ") VALUES (" + string.Join(", ", cols.Select((c, k) => "@p" + k)) + ")";
                db.Run(sql, values);
                long id;
                using (var cmd = Jet.Command(db.Connection, "SELECT last_insert_rowid()", null)) id = Convert.ToInt64(cmd.ExecuteScalar());
                rows.Add(Reread(id)); ids.Add(id);
            }
            else if (cols.Count > 0)
            {
                values.Add(ids[pos]);
                db.Run("UPDATE [" + table + "] SET " + string.Join(", ", cols.Select((c, k) => c + " = @p" + k)) + " WHERE rowid = @p" + cols.Count, values);
                rows[pos] = Reread(ids[pos]);
            }
            EditMode = EditModeEnum.dbEditNone;
            buffer = null;
        }

        object[] Reread(long id)
        {
            var row = new object[names.Count];
            using (var cmd = Jet.Command(db.Connection, "SELECT " + string.Join(", ", names.Select(n => "[" + n + "]")) + " FROM [" + table + "] WHERE rowid = @p0", new object[] { id }))
            using (var r = cmd.ExecuteReader())
                if (r.Read()) for (int i = 0; i < row.Length; i++) row[i] = Jet.FromDb(Raw(r, i), types[i]);
            return row;
        }

        public void Delete()
        {
            Writable();
            if (deleted || EOF) throw new InvalidOperationException("No current record.");
            db.Run("DELETE FROM [" + table + "] WHERE rowid = @p0", new object[] { ids[pos] });
            rows.RemoveAt(pos); ids.RemoveAt(pos);
            deleted = true;
        }

        /// <summary>
        /// In DAO, any use of a closed recordset raises an error. This Close only empties the rows,
        /// so later calls see an empty recordset.
        /// </summary>
        public void Close() { rows = new List<object[]>(); ids = new List<long>(); }

        List<int> keyColumns = new List<int>();

        /// <summary>Orders the rows by the named index of the base table.</summary>
        public string Index
        {
            get { return index; }
            set
            {
                if (table == null) throw new InvalidOperationException("Operation is not supported for this type of object.");
                var cols = new List<string>();
                if (string.Equals(value, "PrimaryKey", StringComparison.OrdinalIgnoreCase))
                {
                    using (var cmd = Jet.Command(db.Connection, "PRAGMA table_info([" + table + "])", null))
                    using (var r = cmd.ExecuteReader())
                        while (r.Read()) if (Convert.ToInt32(r.GetValue(5)) > 0) cols.Add(r.GetString(1));
                }
                else
                {
                    string found = null;
                    using (var cmd = Jet.Command(db.Connection, "PRAGMA index_list([" + table + "])", null))
                    using (var r = cmd.ExecuteReader())
                        while (r.Read())
                        {
                            string n = r.GetString(1);
                            if (string.Equals(n, value, StringComparison.OrdinalIgnoreCase) || string.Equals(n, table + "_" + value, StringComparison.OrdinalIgnoreCase)) found = n;
                        }
                    if (found != null)
                        using (var cmd = Jet.Command(db.Connection, "PRAGMA index_info([" + found + "])", null))
                        using (var r = cmd.ExecuteReader())
                            while (r.Read()) cols.Add(r.GetString(2));
                }
                if (cols.Count == 0) throw new ArgumentException(value + " isn't an index in this table.");
                keyColumns = cols.Select(FieldIndex).ToList();
                var order = Enumerable.Range(0, rows.Count).OrderBy(i => i, Comparer<int>.Create((a, b) => CompareKeys(rows[a], rows[b]))).ToList();
                rows = order.Select(i => rows[i]).ToList(); ids = order.Select(i => ids[i]).ToList();
                index = value; pos = 0;
            }
        }

        int CompareKeys(object[] a, object[] b)
        {
            foreach (int k in keyColumns) { int c = CompareValue(a[k], b[k]); if (c != 0) return c; }
            return 0;
        }

        static int CompareValue(object a, object b)
        {
            if (a is DBNull || b is DBNull) return (a is DBNull ? 0 : 1) - (b is DBNull ? 0 : 1);
            if (a is string || b is string) return string.Compare(Convert.ToString(a, CultureInfo.InvariantCulture), Convert.ToString(b, CultureInfo.InvariantCulture), StringComparison.OrdinalIgnoreCase);
            if (a is DateTime || b is DateTime) return Convert.ToDateTime(a).CompareTo(Convert.ToDateTime(b));
            return Convert.ToDouble(a, CultureInfo.InvariantCulture).CompareTo(Convert.ToDouble(b, CultureInfo.InvariantCulture));
        }

        /// <summary>Finds the first row whose leading index columns equal the keys ("=" only).</summary>
        public void Seek(string Comparison, params object[] Keys)
        {
            if (index == null) throw new InvalidOperationException("Operation is not supported for this type of object.");
            // DAO's Seek also accepts "<", "<=", ">=" and ">". This stub throws
            // NotSupportedException for each of them.
            if (Comparison.Trim() != "=") throw new NotSupportedException("Seek " + Comparison);
            for (int i = 0; i < rows.Count; i++)
            {
                bool match = true;
                for (int k = 0; k < Keys.Length && k < keyColumns.Count && match; k++)
                {
                    object key = Keys[k] is Field ? ((Field)Keys[k]).Value : Keys[k];
                    match = !(key is DBNull) && !(rows[i][keyColumns[k]] is DBNull) && CompareValue(rows[i][keyColumns[k]], key is Enum ? Convert.ToInt64(key) : key) == 0;
                }
                if (match) { pos = i; deleted = false; NoMatch = false; return; }
            }
            // After a failed DAO Seek the current record is undefined. Here the position moves
            // past the last row, so EOF becomes true.
            NoMatch = true;
            pos = rows.Count;
        }
    }

    public class Fields : IEnumerable
    {
        readonly Recordset rs;
        readonly List<Field> own;      // fields of a TableDef not in the database yet
        internal Fields(Recordset rs) { this.rs = rs; }
        internal Fields() { own = new List<Field>(); }

        public int Count { get { return own != null ? own.Count : rs.FieldCount; } }

        public Field this[object Item]
        {
            get
            {
                if (own != null)
                {
                    if (!(Item is string)) return own[Convert.ToInt32(Item)];
                    foreach (var f in own) if (string.Equals(f.Name, (string)Item, StringComparison.OrdinalIgnoreCase)) return f;
                    throw new ArgumentException("Item not found in this collection: " + Item);
                }
                return new Field(rs, Item is string ? rs.FieldIndex((string)Item) : Convert.ToInt32(Item));
            }
        }

        public void Append(Field Object) { own.Add(Object); }

        public IEnumerator GetEnumerator()
        {
            if (own != null) return own.GetEnumerator();
            return Enumerable.Range(0, rs.FieldCount).Select(i => new Field(rs, i)).GetEnumerator();
        }
    }

    public class Field
    {
        readonly Recordset rs;
        readonly int ordinal;
        readonly string name;
        readonly DataTypeEnum type;
        public int Size { get; set; }
        public bool Required { get; set; }
        public object DefaultValue { get; set; }
        public string ValidationRule { get; set; }
        public Properties Properties { get; } = new Properties();

        internal Field(Recordset rs, int ordinal) { this.rs = rs; this.ordinal = ordinal; }
        internal Field(string name, DataTypeEnum type, int size) { this.name = name; this.type = type; Size = size; }

        public string Name { get { return rs != null ? rs.FieldName(ordinal) : name; } }
        public DataTypeEnum Type { get { return rs != null ? rs.FieldType(ordinal) : type; } }

        public object Value
        {
            get { return rs.GetValue(ordinal); }
            set { rs.SetValue(ordinal, value); }
        }

        /// <summary>Length of the value: bytes of a binary, characters of a text.</summary>
        public int FieldSize
        {
            get
            {
                object v = Value;
                return v is byte[] ? ((byte[])v).Length : v is DBNull ? 0 : Convert.ToString(v, CultureInfo.InvariantCulture).Length;
            }
        }

        public object GetChunk(int Offset, int Bytes)
        {
            object v = Value;
            if (v is DBNull) return v;
            if (v is byte[])
            {
                var b = (byte[])v; int n = Math.Max(0, Math.Min(Bytes, b.Length - Offset));
                var part = new byte[n]; Array.Copy(b, Offset, part, 0, n); return part;
            }
            string s = Convert.ToString(v, CultureInfo.InvariantCulture);
            return Offset >= s.Length ? "" : s.Substring(Offset, Math.Min(Bytes, s.Length - Offset));
        }

        /// <summary>Adds data to the end of a memo or long binary value in the edit buffer.</summary>
        public void AppendChunk(object Val)
        {
            object cur = Value;
            if (Type == DataTypeEnum.dbMemo || Type == DataTypeEnum.dbText)
                Value = (cur is DBNull ? "" : (string)cur) + (Val is byte[] ? Encoding.Unicode.GetString((byte[])Val) : Convert.ToString(Val, CultureInfo.InvariantCulture));
            else
            {
                var head = cur is byte[] ? (byte[])cur : new byte[0];
                var tail = Val is byte[] ? (byte[])Val : Encoding.Unicode.GetBytes(Convert.ToString(Val, CultureInfo.InvariantCulture));
                var all = new byte[head.Length + tail.Length];
                head.CopyTo(all, 0); tail.CopyTo(all, head.Length);
                Value = all;
            }
        }
    }

    public class Properties
    {
        readonly Dictionary<string, Property> map = new Dictionary<string, Property>(StringComparer.OrdinalIgnoreCase);
        public Property this[string Item]
        {
            // DAO raises "Property not found" for a name the Properties collection lacks. Here an
            // unknown name creates and keeps an empty Property whose Value is null.
            get { Property p; if (!map.TryGetValue(Item, out p)) map[Item] = p = new Property(); return p; }
        }
    }

    public class Property { public object Value { get; set; } }
}
