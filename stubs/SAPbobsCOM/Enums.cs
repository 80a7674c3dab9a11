// Stand-in for the SAP Business One DI API (SAPbobsCOM): the enumerations that the product's code names.
// The values of BoDataServerTypes follow 006 frmImportSAPTables.c_eDataServerType; the others are plain.
namespace SAPbobsCOM
{
    public enum BoDataServerTypes
    {
        dst_MSSQL = 1,
        dst_MSSQL2005 = 4,
        dst_MSSQL2008 = 6,
        dst_MSSQL2012 = 7,
        dst_MSSQL2014 = 8,
        dst_HANADB = 9,
        dst_MSSQL2016 = 10,
        dst_MSSQL2017 = 11,
        dst_MSSQL2019 = 12
    }

    public enum BoSuppLangs { ln_English }

    public enum BoWfTransOpt { wf_Commit, wf_RollBack }

    public enum BoObjectTypes { oUserTables, oUserFields, oUserKeys, BoRecordset }

    public enum BoFieldTypes { db_Alpha, db_Memo, db_Numeric, db_Date, db_Float }

    public enum BoFldSubTypes { st_None, st_Quantity }

    public enum BoUTBTableType { bott_NoObjectAutoIncrement }

    public enum BoYesNoEnum { tNO, tYES }

    public enum GeneralServiceDataInterfaces { gsGeneralData }
}
