// Stand-in for the Jet/ACE OLE DB provider, which Linux lacks: the System.Data.OleDb classes and
// members that the TITS programs call, handing the SQL on to SQLite through Mono.Data.Sqlite.
// A "Data Source" is a SQLite file; the two Access provider names open it, another name fails.
// Integers come back as Int32, parameters bind by position, SQL errors arrive as OleDbException.
using System.Collections.Generic;
using System.Data;
using System.Text;
using Mono.Data.Sqlite;

namespace System.Data.OleDb
{
    public class OleDbException : Exception
    {
        public OleDbException(string message, Exception inner) : base(message, inner) { }
    }

    public class OleDbConnectionStringBuilder
    {
        private readonly Dictionary<string, string> values = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
        private readonly List<string> keys = new List<string>();

        public OleDbConnectionStringBuilder() { }

        public OleDbConnectionStringBuilder(string connectionString)
        {
            foreach (string part in (connectionString ?? "").Split(';'))
            {
                int eq = part.IndexOf('=');
                if (eq > 0) this[part.Substring(0, eq).Trim()] = part.Substring(eq + 1).Trim();
            }
        }

        public object this[string key]
        {
            get { string v; return values.TryGetValue(key, out v) ? v : null; }
            set
            {
                if (!values.ContainsKey(key)) keys.Add(key);
                values[key] = Convert.ToString(value);
            }
        }

        public override string ToString()
        {
            StringBuilder sb = new StringBuilder();
            foreach (string key in keys)
            {
                if (sb.Length > 0) sb.Append(';');
                sb.Append(key).Append('=').Append(values[key]);
            }
            return sb.ToString();
        }
    }

    public class OleDbConnection
    {
        private static readonly string[] Providers = { "Microsoft.JET.OLEDB.4.0", "Microsoft.ACE.OLEDB.12.0" };
        internal SqliteConnection Sqlite;

        public OleDbConnection() { }

        public OleDbConnection(string connectionString) { ConnectionString = connectionString; }

        public string ConnectionString { get; set; }

        public ConnectionState State
        {
            get { return Sqlite == null ? ConnectionState.Closed : Sqlite.State; }
        }

        public void Open()
        {
            OleDbConnectionStringBuilder cs = new OleDbConnectionStringBuilder(ConnectionString);
            string provider = (string)cs["Provider"];
            if (Array.FindIndex(Providers, p => string.Equals(p, provider, StringComparison.OrdinalIgnoreCase)) < 0)
                throw new InvalidOperationException("The '" + provider + "' provider is not registered on the local machine.");
            // SQLite takes the name literally: the Windows separators that MONO_IOMAP maps for
            // file calls are mapped here too.
            string file = ((string)cs["Data Source"] ?? "").Replace('\\', IO.Path.DirectorySeparatorChar);
            if (!IO.File.Exists(file))
                throw new OleDbException("Could not find file '" + file + "'.", null);
            // The real OleDbConnection throws InvalidOperationException when Open is called on an
            // open connection; this stub closes the old connection and opens a new one.
            Close();
            SqliteConnectionStringBuilder sb = new SqliteConnectionStringBuilder();
            sb.DataSource = file;
            Sqlite = new SqliteConnection(sb.ToString());
            Sqlite.Open();
        }

        public void Close()
        {
            if (Sqlite != null) Sqlite.Dispose();
            Sqlite = null;
        }
    }

    public class OleDbParameter
    {
        public string ParameterName { get; set; }
        public object Value { get; set; }
    }

    public class OleDbParameterCollection : List<OleDbParameter>
    {
        public OleDbParameter AddWithValue(string parameterName, object value)
        {
            OleDbParameter p = new OleDbParameter { ParameterName = parameterName, Value = value };
            Add(p);
            return p;
        }
    }

    public class OleDbCommand
    {
        public OleDbCommand() { Parameters = new OleDbParameterCollection(); }

        public OleDbCommand(string commandText) : this() { CommandText = commandText; }

        public OleDbCommand(string commandText, OleDbConnection connection) : this(commandText) { Connection = connection; }

        public string CommandText { get; set; }
        public OleDbConnection Connection { get; set; }
        public OleDbParameterCollection Parameters { get; private set; }

        // Every marker (? or @name) outside quotes and brackets becomes ?, so that the parameters
        // bind in the order they were added, whatever their names, as with Jet.
        private static string Positional(string sql)
        {
            StringBuilder sb = new StringBuilder();
            char close = '\0';
            for (int i = 0; i < sql.Length; i++)
            {
                char c = sql[i];
                if (close != '\0')
                {
                    if (c == close) close = '\0';
                }
                else if (c == '\'' || c == '"') close = c;
                else if (c == '[') close = ']';
                else if (c == '@')
                {
                    while (i + 1 < sql.Length && (char.IsLetterOrDigit(sql[i + 1]) || sql[i + 1] == '_')) i++;
                    c = '?';
                }
                sb.Append(c);
            }
            return sb.ToString();
        }

        internal SqliteCommand Build()
        {
            if (Connection == null || Connection.State != ConnectionState.Open)
                throw new InvalidOperationException("The command requires an open and available Connection.");
            SqliteCommand cmd = Connection.Sqlite.CreateCommand();
            cmd.CommandText = Positional(CommandText ?? "");
            foreach (OleDbParameter p in Parameters)
            {
                SqliteParameter sp = cmd.CreateParameter();
                sp.Value = p.Value ?? DBNull.Value;
                cmd.Parameters.Add(sp);
            }
            return cmd;
        }

        internal static object Jet(object value)
        {
            if (value is long && (long)value >= int.MinValue && (long)value <= int.MaxValue) return (int)(long)value;
            return value;
        }

        internal static OleDbException Error(SqliteException ex)
        {
            return new OleDbException(ex.Message, ex);
        }

        public OleDbDataReader ExecuteReader()
        {
            try { return new OleDbDataReader(Build().ExecuteReader()); }
            catch (SqliteException ex) { throw Error(ex); }
        }

        public int ExecuteNonQuery()
        {
            try { return Build().ExecuteNonQuery(); }
            catch (SqliteException ex) { throw Error(ex); }
        }

        public object ExecuteScalar()
        {
            try { return Jet(Build().ExecuteScalar()); }
            catch (SqliteException ex) { throw Error(ex); }
        }
    }

    public class OleDbDataReader
    {
        private readonly SqliteDataReader reader;

        internal OleDbDataReader(SqliteDataReader reader) { this.reader = reader; }

        public bool Read()
        {
            try { return reader.Read(); }
            catch (SqliteException ex) { throw OleDbCommand.Error(ex); }
        }

        /// <summary>
        /// Here the value is converted, so a long or a numeric string also passes, unlike the real
        /// reader, which throws InvalidCastException when the column is not Int32.
        /// </summary>
        public int GetInt32(int i) { return Convert.ToInt32(reader.GetValue(i)); }

        public string GetString(int i) { return (string)reader.GetValue(i); }

        public void Close() { reader.Close(); }
    }

    public class OleDbDataAdapter
    {
        public OleDbDataAdapter() { }

        public OleDbDataAdapter(OleDbCommand selectCommand) { SelectCommand = selectCommand; }

        public OleDbCommand SelectCommand { get; set; }

        // Fills a new table "Table" with the rows of the select command; integer columns are Int32.
        public int Fill(DataSet dataSet)
        {
            DataTable table = new DataTable("Table");
            try
            {
                // The real DbDataAdapter.Fill opens a closed connection itself and closes it again
                // afterwards; this stub needs the connection already open, and Build throws
                // otherwise.
                using (SqliteDataReader r = SelectCommand.Build().ExecuteReader())
                {
                    for (int i = 0; i < r.FieldCount; i++)
                    {
                        Type type = r.GetFieldType(i);
                        string name = r.GetName(i);
                        for (int k = 1; table.Columns.Contains(name); k++) name = r.GetName(i) + k;
                        table.Columns.Add(name, type == typeof(long) ? typeof(int) : type);
                    }
                    object[] values = new object[r.FieldCount];
                    while (r.Read())
                    {
                        for (int i = 0; i < values.Length; i++) values[i] = OleDbCommand.Jet(r.GetValue(i));
                        table.Rows.Add(values);
                    }
                }
            }
            catch (SqliteException ex) { throw OleDbCommand.Error(ex); }
            dataSet.Tables.Add(table);
            return table.Rows.Count;
        }
    }
}
