// Stand-in for the SAP Business One DI API (SAPbobsCOM): Recordset, Fields and Field.
// DoQuery runs the SQL on the company's connection (company schema as current schema) and holds the rows.
using System;
using System.Data;
using System.Runtime.InteropServices;

namespace SAPbobsCOM
{
    public class Recordset
    {
        private readonly Company _company;
        private DataTable _rows = new DataTable();
        private int _position;

        internal Recordset(Company company)
        {
            _company = company;
            Fields = new Fields(this);
        }

        public Fields Fields { get; }
        public int RecordCount => _rows.Rows.Count;
        public bool EoF => _position >= _rows.Rows.Count;

        public void DoQuery(string queryStr)
        {
            try
            {
                _rows = _company.Query(queryStr);
            }
            catch (System.Data.Odbc.OdbcException ex)
            {
                _company.Fail(Company.ErrSql, ex.Message);
                throw new COMException(ex.Message, Company.ErrSql);
            }
            _position = 0;
        }

        public void MoveNext()
        {
            if (_position < _rows.Rows.Count) _position++;
        }

        internal DataTable Rows => _rows;
        internal DataRow Current => EoF ? null : _rows.Rows[_position];
    }

    public class Fields
    {
        private readonly Recordset _recordset;

        internal Fields(Recordset recordset) { _recordset = recordset; }

        public int Count => _recordset.Rows.Columns.Count;

        /// <summary>A field by position or by name.</summary>
        public Field this[object index]
        {
            get
            {
                DataColumn column = index is string name ? _recordset.Rows.Columns[name] : _recordset.Rows.Columns[Convert.ToInt32(index)];
                if (column == null) throw new COMException("Item not found: " + index);
                return new Field(_recordset, column);
            }
        }
    }

    public class Field
    {
        private readonly Recordset _recordset;
        private readonly DataColumn _column;

        internal Field(Recordset recordset, DataColumn column)
        {
            _recordset = recordset;
            _column = column;
        }

        public string Name => _column.ColumnName;

        public object Value => _recordset.Current == null ? DBNull.Value : _recordset.Current[_column];

        public BoFieldTypes Type
        {
            get
            {
                Type t = _column.DataType;
                if (t == typeof(DateTime)) return BoFieldTypes.db_Date;
                if (t == typeof(double) || t == typeof(float) || t == typeof(decimal)) return BoFieldTypes.db_Float;
                if (t == typeof(int) || t == typeof(long) || t == typeof(short) || t == typeof(byte)) return BoFieldTypes.db_Numeric;
                return BoFieldTypes.db_Alpha;
            }
        }
    }
}
