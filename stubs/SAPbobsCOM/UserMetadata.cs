// Stand-in for the SAP Business One DI API (SAPbobsCOM): UserTablesMD, UserFieldsMD and UserKeysMD.
// User tables are real tables "@NAME" (Code, Name) of the company schema, user fields are columns U_<Name>,
// user keys are indexes; what was added is recorded in the schema's OUTB, CUFD and OUKD tables.
using System;
using System.Collections.Generic;
using System.Data;

namespace SAPbobsCOM
{
    public class UserTablesMD
    {
        private readonly Company _company;

        internal UserTablesMD(Company company) { _company = company; }

        public string TableName { get; set; } = "";
        public string TableDescription { get; set; } = "";
        public BoUTBTableType TableType { get; set; }

        /// <summary>Loads the user table; when there is none, TableName is left empty.</summary>
        public bool GetByKey(string tableName)
        {
            TableName = "";
            DataTable t = _company.Query("SELECT \"TableName\", \"Descr\", \"ObjectType\" FROM " + _company.T("OUTB") + " WHERE \"TableName\" = ?", tableName);
            if (t.Rows.Count == 0)
            {
                _company.Fail(Company.ErrNotFound, "User table '" + tableName + "' not found");
                return false;
            }
            TableName = t.Rows[0][0].ToString();
            TableDescription = t.Rows[0][1].ToString();
            TableType = (BoUTBTableType)Convert.ToInt32(t.Rows[0][2]);
            return true;
        }

        public int Add()
        {
            return _company.Run(() =>
            {
                if (Convert.ToInt32(_company.Scalar("SELECT COUNT(*) FROM " + _company.T("OUTB") + " WHERE \"TableName\" = ?", TableName)) > 0)
                    return _company.Fail(Company.ErrExists, "User table '" + TableName + "' already exists");
                _company.Execute("CREATE COLUMN TABLE " + _company.T("@" + TableName) + " (\"Code\" NVARCHAR(50) NOT NULL PRIMARY KEY, \"Name\" NVARCHAR(100))");
                _company.Execute("INSERT INTO " + _company.T("OUTB") + " (\"TableName\", \"Descr\", \"ObjectType\") VALUES (?, ?, ?)", TableName, TableDescription, (int)TableType);
                return _company.Ok();
            });
        }
    }

    public class UserFieldsMD
    {
        private readonly Company _company;
        private string _loadedTable;
        private int _loadedFieldId;

        internal UserFieldsMD(Company company) { _company = company; }

        public string TableName { get; set; } = "";
        public int FieldID { get; private set; }
        public string Name { get; set; } = "";
        public string Description { get; set; } = "";
        public BoFieldTypes Type { get; set; }
        public BoFldSubTypes SubType { get; set; }
        public int Size { get; set; }
        public int EditSize { get; set; }

        /// <summary>Loads the field with this number of the table ("@NAME" for a user table).</summary>
        public bool GetByKey(string tableName, int fieldID)
        {
            DataTable t = _company.Query("SELECT \"AliasID\", \"Descr\", \"TypeID\", \"EditType\", \"SizeID\", \"EditSize\" FROM " + _company.T("CUFD") + " WHERE \"TableID\" = ? AND \"FieldID\" = ?", tableName, fieldID);
            if (t.Rows.Count == 0)
            {
                _loadedTable = null;
                _company.Fail(Company.ErrNotFound, "User field " + fieldID + " of table '" + tableName + "' not found");
                return false;
            }
            DataRow r = t.Rows[0];
            TableName = tableName;
            FieldID = fieldID;
            Name = r[0].ToString();
            Description = r[1].ToString();
            Type = (BoFieldTypes)Convert.ToInt32(r[2]);
            SubType = (BoFldSubTypes)Convert.ToInt32(r[3]);
            Size = Convert.ToInt32(r[4]);
            EditSize = Convert.ToInt32(r[5]);
            _loadedTable = tableName;
            _loadedFieldId = fieldID;
            return true;
        }

        public int Add()
        {
            return _company.Run(() =>
            {
                string table = _company.ResolveTable(TableName);
                if (Convert.ToInt32(_company.Scalar("SELECT COUNT(*) FROM " + _company.T("CUFD") + " WHERE \"TableID\" = ? AND \"AliasID\" = ?", table, Name)) > 0)
                    return _company.Fail(Company.ErrExists, "Field '" + Name + "' already exists in table '" + table + "'");
                _company.Execute("ALTER TABLE " + _company.T(table) + " ADD (" + Company.Q("U_" + Name) + " " + SqlType() + ")");
                int id = Convert.ToInt32(_company.Scalar("SELECT COALESCE(MAX(\"FieldID\"), -1) + 1 FROM " + _company.T("CUFD") + " WHERE \"TableID\" = ?", table));
                _company.Execute("INSERT INTO " + _company.T("CUFD") + " (\"TableID\", \"FieldID\", \"AliasID\", \"Descr\", \"TypeID\", \"EditType\", \"SizeID\", \"EditSize\") VALUES (?, ?, ?, ?, ?, ?, ?, ?)",
                    table, id, Name, Description, (int)Type, (int)SubType, Size, EditSize);
                FieldID = id;
                return _company.Ok();
            });
        }

        /// <summary>Changes the field loaded by GetByKey (description, type and size).</summary>
        public int Update()
        {
            return _company.Run(() =>
            {
                if (_loadedTable == null) return _company.Fail(Company.ErrNotFound, "No user field is loaded (GetByKey)");
                _company.Execute("ALTER TABLE " + _company.T(_loadedTable) + " ALTER (" + Company.Q("U_" + Name) + " " + SqlType() + ")");
                _company.Execute("UPDATE " + _company.T("CUFD") + " SET \"Descr\" = ?, \"TypeID\" = ?, \"EditType\" = ?, \"SizeID\" = ?, \"EditSize\" = ? WHERE \"TableID\" = ? AND \"FieldID\" = ?",
                    Description, (int)Type, (int)SubType, Size, EditSize, _loadedTable, _loadedFieldId);
                return _company.Ok();
            });
        }

        /// <summary>Drops the field loaded by GetByKey.</summary>
        public int Remove()
        {
            return _company.Run(() =>
            {
                if (_loadedTable == null) return _company.Fail(Company.ErrNotFound, "No user field is loaded (GetByKey)");
                _company.Execute("ALTER TABLE " + _company.T(_loadedTable) + " DROP (" + Company.Q("U_" + Name) + ")");
                _company.Execute("DELETE FROM " + _company.T("CUFD") + " WHERE \"TableID\" = ? AND \"FieldID\" = ?", _loadedTable, _loadedFieldId);
                _loadedTable = null;
                return _company.Ok();
            });
        }

        private string SqlType()
        {
            switch (Type)
            {
                case BoFieldTypes.db_Numeric: return "INTEGER";
                case BoFieldTypes.db_Float: return "DECIMAL(21,6)";
                case BoFieldTypes.db_Date: return "TIMESTAMP";
                case BoFieldTypes.db_Memo: return "NCLOB";
                default: return "NVARCHAR(" + (EditSize > 0 ? EditSize : Size > 0 ? Size : 254) + ")";
            }
        }
    }

    public class UserKeysMD
    {
        private readonly Company _company;
        private string _loadedTable;
        private int _loadedKeyId;

        internal UserKeysMD(Company company)
        {
            _company = company;
            Elements = new UserKeysMD_Elements();
        }

        public string TableName { get; set; } = "";
        public string KeyName { get; set; } = "";
        public BoYesNoEnum Unique { get; set; }
        public UserKeysMD_Elements Elements { get; private set; }

        /// <summary>Loads the key with this number of the table ("@NAME").</summary>
        public bool GetByKey(string tableName, int keyID)
        {
            DataTable t = _company.Query("SELECT \"KeyName\", \"UniqueKey\", \"Elements\" FROM " + _company.T("OUKD") + " WHERE \"TableName\" = ? AND \"KeyId\" = ?", tableName, keyID);
            if (t.Rows.Count == 0)
            {
                _loadedTable = null;
                _company.Fail(Company.ErrNotFound, "User key " + keyID + " of table '" + tableName + "' not found");
                return false;
            }
            TableName = tableName;
            KeyName = t.Rows[0][0].ToString();
            Unique = t.Rows[0][1].ToString() == "Y" ? BoYesNoEnum.tYES : BoYesNoEnum.tNO;
            Elements = new UserKeysMD_Elements(t.Rows[0][2].ToString().Split(','));
            _loadedTable = tableName;
            _loadedKeyId = keyID;
            return true;
        }

        public int Add()
        {
            return _company.Run(() =>
            {
                string table = _company.ResolveTable(TableName);
                if (Convert.ToInt32(_company.Scalar("SELECT COUNT(*) FROM " + _company.T("OUKD") + " WHERE \"TableName\" = ? AND \"KeyName\" = ?", table, KeyName)) > 0)
                    return _company.Fail(Company.ErrExists, "Key '" + KeyName + "' already exists in table '" + table + "'");
                var columns = new List<string>();
                foreach (string alias in Elements.Aliases)
                {
                    if (Convert.ToInt32(_company.Scalar("SELECT COUNT(*) FROM " + _company.T("CUFD") + " WHERE \"TableID\" = ? AND \"AliasID\" = ?", table, alias)) == 0)
                        return _company.Fail(Company.ErrKeyColumn, "Field '" + alias + "' of key '" + KeyName + "' is not a user field of table '" + table + "'");
                    columns.Add(Company.Q("U_" + alias));
                }
                _company.Execute("CREATE " + (Unique == BoYesNoEnum.tYES ? "UNIQUE " : "") + "INDEX " + Company.Q(table + "_" + KeyName) + " ON " + _company.T(table) + " (" + string.Join(", ", columns) + ")");
                int id = Convert.ToInt32(_company.Scalar("SELECT COALESCE(MAX(\"KeyId\"), 0) + 1 FROM " + _company.T("OUKD") + " WHERE \"TableName\" = ?", table));
                _company.Execute("INSERT INTO " + _company.T("OUKD") + " (\"TableName\", \"KeyId\", \"KeyName\", \"UniqueKey\", \"Elements\") VALUES (?, ?, ?, ?, ?)",
                    table, id, KeyName, Unique == BoYesNoEnum.tYES ? "Y" : "N", string.Join(",", Elements.Aliases));
                return _company.Ok();
            });
        }

        /// <summary>Drops the key loaded by GetByKey.</summary>
        public int Remove()
        {
            return _company.Run(() =>
            {
                if (_loadedTable == null) return _company.Fail(Company.ErrNotFound, "No user key is loaded (GetByKey)");
                _company.Execute("DROP INDEX " + _company.T(_loadedTable + "_" + KeyName));
                _company.Execute("DELETE FROM " + _company.T("OUKD") + " WHERE \"TableName\" = ? AND \"KeyId\" = ?", _loadedTable, _loadedKeyId);
                _loadedTable = null;
                return _company.Ok();
            });
        }
    }

    /// <summary>The columns of a user key: one line to start with, Add appends a line and makes it current.</summary>
    public class UserKeysMD_Elements
    {
        private readonly List<string> _aliases = new List<string> { "" };

        internal UserKeysMD_Elements() { }
        internal UserKeysMD_Elements(IEnumerable<string> aliases) { _aliases = new List<string>(aliases); }

        public string ColumnAlias
        {
            get => _aliases[_aliases.Count - 1];
            set => _aliases[_aliases.Count - 1] = value;
        }

        public void Add() => _aliases.Add("");

        internal IEnumerable<string> Aliases => _aliases;
    }
}
