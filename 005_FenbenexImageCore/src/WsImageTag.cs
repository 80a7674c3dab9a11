using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Text;
using Fenbenex.AllSystem;
using Fenbenex.ImageCommon;

namespace Fenbenex.ImageCore
{
    /// <summary>
    /// Data access for tag names in the wsimagetag table, keyed by Name. Every database method
    /// reports success as 0; any other value comes with a message in sRtnErrMsg, and exceptions are
    /// caught and returned as -1. Connection must be called before any of them, since they all go
    /// through c_oDataConnection.
    /// </summary>
    public class WsImageTag : ImageCommon.WsImageTag, IDisposable
    {
        #region LocalVariables
        private ConnectionInfo c_oDataConnection;
        private DateTimeFunctions c_oDateTimeFunc = new DateTimeFunctions();
        /// <summary>
        /// Set by Update for the span of its internal Read so that Read does not reset the class
        /// properties; cleared again in Update's finally block.
        /// </summary>
        private bool c_bIsUpdate = false; // is this an update method
        #endregion
        #region CRUDMethods

        /// <summary>
        /// assigns the connection for the class
        /// </summary>
        /// <param name="oDataConnection"></param>
        /// <returns></returns>
        public int Connection(ref ConnectionInfo oDataConnection)
        {
            // Keeps the caller's ConnectionInfo reference for all later calls and always returns
            // 0.
            int iRetVal = 0;
            c_oDataConnection = oDataConnection;
            return iRetVal;
        } // Connection

        /// <summary>
        /// inserts the object props into the database
        /// </summary>
        /// <param name="sName">Insert key</param>
        /// <param name="bInTransaction">is this a transaction</param>
        /// <param name="sRtnErrMsg">error message to return</param>
        /// <returns>0 or error code</returns>
        public int Insert(string sName, bool bInTransaction, ref string sRtnErrMsg)
        {
            // A null, empty or whitespace-only name returns -1 before any command is built or
            // sent.
            int iRetVal = 0;
            string sSQL = string.Empty;
            SqlParameterCollection objParams;
            try
            {
                if (string.IsNullOrWhiteSpace(sName))
                {
                    sRtnErrMsg = "Name cannot be blank";
                    return -1;
                }
                using (SqlCommand objSQLCmd = new SqlCommand())
                {
                    // The parameters are not added here; AssignFieldProperties clears the
                    // collection and adds them from the class properties.
                    objSQLCmd.CommandText = GetInsertSQL();
                    objParams = objSQLCmd.Parameters;

                    // assign the new key
                    Name = sName;

                    // Name has to be assigned before AssignFieldProperties runs, because the
                    // parameter value is taken from the property, not from sName.
                    iRetVal = CheckRules(bInTransaction, ref sRtnErrMsg);
                    if (iRetVal != 0)
                    {
                        sRtnErrMsg = "Wsimagetag: Insert: " + sRtnErrMsg;
                        return iRetVal;
                    }

                    // assign the fields
                    iRetVal = AssignFieldProperties(objParams, ref sRtnErrMsg);
                    if (iRetVal != 0)
                    {
                        sRtnErrMsg = "Wsimagetag: Insert: " + sRtnErrMsg;
                        return iRetVal;
                    } // if ...

                    // No existence check is made before the insert, so whether a repeated name is
                    // rejected depends only on the table itself.
                    iRetVal = c_oDataConnection.SqlProcessor.ProcessSQL(objSQLCmd, bInTransaction, ref sRtnErrMsg);
                    if (iRetVal != 0)
                    {
                        sRtnErrMsg = "Wsimagetag: Insert: " + sRtnErrMsg;
                        return iRetVal;
                    }
                } // using
            }
            catch (Exception ex)
            {
                // Exceptions become -1 with the method prefix, so callers only ever see a code and
                // a message.
                sRtnErrMsg = "Wsimagetag: Insert: " + ex.Message;
                iRetVal = -1;
            }
            return iRetVal;
        } // Insert

        /// <summary>
        /// reads the record with the sName key and returns
        /// the DataRow and a record found flag
        /// </summary>
        /// <param name="sName">select key</param>
        /// <param name="bInTransaction">is this a transaction</param>
        /// <param name="bRtnRecordFound">return record found flag</param>
        /// <param name="oRtnDataRow">returned data row</param>
        /// <param name="sRtnErrMsg">error message to return</param>
        /// <returns></returns>
        public int Read(string sName, bool bInTransaction, ref bool bRtnRecordFound,
                        ref DataRow oRtnDataRow, ref string sRtnErrMsg)
        {
            int iRetVal = 0;

            try
            {
                if (string.IsNullOrWhiteSpace(sName))
                {
                    sRtnErrMsg = "Name cannot be blank";
                    return -1;
                }
                // Outside an update, Name is cleared first. AssignClassProperties only fills
                // properties that are null, and a value left over from an earlier call would
                // otherwise win over the row that was read.
                if (!c_bIsUpdate)
                {
                    ResetVariables();
                }

                using (SqlCommand objSQLCmd = new SqlCommand())
                {
                    objSQLCmd.CommandText = GetReadSQL();
                    // The parameter is typed VarChar with size 50, so a longer name is cut to 50
                    // characters before it is compared.
                    objSQLCmd.Parameters.Add("@Name", System.Data.SqlDbType.VarChar, 50).Value = sName;

                    // A return of 0 with bRtnRecordFound false means no matching row; that is not
                    // treated as an error.
                    iRetVal = c_oDataConnection.SqlProcessor.ReturnSingleRow(objSQLCmd, bInTransaction,
                                                        ref oRtnDataRow, ref bRtnRecordFound, ref sRtnErrMsg);
                    if (iRetVal != 0)
                    {
                        sRtnErrMsg = "Wsimagetag: Read: " + sRtnErrMsg;
                        return iRetVal;
                    }

                    // set the class properties on a successful read
                    if (bRtnRecordFound)
                    {
                        iRetVal = AssignClassProperties(oRtnDataRow, ref sRtnErrMsg);
                        if (iRetVal != 0)
                        {
                            sRtnErrMsg = "Wsimagetag: Read: " + sRtnErrMsg;
                            return iRetVal;
                        }
                    }
                } // ... using
            }
            catch (Exception ex)
            {
                sRtnErrMsg = "Wsimagetag: Read: " + ex.Message;
                iRetVal = -1;
            }

            return iRetVal;
        } // Read

        /// <summary>
        /// reads all tags
        /// </summary>
        /// <param name="oWsImageTagList">returned list of tags</param>
        /// <param name="sRtnErrMsg">error message to return</param>
        /// <returns>0 or error code</returns>
        public int ReadAllTags(ref List<ImageCommon.WsImageTag> oWsImageTagList, ref string sRtnErrMsg)
        {
            int iRetVal = 0;
            // The list is replaced up front, so the caller gets an empty list rather than null
            // when there are no rows, and also when an error occurs.
            oWsImageTagList = new List<ImageCommon.WsImageTag>();
            DataTable oTable = null;
            bool bRecordFound = false;
            try
            {
                using (SqlCommand objSQLCmd = new SqlCommand())
                {
                    objSQLCmd.CommandText = GetReadAllSQL();
                    // This runs in whatever transaction the connection currently has open instead
                    // of taking an in-transaction flag. Errors from here are returned without a
                    // method prefix.
                    iRetVal = c_oDataConnection.SqlProcessor.ReturnValues(objSQLCmd, c_oDataConnection.SqlTransactionInUse(), ref oTable, ref bRecordFound, ref sRtnErrMsg);
                    if (iRetVal != 0)
                    {
                        return iRetVal;
                    }
                    // All three checks must hold before mapping; otherwise the empty list from
                    // above is returned with 0.
                    if (oTable != null && bRecordFound &&  oTable.Rows.Count > 0)
                    {
                         oWsImageTagList =  DatatableExtensions.ToObjectList<ImageCommon.WsImageTag>(oTable);
                         return 0;
                    }

                }
            }
            catch (Exception ex)
            {
                iRetVal = -1;
                sRtnErrMsg = ex.Message;
            }
            
            return iRetVal;
        }//ReadAllTags

        /// <summary>
        /// Update first reads the record to confirm it exists, then writes. It returns 0 without
        /// writing anything when the name is not found.
        /// </summary>
        public int Update(string sName, bool bInTransaction, ref string sRtnErrMsg)
        {
            int iRetVal = 0;
            SqlParameterCollection objParams;
            bool bRecordFound = false;
            DataRow oDataRow = null;
            try
            {
                if (string.IsNullOrWhiteSpace(sName))
                {
                    sRtnErrMsg = "Name cannot be blank";
                    return -1;
                }
                // call an is update option here
                c_bIsUpdate = true;

                // call a read statement to verify existence and populate the key properties
                iRetVal = Read(sName, bInTransaction, ref bRecordFound, ref oDataRow, ref sRtnErrMsg);
                // Read ran with c_bIsUpdate set, so it left the current class properties in place
                // instead of resetting them.
                if (iRetVal != 0)
                {
                    sRtnErrMsg = "Wsimagetag: Update: " + sRtnErrMsg;
                    return iRetVal;
                }
                // A missing record returns 0 with no message, so callers cannot tell this case
                // apart from a successful write.
                if (!bRecordFound)
                {
                    return iRetVal;
                }

                // update the record
                using (SqlCommand objSQLCmd = new SqlCommand())
                {
                    objSQLCmd.CommandText = GetUpdateSQL();
                    objParams = objSQLCmd.Parameters;

                    iRetVal = CheckRules(bInTransaction, ref sRtnErrMsg);
                    if (iRetVal != 0)
                    {
                        sRtnErrMsg = "Wsimagetag: Update: " + sRtnErrMsg;
                        return iRetVal;
                    }

                    // assign the fields    
                    iRetVal = AssignFieldProperties(objParams, ref sRtnErrMsg);
                    if (iRetVal != 0)
                    {
                        sRtnErrMsg = "Wsimagetag: Update: " + sRtnErrMsg;
                        return iRetVal;
                    } // if ...
                    objParams.Add("@OldName", SqlDbType.VarChar, 50).Value = sName;

                    iRetVal = c_oDataConnection.SqlProcessor.ProcessSQL(objSQLCmd, bInTransaction, ref sRtnErrMsg);
                    if (iRetVal != 0)
                    {
                        sRtnErrMsg = "Wsimagetag: Update: " + sRtnErrMsg;
                        return iRetVal;
                    }
                } // using
            }
            catch (Exception ex)
            {
                sRtnErrMsg = "Wsimagetag: Update: " + ex.Message;
                iRetVal = -1;
            }
            finally
            {
                // Runs on every path, including the early returns above, so later plain Reads go
                // back to resetting properties.
                c_bIsUpdate = false;
            } // try/catch/finally

            return iRetVal;
        } // Update

        /// <summary>
        /// deletes the record based on the sName key
        /// </summary>
        /// <param name="sName">delete key</param>
        /// <param name="bInTransaction">is this a transaction</param>
        /// <param name="sRtnErrMsg">error message to return</param>
        /// <returns>0 or error code</returns>
        public int Delete(string sName, bool bInTransaction, ref string sRtnErrMsg)
        {
            int iRetVal = 0;

            try
            {
                // Blank keys are rejected before any SQL is sent, the same as in Insert and Read.
                if (string.IsNullOrWhiteSpace(sName))
                {
                    sRtnErrMsg = "Name cannot be blank";
                    return -1;
                }
                using (SqlCommand objSQLCmd = new SqlCommand())
                {
                    objSQLCmd.CommandText = GetDeleteSQL();
                    objSQLCmd.Parameters.Add("@Name", System.Data.SqlDbType.VarChar, 50).Value = sName;

                    iRetVal = c_oDataConnection.SqlProcessor.ProcessSQL(objSQLCmd, bInTransaction, ref sRtnErrMsg);
                    if (iRetVal != 0)
                    {
                        sRtnErrMsg = "Wsimagetag: Delete: " + sRtnErrMsg;
                        return iRetVal;
                    }
                } // using
            }
            catch (Exception ex)
            {
                sRtnErrMsg = "Wsimagetag: Delete: " + ex.Message;
                iRetVal = -1;
            }
            return iRetVal;
        } // Delete

        /// <summary>
        /// resets the class properties
        /// </summary>
        public void ResetVariables()
        {
            // Null is the "not loaded" marker that AssignClassProperties checks for.
            Name = null;
        } // ResetVariables

        #endregion
        #region HelperMethods

        /// <summary>
        /// assigns the fields for update/insert
        /// </summary>
        /// <param name="oParamColl">input parameters</param>
        /// <param name="sRtnErrMsg">error message to return</param>
        /// <returns>0 or error code</returns>
        private int AssignFieldProperties(SqlParameterCollection oParamColl, ref string sRtnErrMsg)
        {
            int iRetVal = 0;
            try
            {
                // Clearing the collection first means repeated calls on the same command do not
                // add @Name twice.
                oParamColl.Clear();
                oParamColl.Add("@Name", SqlDbType.VarChar, 50);
                // An empty Name is sent as database NULL, not as an empty string.
                if (String.IsNullOrEmpty(Name))
                {
                    oParamColl["@Name"].Value = System.DBNull.Value;
                }
                else
                {
                    oParamColl["@Name"].Value = Name;
                }

            }
            catch (Exception ex)
            {
                sRtnErrMsg = "AssignFieldProperties: " + ex.Message;
                iRetVal = -1;
            }
            return iRetVal;
        } // AssignFieldProperties

        /// <summary>
        /// assigns the class props for a read
        /// </summary>
        /// <param name="drDataRow">input data row</param>
        /// <param name="sRtnErrMsg">error message to return</param>
        /// <returns>0 or error code</returns>
        private int AssignClassProperties(DataRow drDataRow, ref string sRtnErrMsg)
        {
            int iRetVal = 0;
            try
            {
                // Only fills a null property, so a value already set before the read is kept over
                // the row's value.
                if (Name == null)
                {
                    Name = drDataRow["Name"].ToString();
                }


            }
            catch (Exception ex)
            {
                sRtnErrMsg = "AssignClassProperties: " + ex.Message;
                iRetVal = -1;
            }
            return iRetVal;
        } // AssignClassProperties

        /// <summary>
        ///     Check any business rules before writing to the database
        /// </summary>
        /// <param name="bInTransaction"></param>
        /// <param name="sRtnErrMsg"></param>
        /// <returns></returns>
        private int CheckRules(bool bInTransaction, ref string sRtnErrMsg)
        {
            // Always returns 0; Insert and Update still stop on a nonzero result here.
            int iRetVal = 0;

            // not used yet

            return iRetVal;
        } // CheckRules 

        /// <summary>
        /// returns the insert SQL
        /// </summary>
        /// <returns>insert SQL</returns>
        private string GetInsertSQL()
        {
            System.Text.StringBuilder sSQL = new System.Text.StringBuilder();
            sSQL.AppendLine("INSERT INTO wsimagetag ");
            sSQL.AppendLine("( ");
            sSQL.AppendLine("    Name ");
            sSQL.AppendLine(") ");
            sSQL.AppendLine("VALUES  ");
            sSQL.AppendLine("( ");
            sSQL.AppendLine("    @Name ");
            sSQL.AppendLine(") ");
            return sSQL.ToString();
        } // GetInsertSQL

        /// <summary>
        /// returns the single record SQL
        /// </summary>
        /// <returns>single record SQL</returns>
        private string GetReadSQL()
        {
            System.Text.StringBuilder sSQL = new System.Text.StringBuilder();
            sSQL.AppendLine("SELECT  Name ");
            sSQL.AppendLine("FROM    wsimagetag ");
            sSQL.AppendLine("WHERE   Name = @Name ");
            return sSQL.ToString();
        } // GetReadSQL

        /// <summary>
        /// returns the all records SQL
        /// </summary>
        /// <returns>all records SQL</returns>
        private string GetReadAllSQL()
        {
            System.Text.StringBuilder sSQL = new System.Text.StringBuilder();
            sSQL.AppendLine("SELECT  Name ");
            sSQL.AppendLine("FROM    wsimagetag ");
            return sSQL.ToString();
        } // GetReadAllSQL

        /// <summary>
        /// returns the update SQL
        /// </summary>
        /// <returns>update SQL</returns>
        private string GetUpdateSQL()
        {
            System.Text.StringBuilder sSQL = new System.Text.StringBuilder();
            sSQL.AppendLine("UPDATE wsimagetag ");
            sSQL.AppendLine("SET     Name = @Name ");
            sSQL.AppendLine("WHERE   Name = @OldName ");
            return sSQL.ToString();
        } // GetUpdateSQL

        /// <summary>
        /// returns the delete SQL
        /// </summary>
        /// <returns>delete SQL</returns>
        private string GetDeleteSQL()
        {
            System.Text.StringBuilder sSQL = new System.Text.StringBuilder();
            sSQL.AppendLine("Delete FROM wsimagetag ");
            sSQL.AppendLine("WHERE   Name = @Name ");
            return sSQL.ToString();
        } // GetDeleteSQL

        #endregion
        #region Infrastructure
        #region IDisposable Support
        private bool disposedValue = false;

        #region DisposeMethods
        /// <summary>
        /// No resources are held, so this only records that Dispose has run.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (!disposedValue)
            {
            }
            disposedValue = true;

        } // Dispose

        #endregion
        public void Dispose()
        {
            Dispose(true);
        } // Dispose
        #endregion IDisposable Support
        #endregion Infrastructure
    } // WsImageTag
} // Fenbenex.ImageCore
