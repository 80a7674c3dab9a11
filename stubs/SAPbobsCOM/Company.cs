// Stand-in for the SAP Business One DI API (SAPbobsCOM): the Company object.
// There is no COM and no SAP server here: the company is a HANA schema that holds OADM, reached through
// the ODBC driver registered as "HDBODBC" (the HANA stand-in), as 006 frmSQLConnect/SQLControl reach it.
using System;
using System.Data;
using System.Data.Odbc;
using System.Runtime.InteropServices;

namespace SAPbobsCOM
{
    public class Company
    {
        // Error codes. -2035 (exists) and -5002 (key columns) are the codes the callers test for.
        internal const int ErrNotConnected = -1101;
        internal const int ErrServer = -1102;
        internal const int ErrCompanyDB = -1103;
        internal const int ErrNotFound = -1104;
        internal const int ErrSql = -1105;
        internal const int ErrExists = -2035;
        internal const int ErrKeyColumn = -5002;

        private OdbcConnection _conn;
        private OdbcTransaction _tran;
        private int _lastErrorCode;
        private string _lastErrorDescription = "";

        public string Server { get; set; } = "";
        public string CompanyDB { get; set; } = "";
        public string DbUserName { get; set; } = "";
        public string DbPassword { get; set; } = "";
        public string UserName { get; set; } = "";
        public string Password { get; set; } = "";
        public bool UseTrusted { get; set; }
        public BoDataServerTypes DbServerType { get; set; } = BoDataServerTypes.dst_MSSQL;
        public BoSuppLangs language { get; set; }

        public bool Connected => _conn != null;
        public bool InTransaction => _tran != null;

        /// <summary>Logs on to the company schema CompanyDB; 0 on success, else an error code (see GetLastError).</summary>
        public int Connect()
        {
            if (Connected) return 0;
            if (DbServerType != BoDataServerTypes.dst_HANADB)
                return Fail(ErrServer, "Connection to the database server failed: no Microsoft SQL Server is available at '" + Server + "'");

            // "tenant@host:port" names a tenant database, "host:port" the system database.
            string node = Server ?? "", tenant = "";
            int at = node.IndexOf('@');
            if (at >= 0) { tenant = node.Substring(0, at); node = node.Substring(at + 1); }
            string cs = "DRIVER={HDBODBC};SERVERNODE=" + node + ";UID=" + DbUserName + ";PWD=" + DbPassword + ";";
            if (tenant.Length > 0) cs += "DATABASENAME=" + tenant + ";";

            var conn = new OdbcConnection(cs);
            try
            {
                conn.Open();
            }
            catch (Exception ex)
            {
                conn.Dispose();
                return Fail(ErrServer, "Connection to the database server failed: " + ex.Message);
            }
            try
            {
                _conn = conn;
                if (Convert.ToInt32(Scalar("SELECT COUNT(*) FROM SYS.OBJECTS WHERE SCHEMA_NAME = ? AND OBJECT_NAME = 'OADM' AND OBJECT_TYPE = 'TABLE'", CompanyDB)) == 0)
                {
                    Disconnect();
                    return Fail(ErrCompanyDB, "Company database '" + CompanyDB + "' not found on server '" + Server + "'");
                }
                Execute("SET SCHEMA " + Q(CompanyDB));
                // The metadata tables that UserTablesMD/UserFieldsMD/UserKeysMD keep (and 006 reads: CUFD, OUKD).
                EnsureTable("OUTB", "\"TableName\" VARCHAR(20) NOT NULL PRIMARY KEY, \"Descr\" VARCHAR(254), \"ObjectType\" INTEGER");
                EnsureTable("CUFD", "\"TableID\" VARCHAR(20) NOT NULL, \"FieldID\" INTEGER NOT NULL, \"AliasID\" VARCHAR(50) NOT NULL, \"Descr\" VARCHAR(254), \"TypeID\" INTEGER, \"EditType\" INTEGER, \"SizeID\" INTEGER, \"EditSize\" INTEGER, PRIMARY KEY (\"TableID\", \"FieldID\")");
                EnsureTable("OUKD", "\"TableName\" VARCHAR(20) NOT NULL, \"KeyId\" INTEGER NOT NULL, \"KeyName\" VARCHAR(50), \"UniqueKey\" VARCHAR(1), \"Elements\" VARCHAR(254), PRIMARY KEY (\"TableName\", \"KeyId\")");
            }
            catch (Exception ex)
            {
                Disconnect();
                return Fail(ErrCompanyDB, "Failed to connect to company '" + CompanyDB + "': " + ex.Message);
            }
            return Ok();
        }

        public void Disconnect()
        {
            if (_tran != null) { try { _tran.Rollback(); } catch (Exception) { } _tran = null; }
            if (_conn != null) { _conn.Dispose(); _conn = null; }
        }

        /// <summary>Checks a user's log-on; only possible on a connected company. Users are not checked (no licence server).</summary>
        public int AuthenticateUser(string userName, string password)
        {
            return Connected ? Ok() : Fail(ErrNotConnected, "You are not connected to a company");
        }

        public int GetLastErrorCode() => _lastErrorCode;
        public string GetLastErrorDescription() => _lastErrorDescription;
        public void GetLastError(out int errCode, out string errMsg)
        {
            errCode = _lastErrorCode;
            errMsg = _lastErrorDescription;
        }

        public void StartTransaction()
        {
            if (!Connected) throw new COMException("You are not connected to a company", ErrNotConnected);
            if (_tran == null) _tran = _conn.BeginTransaction();
        }

        public void EndTransaction(BoWfTransOpt endType)
        {
            if (_tran == null) return;
            try
            {
                if (endType == BoWfTransOpt.wf_Commit) _tran.Commit(); else _tran.Rollback();
            }
            finally { _tran = null; }
        }

        public object GetBusinessObject(BoObjectTypes objectType)
        {
            switch (objectType)
            {
                case BoObjectTypes.BoRecordset: return new Recordset(this);
                case BoObjectTypes.oUserTables: return new UserTablesMD(this);
                case BoObjectTypes.oUserFields: return new UserFieldsMD(this);
                case BoObjectTypes.oUserKeys: return new UserKeysMD(this);
            }
            throw new COMException("Object type " + objectType + " is not supported", ErrNotFound);
        }

        public CompanyService GetCompanyService() => new CompanyService(this);

        // ---- used by the other objects of this stand-in ----

        internal int Ok() { _lastErrorCode = 0; _lastErrorDescription = ""; return 0; }

        internal int Fail(int code, string message)
        {
            _lastErrorCode = code;
            _lastErrorDescription = message;
            return code;
        }

        /// <summary>A quoted identifier.</summary>
        internal static string Q(string name) => "\"" + (name ?? "").Replace("\"", "\"\"") + "\"";

        /// <summary>A table of the company schema.</summary>
        internal string T(string table) => Q(CompanyDB) + "." + Q(table);

        internal OdbcCommand Command(string sql, params object[] values)
        {
            if (!Connected) throw new COMException("You are not connected to a company", ErrNotConnected);
            var cmd = new OdbcCommand(sql, _conn, _tran);
            foreach (object v in values) cmd.Parameters.AddWithValue("?", v ?? DBNull.Value);
            return cmd;
        }

        internal int Execute(string sql, params object[] values)
        {
            using (var cmd = Command(sql, values)) return cmd.ExecuteNonQuery();
        }

        internal object Scalar(string sql, params object[] values)
        {
            using (var cmd = Command(sql, values)) return cmd.ExecuteScalar();
        }

        internal DataTable Query(string sql, params object[] values)
        {
            var table = new DataTable();
            using (var cmd = Command(sql, values))
            using (var reader = cmd.ExecuteReader())
            {
                for (int i = 0; i < reader.FieldCount; i++)
                    table.Columns.Add(reader.GetName(i), reader.GetFieldType(i));
                while (reader.Read())
                {
                    var rowValues = new object[reader.FieldCount];
                    reader.GetValues(rowValues);
                    table.Rows.Add(rowValues);
                }
            }
            return table;
        }

        internal bool TableExists(string table) =>
            Convert.ToInt32(Scalar("SELECT COUNT(*) FROM SYS.OBJECTS WHERE SCHEMA_NAME = ? AND OBJECT_NAME = ? AND OBJECT_TYPE = 'TABLE'", CompanyDB, table)) > 0;

        private void EnsureTable(string table, string columns)
        {
            if (!TableExists(table)) Execute("CREATE TABLE " + T(table) + " (" + columns + ")");
        }

        /// <summary>The table that a metadata object names: "@NAME" for a user table (given with or without "@"), else the table itself (e.g. OCRD).</summary>
        internal string ResolveTable(string name)
        {
            name = name ?? "";
            if (name.StartsWith("@")) return name;
            return Convert.ToInt32(Scalar("SELECT COUNT(*) FROM " + T("OUTB") + " WHERE \"TableName\" = ?", name)) > 0 ? "@" + name : name;
        }

        /// <summary>Runs one metadata step, turning a database error into a DI API error code.</summary>
        internal int Run(Func<int> step)
        {
            if (!Connected) return Fail(ErrNotConnected, "You are not connected to a company");
            try
            {
                return step();
            }
            catch (OdbcException ex)
            {
                return Fail(ErrSql, ex.Message);
            }
        }
    }
}
