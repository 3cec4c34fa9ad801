// Stand-in for ADODB as the program calls it (Connection, DataTypeEnum): a connection to the
// SQLite database file named by "Data Source=" in the connection string. Own code, written
// from the callers (019 modGeneral hands the connection to an ADOX catalog).
using System;
using System.Runtime.CompilerServices;
using System.Text.RegularExpressions;
using Mono.Data.Sqlite;

[assembly: InternalsVisibleTo("ADOX")]

namespace ADODB
{
    public enum DataTypeEnum { adSmallInt = 2, adInteger = 3, adSingle = 4, adDouble = 5, adCurrency = 6, adDate = 7, adBoolean = 11, adVarWChar = 202, adLongVarWChar = 203, adLongVarBinary = 205 }

    public class Connection
    {
        internal SqliteConnection Sqlite;
        public string ConnectionString { get; set; } = "";

        public void Open(string ConnectionString = null)
        {
            if (ConnectionString != null) this.ConnectionString = ConnectionString;
            var m = Regex.Match(this.ConnectionString, @"Data Source\s*=\s*""?([^;""]+)", RegexOptions.IgnoreCase);
            if (!m.Success) throw new ArgumentException("No Data Source in the connection string.");
            string path = m.Groups[1].Value.Trim();
            if (System.IO.Path.DirectorySeparatorChar == '/') path = path.Replace('\\', '/');
            Sqlite = new SqliteConnection("Data Source=" + path + ";Version=3");
            Sqlite.Open();
        }

        public void Close() { Sqlite?.Close(); Sqlite = null; }
    }
}
