// Stand-in for SQL Server's OLE DB provider: ADO.NET classes handing on to Npgsql, each statement rewritten by TSql.
using System;
using System.Collections;
using System.Data;
using System.Data.Common;
using System.Globalization;
using System.Linq;
using Npgsql;
using NpgsqlTypes;

namespace SqlStandIn
{
    public sealed class SqlStandInFactory : DbProviderFactory
    {
        public static readonly SqlStandInFactory Instance = new SqlStandInFactory();
        public override DbConnection CreateConnection() => new SqlStandInConnection();
        public override DbCommand CreateCommand() => new SqlStandInCommand();
        public override DbParameter CreateParameter() => new SqlStandInParameter();
        public override DbDataAdapter CreateDataAdapter() => new SqlStandInDataAdapter();
    }

    public sealed class SqlStandInParameter : DbParameter
    {
        public override DbType DbType { get; set; } = DbType.Object;
        public override ParameterDirection Direction { get; set; } = ParameterDirection.Input;
        public override bool IsNullable { get; set; } = true;
        public override string ParameterName { get; set; } = "";
        public override string SourceColumn { get; set; } = "";
        public override bool SourceColumnNullMapping { get; set; }
        public override object Value { get; set; }
        public override int Size { get; set; }
        public override void ResetDbType() => DbType = DbType.Object;

        // The value as Npgsql's untyped parameter, so PostgreSQL converts it to what the statement needs, as SQL Server does.
        internal NpgsqlParameter ToNpgsql(int n)
        {
            var v = Value;
            if (v is byte[]) return new NpgsqlParameter("p" + n, NpgsqlDbType.Bytea) { Value = v };
            return new NpgsqlParameter("p" + n, NpgsqlDbType.Unknown)
            {
                Value = v == null || v is DBNull ? DBNull.Value : v is DateTime d ? d.ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture)
                    : v is bool b ? (b ? "-1" : "0") : (object)Convert.ToString(v, CultureInfo.InvariantCulture)
            };
        }
    }

    public sealed class SqlStandInParameterCollection : DbParameterCollection
    {
        internal readonly ArrayList List = new ArrayList();
        public override int Count => List.Count;
        public override object SyncRoot => List.SyncRoot;
        public override int Add(object value) => List.Add(value);
        public override void AddRange(Array values) => List.AddRange(values);
        public override void Clear() => List.Clear();
        public override bool Contains(object value) => List.Contains(value);
        public override bool Contains(string value) => IndexOf(value) >= 0;
        public override void CopyTo(Array array, int index) => List.CopyTo(array, index);
        public override IEnumerator GetEnumerator() => List.GetEnumerator();
        public override int IndexOf(object value) => List.IndexOf(value);
        public override int IndexOf(string name) => List.Cast<DbParameter>().ToList().FindIndex(p => p.ParameterName == name);
        public override void Insert(int index, object value) => List.Insert(index, value);
        public override void Remove(object value) => List.Remove(value);
        public override void RemoveAt(int index) => List.RemoveAt(index);
        public override void RemoveAt(string name) => List.RemoveAt(IndexOf(name));
        protected override DbParameter GetParameter(int index) => (DbParameter)List[index];
        protected override DbParameter GetParameter(string name) => GetParameter(IndexOf(name));
        protected override void SetParameter(int index, DbParameter value) => List[index] = value;
        protected override void SetParameter(string name, DbParameter value) => List[IndexOf(name)] = value;
    }

    public sealed class SqlStandInConnection : DbConnection
    {
        internal readonly NpgsqlConnection Inner = new NpgsqlConnection();
        string text = "";

        // OLE DB form (Data Source=host,port;Initial Catalog;User ID;Password) to Npgsql's.
        public override string ConnectionString
        {
            get => text;
            set
            {
                text = value ?? "";
                var o = new DbConnectionStringBuilder { ConnectionString = text };
                string Get(string k) => o.TryGetValue(k, out var v) ? Convert.ToString(v) : null;
                var server = (Get("Data Source") ?? "127.0.0.1").Split(',');
                var b = new NpgsqlConnectionStringBuilder { Host = server[0], Database = Get("Initial Catalog"), Username = Get("User ID"), Password = Get("Password") };
                if (server.Length > 1) b.Port = int.Parse(server[1]);
                Inner.ConnectionString = b.ConnectionString;
            }
        }
        public override string Database => Inner.Database;
        public override string DataSource => Inner.DataSource;
        public override string ServerVersion => Inner.ServerVersion;
        public override ConnectionState State => Inner.State;
        protected override DbProviderFactory DbProviderFactory => SqlStandInFactory.Instance;
        public override void ChangeDatabase(string databaseName) => Inner.ChangeDatabase(databaseName);
        public override void Open() => Inner.Open();
        public override void Close() => Inner.Close();
        protected override DbTransaction BeginDbTransaction(IsolationLevel level) => Inner.BeginTransaction(level);
        protected override DbCommand CreateDbCommand() => new SqlStandInCommand { Connection = this };
        protected override void Dispose(bool disposing) { if (disposing) Inner.Dispose(); base.Dispose(disposing); }
    }

    public sealed class SqlStandInCommand : DbCommand
    {
        readonly SqlStandInParameterCollection parameters = new SqlStandInParameterCollection();
        SqlStandInConnection connection;
        public override string CommandText { get; set; } = "";
        public override int CommandTimeout { get; set; } = 30;
        public override CommandType CommandType { get; set; } = CommandType.Text;
        public override bool DesignTimeVisible { get; set; }
        public override UpdateRowSource UpdatedRowSource { get; set; }
        protected override DbConnection DbConnection { get => connection; set => connection = (SqlStandInConnection)value; }
        protected override DbParameterCollection DbParameterCollection => parameters;
        protected override DbTransaction DbTransaction { get; set; }
        protected override DbParameter CreateDbParameter() => new SqlStandInParameter();
        /// <summary>
        /// Cancel does nothing here, whereas OleDbCommand.Cancel asks the provider to stop a
        /// running command.
        /// </summary>
        public override void Cancel() { }
        /// <summary>
        /// Prepare is empty here, unlike OleDbCommand.Prepare, which asks the provider to prepare
        /// the statement.
        /// </summary>
        public override void Prepare() { }
        public override int ExecuteNonQuery() => Run(c => c.ExecuteNonQuery());
        public override object ExecuteScalar() => Run(c => c.ExecuteScalar());
        protected override DbDataReader ExecuteDbDataReader(CommandBehavior behavior) =>
            Run(c => new SqlStandInDataReader(c.ExecuteReader(behavior), CommandText));

        // Rewrites the T-SQL, runs it; where PostgreSQL refuses what SQL Server converts by itself, mends and runs again.
        T Run<T>(Func<NpgsqlCommand, T> execute)
        {
            // A statement that TSql.IsHarmless accepts is never sent; an empty DO block runs in
            // its place, so it has no effect. A real provider would run the statement itself.
            var sql = TSql.IsHarmless(CommandText, connection.Inner) ? "DO $$BEGIN END$$" : TSql.Rewrite(CommandText);
            for (int tries = 0; ; tries++)
            {
                var c = new NpgsqlCommand(sql, connection.Inner, DbTransaction as NpgsqlTransaction) { CommandTimeout = CommandTimeout };
                for (int i = 0; i < parameters.Count; i++) c.Parameters.Add(((SqlStandInParameter)parameters.List[i]).ToNpgsql(i + 1));
                try { return execute(c); }
                catch (PostgresException e) when (tries < 50 && TSql.Mend(ref sql, e)) { }
            }
        }
    }

    public sealed class SqlStandInDataAdapter : DbDataAdapter { }

    // Hands on Npgsql's reader, giving each result column the spelling it has in the SQL text.
    public sealed class SqlStandInDataReader : DbDataReader
    {
        readonly DbDataReader r;
        readonly string sql;
        string[] names;
        internal SqlStandInDataReader(DbDataReader reader, string text) { r = reader; sql = text; Name(); }
        void Name() => names = Enumerable.Range(0, r.FieldCount).Select(i => TSql.Spelling(r.GetName(i), sql)).ToArray();
        public override string GetName(int ordinal) => names[ordinal];
        public override int GetOrdinal(string name)
        {
            int i = Array.FindIndex(names, n => string.Equals(n, name, StringComparison.OrdinalIgnoreCase));
            return i >= 0 ? i : r.GetOrdinal(name);
        }
        public override DataTable GetSchemaTable()
        {
            var t = r.GetSchemaTable();
            if (t != null) foreach (DataRow row in t.Rows) row["ColumnName"] = names[Convert.ToInt32(row["ColumnOrdinal"])];
            return t;
        }
        public override bool NextResult() { var more = r.NextResult(); Name(); return more; }
        public override object this[int ordinal] => r[ordinal];
        public override object this[string name] => r[GetOrdinal(name)];
        public override int Depth => r.Depth;
        public override int FieldCount => r.FieldCount;
        public override bool HasRows => r.HasRows;
        public override bool IsClosed => r.IsClosed;
        public override int RecordsAffected => r.RecordsAffected;
        public override void Close() => r.Close();
        public override bool Read() => r.Read();
        public override bool GetBoolean(int i) => r.GetBoolean(i);
        public override byte GetByte(int i) => r.GetByte(i);
        public override long GetBytes(int i, long o, byte[] b, int bo, int n) => r.GetBytes(i, o, b, bo, n);
        public override char GetChar(int i) => r.GetChar(i);
        public override long GetChars(int i, long o, char[] b, int bo, int n) => r.GetChars(i, o, b, bo, n);
        public override string GetDataTypeName(int i) => r.GetDataTypeName(i);
        public override DateTime GetDateTime(int i) => r.GetDateTime(i);
        public override decimal GetDecimal(int i) => r.GetDecimal(i);
        public override double GetDouble(int i) => r.GetDouble(i);
        public override IEnumerator GetEnumerator() => new DbEnumerator(this);
        public override Type GetFieldType(int i) => r.GetFieldType(i);
        public override float GetFloat(int i) => r.GetFloat(i);
        public override Guid GetGuid(int i) => r.GetGuid(i);
        public override short GetInt16(int i) => r.GetInt16(i);
        public override int GetInt32(int i) => r.GetInt32(i);
        public override long GetInt64(int i) => r.GetInt64(i);
        public override string GetString(int i) => r.GetString(i);
        public override object GetValue(int i) => r.GetValue(i);
        public override int GetValues(object[] values) => r.GetValues(values);
        public override bool IsDBNull(int i) => r.IsDBNull(i);
        protected override void Dispose(bool disposing) { if (disposing) r.Dispose(); base.Dispose(disposing); }
    }
}
