// Stand-in for the Jet OLE DB provider (Microsoft.Jet.OLEDB.4.0) and for JRO, which Mono lacks.
// It keeps the names of System.Data.OleDb and JRO with only the members the programs call, and
// hands the work to SQLite through Mono.Data.Sqlite. The database file is the Data Source of the
// Jet connection string; the rest of that string (provider, password) is not used. Jet SQL is
// passed on as it is, except for dates: #date# literals (read month first or year first, as Jet
// reads them whatever the culture), and quoted strings in the culture's general or short date
// format, become 'yyyy-MM-dd HH:mm:ss', the form SQLite compares and reads back.
using System;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using Mono.Data.Sqlite;

namespace System.Data.OleDb
{
    public class OleDbConnection
    {
        internal SqliteConnection Sqlite;

        public string ConnectionString { get; set; }

        // Fails like Jet when the file is missing, instead of letting SQLite create it.
        public void Open()
        {
            string file = DataSource(ConnectionString);
            if (!File.Exists(file))
            {
                throw new FileNotFoundException("Could not find file '" + file + "'.", file);
            }
            Sqlite = new SqliteConnection("Data Source=" + file + ";Default Timeout=30");
            Sqlite.Open();
        }

        public void Close()
        {
            if (Sqlite != null)
            {
                Sqlite.Close();
                Sqlite = null;
            }
        }

        internal static string DataSource(string connectionString)
        {
            string source = (connectionString ?? "").Split(';')
                .Select(part => part.Split(new[] { '=' }, 2))
                .Where(pair => pair.Length == 2 && pair[0].Trim().Equals("Data Source", StringComparison.OrdinalIgnoreCase))
                .Select(pair => pair[1].Trim())
                .FirstOrDefault() ?? "";
            return source.Replace('\\', '/');
        }
    }

    public class OleDbCommand
    {
        private readonly SqliteCommand command;

        public OleDbCommand(string cmdText, OleDbConnection connection)
        {
            command = new SqliteCommand(JetSql.Translate(cmdText), connection.Sqlite);
        }

        public object ExecuteScalar()
        {
            return command.ExecuteScalar();
        }

        public int ExecuteNonQuery()
        {
            return command.ExecuteNonQuery();
        }

        public OleDbDataReader ExecuteReader()
        {
            return new OleDbDataReader(command.ExecuteReader());
        }
    }

    public class OleDbDataReader
    {
        private readonly SqliteDataReader reader;

        internal OleDbDataReader(SqliteDataReader reader)
        {
            this.reader = reader;
        }

        public bool Read()
        {
            return reader.Read();
        }

        // A NULL column gives DBNull.Value; a DATETIME column gives a DateTime.
        public object this[string name]
        {
            get { return reader[name]; }
        }
    }

    internal static class JetSql
    {
        private static readonly Regex Literal = new Regex("'(?:[^']|'')*'|#([^#']*)#");

        public static string Translate(string sql)
        {
            DateTimeFormatInfo format = CultureInfo.CurrentCulture.DateTimeFormat;
            // VB's Format(date, "") leaves a midnight time out and gives the short date alone.
            string[] patterns = format.GetAllDateTimePatterns('G').Concat(format.GetAllDateTimePatterns('d')).ToArray();
            return Literal.Replace(sql, match =>
            {
                DateTime date;
                if (match.Groups[1].Success)
                {
                    return Quote(DateTime.Parse(match.Groups[1].Value.Trim(), CultureInfo.InvariantCulture));
                }
                string inner = match.Value.Substring(1, match.Value.Length - 2).Replace("''", "'");
                if (DateTime.TryParseExact(inner, patterns, format, DateTimeStyles.None, out date))
                {
                    return Quote(date);
                }
                return match.Value;
            });
        }

        private static string Quote(DateTime date)
        {
            return "'" + date.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) + "'";
        }
    }
}

namespace JRO
{
    using System.Data.OleDb;

    public class JetEngineClass
    {
        // Writes a compacted copy of the source database to the destination file.
        public void CompactDatabase(string SourceConnection, string Destconnection)
        {
            var source = new OleDbConnection { ConnectionString = SourceConnection };
            source.Open();
            try
            {
                using (var vacuum = new SqliteCommand("VACUUM INTO @file", source.Sqlite))
                {
                    vacuum.Parameters.AddWithValue("@file", OleDbConnection.DataSource(Destconnection));
                    vacuum.ExecuteNonQuery();
                }
            }
            finally
            {
                source.Close();
            }
        }
    }
}
