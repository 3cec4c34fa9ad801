// Stand-in for DAO's DBEngine, Database, TableDef(s), QueryDef(s) and enums as the program calls
// them, over an SQLite database file (Mono.Data.Sqlite). Own code, written from the callers.
// Stored queries are kept in the table MSysStandInQueries; Jet SQL is translated by Jet.cs.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Mono.Data.Sqlite;

namespace DAO
{
    public enum DataTypeEnum { dbBoolean = 1, dbByte = 2, dbInteger = 3, dbLong = 4, dbCurrency = 5, dbSingle = 6, dbDouble = 7, dbDate = 8, dbBinary = 9, dbText = 10, dbLongBinary = 11, dbMemo = 12, dbBigInt = 16, dbChar = 18 }
    public enum RecordsetTypeEnum { dbOpenTable = 1, dbOpenDynaset = 2, dbOpenSnapshot = 4, dbOpenForwardOnly = 8 }
    public enum RecordsetOptionEnum { dbReadOnly = 4, dbFailOnError = 128 }
    public enum EditModeEnum { dbEditNone = 0, dbEditInProgress = 1, dbEditAdd = 2 }
    public enum UpdateCriteriaEnum { dbUpdateRegular = 1 }
    public enum UpdateTypeEnum { dbUpdateRegular = 1 }

    public interface DBEngine
    {
        Database OpenDatabase(string Name, object Options = null, object ReadOnly = null, object Connect = null);
    }

    public class DBEngineClass : DBEngine
    {
        /// <summary>Opens (or makes) the SQLite database file at Name; Options (exclusive) has no meaning here.</summary>
        public Database OpenDatabase(string Name, object Options = null, object ReadOnly = null, object Connect = null)
        {
            return new Database(Name, ReadOnly != null && Convert.ToBoolean(ReadOnly));
        }
    }

    public class Database
    {
        internal readonly SqliteConnection Connection;
        readonly string path;
        public int RecordsAffected { get; private set; }
        /// <summary>The database file's path.</summary>
        public string Name => path;
        public TableDefs TableDefs { get; }
        public QueryDefs QueryDefs { get; }

        internal Database(string path, bool readOnly)
        {
            this.path = path;
            Connection = Jet.Open(path, readOnly);
            TableDefs = new TableDefs(this);
            QueryDefs = new QueryDefs(this);
        }

        internal int Run(string sqliteSql, IList<object> values)
        {
            using (var cmd = Jet.Command(Connection, sqliteSql, values)) return cmd.ExecuteNonQuery();
        }

        /// <summary>Runs an action query in Jet SQL. Errors always raise (as with dbFailOnError).</summary>
        public void Execute(string Query, object Options = null)
        {
            RecordsAffected = Run(Jet.Translate(Query, null), null);
        }

        public Recordset OpenRecordset(string Name, object Type = null, object Options = null, object LockEdit = null)
        {
            // Type and LockEdit are ignored here, and only the dbReadOnly bit of Options is read;
            // in DAO, Type chooses a table, dynaset, snapshot or forward-only recordset, and these
            // behave differently.
            bool readOnly = Options != null && (Convert.ToInt32(Options) & (int)RecordsetOptionEnum.dbReadOnly) != 0;
            return new Recordset(this, Name, readOnly);
        }

        public QueryDef CreateQueryDef(string Name = "", string SQLText = "")
        {
            var q = new QueryDef(this, Name, SQLText);
            if (!string.IsNullOrEmpty(Name))
            {
                QueryDefs.EnsureStore();
                // An existing stored query of the same name is silently replaced here, whereas DAO
                // raises an "object already exists" error when a named QueryDef is created twice.
                Run("INSERT OR REPLACE INTO MSysStandInQueries (Name, SQL) VALUES (@p0, @p1)", new object[] { Name, SQLText });
                QueryDefs.Refresh();
            }
            return q;
        }

        public TableDef CreateTableDef(string Name = "") { return new TableDef(this, Name, false); }

        internal DateTime FileTime { get { return File.Exists(path) ? File.GetLastWriteTime(path) : DateTime.Now; } }

        public void Close() { Connection.Close(); }
    }

    public class TableDefs : IEnumerable
    {
        readonly Database db;
        List<TableDef> list;
        internal TableDefs(Database db) { this.db = db; }

        List<TableDef> List { get { if (list == null) Refresh(); return list; } }

        public void Refresh()
        {
            list = new List<TableDef>();
            // Tables whose names start with MSys are left out here, so they are never listed;
            // DAO's TableDefs also lists the Access system tables.
            using (var cmd = Jet.Command(db.Connection, "SELECT name FROM sqlite_master WHERE type='table' AND name NOT LIKE 'sqlite%' AND name NOT LIKE 'MSys%' ORDER BY name", null))
            using (var r = cmd.ExecuteReader())
                while (r.Read()) list.Add(new TableDef(db, r.GetString(0), true));
        }

        public int Count { get { return List.Count; } }

        public TableDef this[object Item]
        {
            get
            {
                if (!(Item is string)) return List[Convert.ToInt32(Item)];
                foreach (var t in List) if (string.Equals(t.Name, (string)Item, StringComparison.OrdinalIgnoreCase)) return t;
                throw new ArgumentException("Item not found in this collection: " + Item);
            }
        }

        /// <summary>Creates the table from the TableDef's fields.</summary>
        public void Append(TableDef Object)
        {
            var cols = new List<string>();
            foreach (Field f in Object.Fields)
            {
                string col = "[" + f.Name + "] " + Jet.TypeName(f.Type, f.Size);
                if (f.Required) col += " NOT NULL";
                if (f.DefaultValue != null) col += " DEFAULT " + Literal(f.DefaultValue);
                if (!string.IsNullOrEmpty(f.ValidationRule)) col += " CHECK ([" + f.Name + "] " + Jet.Translate(f.ValidationRule, null) + ")";
                cols.Add(col);
            }
            db.Run("CREATE TABLE [" + Object.Name + "] (" + string.Join(", ", cols) + ")", null);
            Object.Stored = true;
            Refresh();
        }

        static string Literal(object v)
        {
            v = Jet.ToDb(v, null);
            if (v is string) return "'" + ((string)v).Replace("'", "''") + "'";
            return Convert.ToString(v, System.Globalization.CultureInfo.InvariantCulture);
        }

        public void Delete(string Name) { db.Run("DROP TABLE [" + Name + "]", null); Refresh(); }

        public IEnumerator GetEnumerator() { return List.GetEnumerator(); }
    }

    public class TableDef
    {
        readonly Database db;
        internal bool Stored;
        Fields fields;
        public string Name { get; set; }

        internal TableDef(Database db, string name, bool stored) { this.db = db; Name = name; Stored = stored; }

        public Fields Fields
        {
            get
            {
                if (fields == null)
                {
                    fields = new Fields();
                    if (Stored)
                        using (var cmd = Jet.Command(db.Connection, "PRAGMA table_info([" + Name + "])", null))
                        using (var r = cmd.ExecuteReader())
                            while (r.Read()) fields.Append(new Field(r.GetString(1), Jet.TypeOf(r.IsDBNull(2) ? "" : r.GetString(2)), 0));
                }
                return fields;
            }
        }

        public Field CreateField(string Name, object Type = null, object Size = null)
        {
            return new Field(Name, Type == null ? DataTypeEnum.dbText : (DataTypeEnum)Convert.ToInt32(Type), Size == null ? 0 : Convert.ToInt32(Size));
        }

        /// <summary>SQLite keeps no design date: the database file's last write time.</summary>
        public DateTime LastUpdated { get { return db.FileTime; } }
    }

    public class QueryDefs : IEnumerable
    {
        readonly Database db;
        List<QueryDef> list;
        internal QueryDefs(Database db) { this.db = db; }

        internal void EnsureStore() { db.Run("CREATE TABLE IF NOT EXISTS MSysStandInQueries (Name TEXT PRIMARY KEY COLLATE NOCASE, SQL TEXT)", null); }

        public void Refresh()
        {
            list = new List<QueryDef>();
            using (var cmd = Jet.Command(db.Connection, "SELECT Name, SQL FROM MSysStandInQueries ORDER BY Name", null))
            {
                try
                {
                    using (var r = cmd.ExecuteReader())
                        while (r.Read()) list.Add(new QueryDef(db, r.GetString(0), r.GetString(1)));
                }
                catch (SqliteException) { }  // no stored query yet
            }
        }

        List<QueryDef> List { get { if (list == null) Refresh(); return list; } }
        public int Count { get { return List.Count; } }

        public QueryDef this[object Item]
        {
            get
            {
                if (!(Item is string)) return List[Convert.ToInt32(Item)];
                foreach (var q in List) if (string.Equals(q.Name, (string)Item, StringComparison.OrdinalIgnoreCase)) return q;
                throw new ArgumentException("Item not found in this collection: " + Item);
            }
        }

        public IEnumerator GetEnumerator() { return List.GetEnumerator(); }
    }

    public class QueryDef
    {
        readonly Database db;
        readonly List<string> names = new List<string>();
        string translated;
        public string Name { get; }
        public string SQL { get; }
        public Parameters Parameters { get; }

        internal QueryDef(Database db, string name, string sql)
        {
            this.db = db; Name = name; SQL = sql;
            Parameters = new Parameters();
            string body = sql;
            var head = System.Text.RegularExpressions.Regex.Match(sql, @"^\s*PARAMETERS\s+(.*?);", System.Text.RegularExpressions.RegexOptions.IgnoreCase | System.Text.RegularExpressions.RegexOptions.Singleline);
            if (head.Success)
            {
                body = sql.Substring(head.Length);
                foreach (string decl in head.Groups[1].Value.Split(','))
                {
                    var m = System.Text.RegularExpressions.Regex.Match(decl.Trim(), @"^\[?([^\]]+?)\]?\s+(\w+)");
                    if (m.Success) Add(m.Groups[1].Value, Jet.TypeOf(m.Groups[2].Value), true);
                }
            }
            // As in Jet, a name that is no column of the tables becomes a parameter too.
            for (int tries = 0; ; tries++)
            {
                translated = Jet.Translate(body, names);
                try { using (var cmd = Jet.Command(db.Connection, "EXPLAIN " + translated, names.Select(x => (object)DBNull.Value).ToList())) cmd.ExecuteNonQuery(); break; }
                catch (SqliteException ex)
                {
                    var m = System.Text.RegularExpressions.Regex.Match(ex.Message, @"no such column: (\S+)");
                    if (!m.Success || tries > 100) throw;
                    Add(m.Groups[1].Value.Trim('[', ']'), DataTypeEnum.dbText, false);
                }
            }
        }

        void Add(string name, DataTypeEnum type, bool declared) { names.Add(name); Parameters.Add(new Parameter(name, type, declared)); }

        /// <summary>
        /// Options is ignored in this stub, so any error from the statement is raised; DAO raises
        /// such errors only with dbFailOnError and otherwise lets some failures pass.
        /// </summary>
        public void Execute(object Options = null)
        {
            var values = new List<object>();
            foreach (Parameter p in Parameters) values.Add(Jet.ToDb(p.Value, p.Declared ? p.Type : (DataTypeEnum?)null));
            db.Run(translated, values);
        }
    }

    public class Parameters : IEnumerable
    {
        readonly List<Parameter> list = new List<Parameter>();
        internal void Add(Parameter p) { list.Add(p); }
        public int Count { get { return list.Count; } }
        public Parameter this[object Item]
        {
            get
            {
                if (!(Item is string)) return list[Convert.ToInt32(Item)];
                foreach (var p in list) if (string.Equals(p.Name, (string)Item, StringComparison.OrdinalIgnoreCase)) return p;
                throw new ArgumentException("Item not found in this collection: " + Item);
            }
        }
        public IEnumerator GetEnumerator() { return list.GetEnumerator(); }
    }

    public class Parameter
    {
        internal readonly bool Declared;
        internal Parameter(string name, DataTypeEnum type, bool declared) { Name = name; Type = type; Declared = declared; }
        public string Name { get; }
        public DataTypeEnum Type { get; }
        public object Value { get; set; }
        public ParameterDirectionEnum Direction { get; } = ParameterDirectionEnum.dbParamInput;
    }

    public enum ParameterDirectionEnum { dbParamInput = 1, dbParamOutput = 2, dbParamInputOutput = 3, dbParamReturnValue = 4 }
}
