// Stand-in for the SAP Business One DI API (SAPbobsCOM): CompanyService, GeneralService, GeneralData and
// GeneralDataParams, as 003 cSAPUserTables calls them. The service of a user object writes rows of its
// user table "@NAME"; a table with a DocEntry column gets the next DocEntry number.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using System.Xml.Linq;

namespace SAPbobsCOM
{
    public class CompanyService
    {
        private readonly Company _company;

        internal CompanyService(Company company) { _company = company; }

        public GeneralService GetGeneralService(string sServiceCode) => new GeneralService(_company, sServiceCode);
    }

    public class GeneralService
    {
        private readonly Company _company;
        private readonly string _table;

        internal GeneralService(Company company, string code)
        {
            _company = company;
            _table = code.StartsWith("@") ? code : "@" + code;
        }

        public object GetDataInterface(GeneralServiceDataInterfaces dataInterface) => new GeneralData(_table);

        public GeneralDataParams Add(GeneralData data)
        {
            var values = new Dictionary<string, object>(data.Values);
            return Run(() =>
            {
                if (!values.ContainsKey("DocEntry") && Convert.ToInt32(_company.Scalar(
                        "SELECT COUNT(*) FROM SYS.COLUMNS WHERE SCHEMA_NAME = ? AND TABLE_NAME = ? AND COLUMN_NAME = 'DocEntry'", _company.CompanyDB, _table)) > 0)
                    values["DocEntry"] = Convert.ToInt32(_company.Scalar("SELECT COALESCE(MAX(\"DocEntry\"), 0) + 1 FROM " + _company.T(_table)));
                _company.Execute("INSERT INTO " + _company.T(_table) + " (" + string.Join(", ", values.Keys.Select(Company.Q)) + ") VALUES ("
                    + string.Join(", ", values.Keys.Select(k => "?")) + ")", values.Values.ToArray());
                var key = new GeneralDataParams();
                foreach (string name in new[] { "DocEntry", "Code" })
                    if (values.ContainsKey(name)) key.Values[name] = values[name];
                return key;
            });
        }

        /// <summary>Writes the data to the row with its DocEntry (or, without one, its Code).</summary>
        public void Update(GeneralData data)
        {
            string keyName = data.Values.ContainsKey("DocEntry") ? "DocEntry" : "Code";
            if (!data.Values.ContainsKey(keyName)) throw new COMException("No key (DocEntry or Code) to update " + _table + " by", Company.ErrNotFound);
            var others = data.Values.Where(p => p.Key != keyName).ToList();
            int rows = Run(() => _company.Execute("UPDATE " + _company.T(_table) + " SET " + string.Join(", ", others.Select(p => Company.Q(p.Key) + " = ?"))
                + " WHERE " + Company.Q(keyName) + " = ?", others.Select(p => p.Value).Concat(new[] { data.Values[keyName] }).ToArray()));
            if (rows == 0) throw new COMException("No matching records found in " + _table, Company.ErrNotFound);
        }

        private T Run<T>(Func<T> step)
        {
            try
            {
                return step();
            }
            catch (System.Data.Odbc.OdbcException ex)
            {
                _company.Fail(Company.ErrSql, ex.Message);
                throw new COMException(ex.Message, Company.ErrSql);
            }
        }
    }

    public class GeneralData
    {
        private readonly string _table;

        internal GeneralData(string table) { _table = table; }

        internal Dictionary<string, object> Values { get; } = new Dictionary<string, object>();

        public void SetProperty(string name, object value) => Values[name] = value;

        public string ToXMLString() =>
            new XElement(XmlConvert(_table), Values.Select(p => new XElement(XmlConvert(p.Key), p.Value))).ToString();

        private static string XmlConvert(string name) => System.Xml.XmlConvert.EncodeLocalName(name);
    }

    public class GeneralDataParams
    {
        internal Dictionary<string, object> Values { get; } = new Dictionary<string, object>();

        public object GetProperty(string name)
        {
            if (!Values.TryGetValue(name, out object value)) throw new COMException("Property '" + name + "' not found", Company.ErrNotFound);
            return value;
        }
    }
}
