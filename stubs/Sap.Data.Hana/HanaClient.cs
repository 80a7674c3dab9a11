// Stand-in for SAP's ADO.NET provider for HANA (assembly Sap.Data.Hana.v4.5): the types and members
// that 002 HANAProvider and its callers in 003 and 006 use late bound. Each object hands on to its
// System.Data.Odbc counterpart over the HDBODBC driver, so it reaches the same HANA stand-in
// (stubs/hana) as the programs' own ODBC code.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Data.Odbc;
using System.Globalization;

namespace Sap.Data.Hana
{
    /// <summary>Column and parameter types; the numbers are those 002 HANAProvider writes.</summary>
    public enum HanaDbType
    {
        BigInt = 2, Blob = 3, Boolean = 4, Date = 6, Double = 7, Decimal = 8, Integer = 9, NVarChar = 11,
        SecondDate = 13, SmallInt = 16, Text = 17, Time = 18, TimeStamp = 19, TinyInt = 20, VarChar = 21
    }

    public sealed class HanaConnection : DbConnection
    {
        private readonly OdbcConnection odbc = new OdbcConnection();
        private string connectionString = "";
        internal HanaTransaction Pending;

        public HanaConnection() { }

        internal OdbcConnection Odbc => odbc;

        /// <summary>HANA form: "Server=host:port;UserID=user;Password=pwd[;Pooling=true]".</summary>
        public override string ConnectionString
        {
            get => connectionString;
            set => connectionString = value ?? "";
        }

        private string Setting(params string[] keys)
        {
            var builder = new DbConnectionStringBuilder { ConnectionString = connectionString };
            foreach (var key in keys)
                if (builder.TryGetValue(key, out var value)) return Convert.ToString(value);
            return "";
        }

        private static string OdbcValue(string value) =>
            value.IndexOfAny(new[] { ';', '{', '}' }) >= 0 || value.Trim() != value ? "{" + value.Replace("}", "}}") + "}" : value;

        public override void Open()
        {
            odbc.ConnectionString = "DRIVER={HDBODBC};SERVERNODE=" + OdbcValue(Setting("Server", "ServerNode")) +
                ";UID=" + OdbcValue(Setting("UserID", "User ID", "UID", "User")) +
                ";PWD=" + OdbcValue(Setting("Password", "PWD")) + ";";
            odbc.Open();
        }

        public override void Close()
        {
            Pending = null;
            odbc.Close();
        }

        public override ConnectionState State => odbc.State;
        public override string Database => odbc.State == ConnectionState.Open ? odbc.Database : "";
        public override string DataSource => Setting("Server", "ServerNode");
        public override string ServerVersion => odbc.ServerVersion;

        public override void ChangeDatabase(string databaseName)
        {
            using (var command = new OdbcCommand("SET SCHEMA \"" + databaseName.Replace("\"", "\"\"") + "\"", odbc))
                command.ExecuteNonQuery();
        }

        protected override DbTransaction BeginDbTransaction(IsolationLevel isolationLevel)
        {
            var odbcTransaction = isolationLevel == IsolationLevel.Unspecified ? odbc.BeginTransaction() : odbc.BeginTransaction(isolationLevel);
            return Pending = new HanaTransaction(this, odbcTransaction);
        }

        protected override DbCommand CreateDbCommand() => new HanaCommand { Connection = this };

        protected override void Dispose(bool disposing)
        {
            if (disposing) odbc.Dispose();
            base.Dispose(disposing);
        }
    }

    public sealed class HanaTransaction : DbTransaction
    {
        private readonly HanaConnection connection;
        internal readonly OdbcTransaction Odbc;

        internal HanaTransaction(HanaConnection connection, OdbcTransaction odbc)
        {
            this.connection = connection;
            Odbc = odbc;
        }

        protected override DbConnection DbConnection => connection;
        public override IsolationLevel IsolationLevel => Odbc.IsolationLevel;

        public override void Commit()
        {
            Odbc.Commit();
            if (connection.Pending == this) connection.Pending = null;
        }

        public override void Rollback()
        {
            Odbc.Rollback();
            if (connection.Pending == this) connection.Pending = null;
        }
    }

    public sealed class HanaCommand : DbCommand
    {
        private readonly OdbcCommand odbc = new OdbcCommand();
        private readonly HanaParameterCollection parameters = new HanaParameterCollection();
        private HanaConnection connection;
        private HanaTransaction transaction;

        public HanaCommand() { }

        public override string CommandText { get => odbc.CommandText; set => odbc.CommandText = value; }
        public override int CommandTimeout { get => odbc.CommandTimeout; set => odbc.CommandTimeout = value; }
        public override CommandType CommandType { get => odbc.CommandType; set => odbc.CommandType = value; }
        public override bool DesignTimeVisible { get; set; }
        public override UpdateRowSource UpdatedRowSource { get; set; }
        protected override DbConnection DbConnection { get => connection; set => connection = (HanaConnection)value; }
        protected override DbParameterCollection DbParameterCollection => parameters;
        protected override DbTransaction DbTransaction { get => transaction; set => transaction = (HanaTransaction)value; }

        /// <summary>Hands the connection, the transaction in progress and the parameters ("?" markers,
        /// bound by position) on to the ODBC command.</summary>
        private OdbcCommand Prepared()
        {
            odbc.Connection = connection?.Odbc;
            var pending = transaction != null && connection?.Pending == transaction ? transaction : connection?.Pending;
            odbc.Transaction = pending?.Odbc;
            odbc.Parameters.Clear();
            foreach (HanaParameter parameter in parameters) odbc.Parameters.Add(parameter.ToOdbc());
            return odbc;
        }

        public override int ExecuteNonQuery() => Prepared().ExecuteNonQuery();
        public override object ExecuteScalar() => Prepared().ExecuteScalar();
        protected override DbDataReader ExecuteDbDataReader(CommandBehavior behavior) => new HanaDataReader(Prepared().ExecuteReader(behavior));
        public override void Prepare() => Prepared().Prepare();
        public override void Cancel() => odbc.Cancel();
        protected override DbParameter CreateDbParameter() => new HanaParameter();

        protected override void Dispose(bool disposing)
        {
            if (disposing) odbc.Dispose();
            base.Dispose(disposing);
        }
    }

    public sealed class HanaParameter : DbParameter
    {
        private object value;

        public HanaParameter() { }

        public HanaDbType HanaDbType { get; set; } = HanaDbType.NVarChar;
        public override DbType DbType { get; set; } = DbType.String;
        public override ParameterDirection Direction { get; set; } = ParameterDirection.Input;
        public override bool IsNullable { get; set; }
        public override string ParameterName { get; set; } = "";
        public override int Size { get; set; }
        public override byte Precision { get; set; }
        public override byte Scale { get; set; }
        public override string SourceColumn { get; set; } = "";
        public override bool SourceColumnNullMapping { get; set; }
        public override DataRowVersion SourceVersion { get; set; } = DataRowVersion.Current;
        public override object Value { get => value; set => this.value = value; }

        public override void ResetDbType()
        {
            HanaDbType = HanaDbType.NVarChar;
            DbType = DbType.String;
        }

        internal OdbcParameter ToOdbc()
        {
            OdbcType odbcType;
            Type clrType;
            switch (HanaDbType)
            {
                case HanaDbType.BigInt: odbcType = OdbcType.BigInt; clrType = typeof(long); break;
                case HanaDbType.Blob: odbcType = OdbcType.VarBinary; clrType = typeof(byte[]); break;
                case HanaDbType.Boolean: odbcType = OdbcType.Bit; clrType = typeof(bool); break;
                case HanaDbType.Date: odbcType = OdbcType.Date; clrType = typeof(DateTime); break;
                case HanaDbType.Double: odbcType = OdbcType.Double; clrType = typeof(double); break;
                case HanaDbType.Decimal: odbcType = OdbcType.Decimal; clrType = typeof(decimal); break;
                case HanaDbType.Integer: odbcType = OdbcType.Int; clrType = typeof(int); break;
                case HanaDbType.SecondDate:
                case HanaDbType.TimeStamp: odbcType = OdbcType.DateTime; clrType = typeof(DateTime); break;
                case HanaDbType.SmallInt:
                case HanaDbType.TinyInt: odbcType = OdbcType.SmallInt; clrType = typeof(short); break;
                case HanaDbType.Text: odbcType = OdbcType.NText; clrType = typeof(string); break;
                case HanaDbType.Time: odbcType = OdbcType.Time; clrType = typeof(TimeSpan); break;
                case HanaDbType.VarChar: odbcType = OdbcType.VarChar; clrType = typeof(string); break;
                default: odbcType = OdbcType.NVarChar; clrType = typeof(string); break;
            }
            object odbcValue = value ?? DBNull.Value;
            // Values come as the caller has them (often text); the column type decides, as on HANA.
            if (odbcValue != DBNull.Value && odbcValue.GetType() != clrType && clrType != typeof(byte[]) && clrType != typeof(TimeSpan))
                odbcValue = Convert.ChangeType(odbcValue, clrType, CultureInfo.CurrentCulture);
            var parameter = new OdbcParameter(ParameterName, odbcType) { Value = odbcValue, Direction = Direction };
            if (Size > 0) parameter.Size = Size;
            return parameter;
        }
    }

    public sealed class HanaParameterCollection : DbParameterCollection
    {
        private readonly List<HanaParameter> items = new List<HanaParameter>();

        public override int Count => items.Count;
        public override object SyncRoot => items;
        public override int Add(object value) { items.Add((HanaParameter)value); return items.Count - 1; }
        public override void AddRange(Array values) { foreach (var value in values) Add(value); }
        public override void Clear() => items.Clear();
        public override bool Contains(object value) => items.Contains(value as HanaParameter);
        public override bool Contains(string value) => IndexOf(value) >= 0;
        public override void CopyTo(Array array, int index) => ((ICollection)items).CopyTo(array, index);
        public override IEnumerator GetEnumerator() => items.GetEnumerator();
        public override int IndexOf(object value) => items.IndexOf(value as HanaParameter);
        public override int IndexOf(string parameterName) => items.FindIndex(p => string.Equals(p.ParameterName, parameterName, StringComparison.OrdinalIgnoreCase));
        public override void Insert(int index, object value) => items.Insert(index, (HanaParameter)value);
        public override void Remove(object value) => items.Remove(value as HanaParameter);
        public override void RemoveAt(int index) => items.RemoveAt(index);
        public override void RemoveAt(string parameterName) => items.RemoveAt(IndexOf(parameterName));
        protected override DbParameter GetParameter(int index) => items[index];
        protected override DbParameter GetParameter(string parameterName) => items[IndexOf(parameterName)];
        protected override void SetParameter(int index, DbParameter value) => items[index] = (HanaParameter)value;
        protected override void SetParameter(string parameterName, DbParameter value) => items[IndexOf(parameterName)] = (HanaParameter)value;
    }

    public sealed class HanaDataReader : DbDataReader
    {
        private readonly OdbcDataReader odbc;

        internal HanaDataReader(OdbcDataReader odbc) { this.odbc = odbc; }

        public override object this[int ordinal] => odbc[ordinal];
        public override object this[string name] => odbc[name];
        public override int Depth => odbc.Depth;
        public override int FieldCount => odbc.FieldCount;
        public override bool HasRows => odbc.HasRows;
        public override bool IsClosed => odbc.IsClosed;
        public override int RecordsAffected => odbc.RecordsAffected;
        public override bool Read() => odbc.Read();
        public override bool NextResult() => odbc.NextResult();
        public override void Close() => odbc.Close();
        public override DataTable GetSchemaTable() => odbc.GetSchemaTable();
        public override IEnumerator GetEnumerator() => new DbEnumerator(this);
        public override bool GetBoolean(int ordinal) => odbc.GetBoolean(ordinal);
        public override byte GetByte(int ordinal) => odbc.GetByte(ordinal);
        public override long GetBytes(int ordinal, long dataOffset, byte[] buffer, int bufferOffset, int length) => odbc.GetBytes(ordinal, dataOffset, buffer, bufferOffset, length);
        public override char GetChar(int ordinal) => odbc.GetChar(ordinal);
        public override long GetChars(int ordinal, long dataOffset, char[] buffer, int bufferOffset, int length) => odbc.GetChars(ordinal, dataOffset, buffer, bufferOffset, length);
        public override string GetDataTypeName(int ordinal) => odbc.GetDataTypeName(ordinal);
        public override DateTime GetDateTime(int ordinal) => odbc.GetDateTime(ordinal);
        public override decimal GetDecimal(int ordinal) => odbc.GetDecimal(ordinal);
        public override double GetDouble(int ordinal) => odbc.GetDouble(ordinal);
        public override Type GetFieldType(int ordinal) => odbc.GetFieldType(ordinal);
        public override float GetFloat(int ordinal) => odbc.GetFloat(ordinal);
        public override Guid GetGuid(int ordinal) => odbc.GetGuid(ordinal);
        public override short GetInt16(int ordinal) => odbc.GetInt16(ordinal);
        public override int GetInt32(int ordinal) => odbc.GetInt32(ordinal);
        public override long GetInt64(int ordinal) => odbc.GetInt64(ordinal);
        public override string GetName(int ordinal) => odbc.GetName(ordinal);
        public override int GetOrdinal(string name) => odbc.GetOrdinal(name);
        public override string GetString(int ordinal) => odbc.GetString(ordinal);
        public override object GetValue(int ordinal) => odbc.GetValue(ordinal);
        public override int GetValues(object[] values) => odbc.GetValues(values);
        public override bool IsDBNull(int ordinal) => odbc.IsDBNull(ordinal);

        protected override void Dispose(bool disposing)
        {
            if (disposing) odbc.Dispose();
            base.Dispose(disposing);
        }
    }

    public sealed class HanaDataAdapter : DbDataAdapter
    {
        public HanaDataAdapter() { }
    }
}
