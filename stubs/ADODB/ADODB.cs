// Stand-in for Microsoft ActiveX Data Objects (ADODB, a COM library of Windows). Only the members that
// 006 ralvaRix calls: a Connection that runs SQL over SqlClient (the OLE DB connection string of the
// callers is turned into a SqlClient one), and a Recordset that reads a query, a table or an ADO
// saved-recordset XML file, walks its rows and adds rows back to the table.
using System;
using System.Data;
using System.Data.Common;
using System.Data.SqlClient;
using System.Xml.Linq;

namespace ADODB
{
    public enum CursorTypeEnum { adOpenUnspecified = -1, adOpenDynamic = 2, adOpenStatic = 3 }
    public enum LockTypeEnum { adLockUnspecified = -1, adLockOptimistic = 3 }
    public enum CommandTypeEnum { adCmdUnspecified = -1, adCmdText = 1 }
    public enum ObjectStateEnum { adStateClosed = 0, adStateOpen = 1 }

    public class Connection
    {
        private SqlConnection _cn;

        public string ConnectionString { get; set; }

        public int State { get { return _cn != null && _cn.State == ConnectionState.Open ? (int)ObjectStateEnum.adStateOpen : (int)ObjectStateEnum.adStateClosed; } }

        public void Open(string ConnectionString = null)
        {
            if (!string.IsNullOrEmpty(ConnectionString)) this.ConnectionString = ConnectionString;
            _cn = new SqlConnection(ToSqlClient(this.ConnectionString));
            _cn.Open();
        }

        // A statement that returns rows gives them as a Recordset; any other gives an empty one.
        public Recordset Execute(string CommandText)
        {
            if (_cn == null || _cn.State != ConnectionState.Open) throw new InvalidOperationException("The connection is not open.");
            var table = new DataTable();
            using (var cmd = new SqlCommand(CommandText, _cn))
            using (var reader = cmd.ExecuteReader())
            {
                table.Load(reader);
            }
            return new Recordset(table);
        }

        public void Close()
        {
            if (_cn != null) _cn.Close();
            _cn = null;
        }

        // OLE DB keys that SqlClient does not know are dropped; a trusted connection becomes integrated security.
        internal static string ToSqlClient(string oleDb)
        {
            var src = new DbConnectionStringBuilder { ConnectionString = oleDb ?? "" };
            var dst = new SqlConnectionStringBuilder();
            foreach (string key in src.Keys)
            {
                string value = Convert.ToString(src[key]);
                switch (key.ToLowerInvariant())
                {
                    case "provider": break;
                    case "extended properties":
                        if (value.Replace(" ", "").ToUpperInvariant().Contains("TRUSTED_CONNECTION=YES")) dst.IntegratedSecurity = true;
                        break;
                    case "integrated security": dst.IntegratedSecurity = true; break;
                    default: dst[key] = value; break;
                }
            }
            return dst.ConnectionString;
        }
    }

    public class Recordset
    {
        private DataTable _table;
        private SqlDataAdapter _adapter;
        private int _pos;

        public Recordset() { }

        internal Recordset(DataTable table) { _table = table; _pos = 0; }

        // Source is a saved-recordset XML file, a table name or (with adCmdText) a query.
        public void Open(object Source, object ActiveConnection = null, CursorTypeEnum CursorType = CursorTypeEnum.adOpenUnspecified,
                         LockTypeEnum LockType = LockTypeEnum.adLockUnspecified, int Options = -1)
        {
            string source = Convert.ToString(Source);
            if (ActiveConnection == null && System.IO.File.Exists(source))
            {
                _table = ReadSavedXml(source);
                _pos = 0;
                return;
            }
            string cs = ActiveConnection is Connection ? ((Connection)ActiveConnection).ConnectionString : Convert.ToString(ActiveConnection);
            string sql = Options == (int)CommandTypeEnum.adCmdText ? source : "select * from " + new SqlCommandBuilder().QuoteIdentifier(source);
            _adapter = new SqlDataAdapter(sql, Connection.ToSqlClient(cs));
            new SqlCommandBuilder(_adapter);
            _table = new DataTable();
            _adapter.Fill(_table);
            _pos = 0;
        }

        public int State { get { return _table != null ? (int)ObjectStateEnum.adStateOpen : (int)ObjectStateEnum.adStateClosed; } }

        public bool EOF { get { return _table == null || _pos >= _table.Rows.Count; } }

        public int RecordCount { get { return _table == null ? -1 : _table.Rows.Count; } }

        public Fields Fields { get { return new Fields(this); } }

        internal DataTable Table { get { return _table; } }

        internal DataRow Current
        {
            get
            {
                if (EOF) throw new InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted.");
                return _table.Rows[_pos];
            }
        }

        public void MoveNext() { if (!EOF) _pos++; }

        public void AddNew()
        {
            _table.Rows.Add(_table.NewRow());
            _pos = _table.Rows.Count - 1;
        }

        public void Update()
        {
            if (_adapter == null) throw new InvalidOperationException("The recordset cannot be updated.");
            _adapter.Update(_table);
        }

        public void Close()
        {
            _table = null;
            _adapter = null;
        }

        // ADO's XML persistence: columns as s:AttributeType in the schema, rows as z:row attributes.
        private static DataTable ReadSavedXml(string path)
        {
            XNamespace s = "uuid:BDC6E3F0-6DA3-11d1-A2A3-00AA00C14882";
            XNamespace z = "#RowsetSchema";
            var doc = XDocument.Load(path);
            var table = new DataTable();
            foreach (var col in doc.Descendants(s + "AttributeType"))
                table.Columns.Add((string)col.Attribute("name"), typeof(object));
            foreach (var row in doc.Descendants(z + "row"))
            {
                var r = table.NewRow();
                foreach (DataColumn c in table.Columns)
                {
                    var a = row.Attribute(c.ColumnName);
                    r[c] = a == null ? (object)DBNull.Value : a.Value;
                }
                table.Rows.Add(r);
            }
            return table;
        }
    }

    public class Fields
    {
        private readonly Recordset _rs;

        internal Fields(Recordset rs) { _rs = rs; }

        public Field this[object Index]
        {
            get
            {
                DataColumn col = Index is string ? _rs.Table.Columns[(string)Index] : _rs.Table.Columns[Convert.ToInt32(Index)];
                if (col == null) throw new IndexOutOfRangeException("Item cannot be found in the collection: " + Index);
                return new Field(_rs, col);
            }
        }
    }

    public class Field
    {
        private readonly Recordset _rs;
        private readonly DataColumn _col;

        internal Field(Recordset rs, DataColumn col) { _rs = rs; _col = col; }

        public object Value
        {
            get { return _rs.Current[_col]; }
            set { _rs.Current[_col] = value ?? DBNull.Value; }
        }
    }
}
