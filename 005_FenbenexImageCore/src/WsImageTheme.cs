/*
 * Stores, reads, updates and deletes rows of the wsimagetheme table, each row holding a theme Name
 * and an IsEnabled bit, using the Name and IsEnabled properties inherited from the common
 * WsImageTheme as the values written and read. Connection must be called first to supply the
 * ConnectionInfo whose SqlProcessor runs every command. Each public method returns 0 on success or
 * a non-zero code with a message in sRtnErrMsg, and exceptions are caught and turned into -1.
 * Update calls Read with the c_bIsUpdate flag set, so values the caller assigned before Update
 * survive the read and only unset ones are filled from the stored row.
 */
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
    /// Provides methods and properties that define a image theme.
    /// </summary>
    public class WsImageTheme : Fenbenex.ImageCommon.WsImageTheme, IDisposable
    {
        /// <summary>
        /// Set only by Connection; every data method dereferences it, so calling one before
        /// Connection throws inside its try block and comes back as -1 with the exception message.
        /// </summary>
        private ConnectionInfo c_oDataConnection;
        /// <summary>
        /// True only while Update is running its internal Read, telling Read not to clear the
        /// properties the caller has already assigned.
        /// </summary>
        private bool c_bIsUpdate = false;
        /// <summary>
        /// Set once by Dispose(bool) so that repeated Dispose calls do nothing more.
        /// </summary>
        private bool disposedValue;

        /// <summary>
        /// Iinitializes the class.
        /// </summary>
        /// <param name="oDataConnection">ConnectionInfo</param>
        /// <returns>Integer</returns>
        public int Connection(ref ConnectionInfo oDataConnection)
        {
            // Assign the db connection to the private instance
            this.c_oDataConnection = oDataConnection;
            // Returns 0 in every case; the reference is kept, so later changes to the caller's
            // ConnectionInfo object are seen by this instance.
            return 0;
        }

        /// <summary>
        /// Creates a new image theme record.
        /// </summary>
        /// <param name="sName">String</param>
        /// <param name="bInTransaction">Boolean</param>
        /// <param name="sRtnErrMsg">String</param>
        /// <returns>Int</returns>
        public int Insert(string sName, Boolean bInTransaction, ref string sRtnErrMsg)
        {
            // Stays 0 unless a step fails; each failing step returns at once with its own code, so
            // later steps never run.
            int iRtnValue = 0;

            try
            {
                // A null, empty or whitespace-only name stops the call before any SQL is built,
                // and this message carries no method prefix.
                if (string.IsNullOrWhiteSpace(sName))
                {
                    sRtnErrMsg = "Name cannot be blank";
                    return -1;
                }

                // Get the Insert SQL
                using (SqlCommand oSqlCommand = new SqlCommand())
                {
                    oSqlCommand.CommandText = GetInsertSQL();
                    SqlParameterCollection oParamColl = oSqlCommand.Parameters;

                    // Only Name is taken from the arguments; IsEnabled is whatever the caller set
                    // on the instance beforehand, and null is written as 0 by
                    // AssignFieldProperties.
                    base.Name = sName;

                    // Apply rules to check for insert errors
                    iRtnValue = CheckRules(bInTransaction, ref sRtnErrMsg);
                    if (iRtnValue != 0)
                    {
                        // The prefix is added at each failure point so the caller can tell which
                        // method and step produced the message.
                        sRtnErrMsg = "Wsimagetheme: Insert: " + sRtnErrMsg;
                        return iRtnValue;
                    }

                    // Set the dataset parameters
                    iRtnValue = AssignFieldProperties(oParamColl, ref sRtnErrMsg);
                    if (iRtnValue != 0)
                    {
                        sRtnErrMsg = "Wsimagetheme: Insert: " + sRtnErrMsg;
                        return iRtnValue;
                    }

                    // Run the SQL
                    iRtnValue = c_oDataConnection.SqlProcessor.ProcessSQL(
                        oSqlCommand,
                        bInTransaction,
                        ref sRtnErrMsg);
                    // A non-zero result from ProcessSQL, such as a failed insert of an existing
                    // name, is passed back unchanged with the prefixed message.
                    if (iRtnValue != 0)
                    {
                        sRtnErrMsg = "Wsimagetheme: Insert: " + sRtnErrMsg;
                        return iRtnValue;
                    }
                }
            }
            catch (Exception ex)
            {
                // Catches failures from any step, including a null c_oDataConnection, and reports
                // them as -1.
                sRtnErrMsg = "Wsimagetheme: Insert: " + ex.Message;
                iRtnValue = -1;
            }

            return iRtnValue;
        }

        /// <summary>
        /// Read an image theme by name.
        /// </summary>
        /// <param name="sName">String</param>
        /// <param name="bInTransaction">Boolean</param>
        /// <param name="bRtnRecordFound">Boolean</param>
        /// <param name="oRtnDataRow">DataRow</param>
        /// <param name="sRtnErrMsg">String</param>
        /// <returns>Int</returns>
        public int Read(
            string sName,
            bool bInTransaction,
            ref bool bRtnRecordFound,
            ref DataRow oRtnDataRow,
            ref string sRtnErrMsg)
        {
            // On success with no matching row, the result is still 0; the caller must check
            // bRtnRecordFound.
            int iRtnValue = 0;

            try
            {
                if (string.IsNullOrWhiteSpace(sName))
                {
                    sRtnErrMsg = "Name cannot be blank";
                    return -1;
                }

                // Outside Update both properties are cleared so AssignClassProperties fills them
                // entirely from the row; during Update they are kept so caller-assigned values
                // win.
                if (!c_bIsUpdate)
                {
                    // Clear submitted values to ensure that everything will be re-read from the database
                    ResetVariables();
                }

                using (SqlCommand oSqlCommand = new SqlCommand())
                {
                    oSqlCommand.CommandText = GetReadSQL();
                    // The name is sent as a VarChar(50) parameter, matching the @Name parameter
                    // built for insert, update and delete.
                    oSqlCommand.Parameters.Add("@Name", SqlDbType.VarChar, 50).Value = sName;

                    iRtnValue = c_oDataConnection.SqlProcessor.ReturnSingleRow(
                        oSqlCommand,
                        bInTransaction,
                        ref oRtnDataRow,
                        ref bRtnRecordFound,
                        ref sRtnErrMsg);
                    if (iRtnValue != 0)
                    {
                        sRtnErrMsg = "Wsimagetheme: Read: " + sRtnErrMsg;
                        return iRtnValue;
                    }

                    // Properties are copied only when a row came back; otherwise they stay as
                    // reset (null) or as the caller set them during Update.
                    if (bRtnRecordFound)
                    {
                        iRtnValue = AssignClassProperties(oRtnDataRow, ref sRtnErrMsg);
                        if (iRtnValue != 0)
                        {
                            sRtnErrMsg = "Wsimagetheme: Read: " + sRtnErrMsg;
                            return iRtnValue;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                sRtnErrMsg = "Wsimagetheme: Read: " + ex.Message;
                iRtnValue = -1;
            }

            return iRtnValue;
        }

        /// <summary>
        /// Updates an image theme.
        /// </summary>
        /// <param name="sName">String</param>
        /// <param name="bInTransaction">Boolean</param>
        /// <param name="sRtnErrMsg">String</param>
        /// <returns>Int</returns>
        public int Update(
            string sName,
            bool bInTransaction,
            ref string sRtnErrMsg)
        {
            // Returns 0 both when the row is updated and when no row with that name exists, since
            // a missing row ends the method without an error.
            int iRtnValue = 0;
            SqlParameterCollection oParamColl;
            Boolean bRecFound = false;
            DataRow oDataRow = null;

            try
            {
                if (string.IsNullOrWhiteSpace(sName))
                {
                    sRtnErrMsg = "Name cannot be blank";
                    return -1;
                }

                // User for pass-through that a Read() is being performed for the update
                this.c_bIsUpdate = true;
                // Name is assigned before Read so that AssignClassProperties, seeing a non-null
                // Name, keeps it rather than taking the stored value.
                base.Name = sName;

                // Example: the caller sets IsEnabled = true and calls Update("Dark"); the stored
                // row has IsEnabled 0, but because the property is not null it stays true, and the
                // UPDATE writes 1. Had the caller left IsEnabled null, the stored 0 would be read
                // in and written back unchanged.
                iRtnValue = Read(
                    sName,
                    bInTransaction,
                    ref bRecFound,
                    ref oDataRow,
                    ref sRtnErrMsg);
                if (iRtnValue != 0)
                {
                    sRtnErrMsg = "Wsimagetheme: Update: " + sRtnErrMsg;
                    return iRtnValue;
                }

                // Proceed only if the theme row is found
                if (!bRecFound)
                {
                    // No row matched, so nothing is written and iRtnValue is still 0 from the
                    // successful Read.
                    return iRtnValue;
                }

                // Get the Update SQL
                using (SqlCommand oSqlCommand = new SqlCommand())
                {
                    // Only IsEnabled is changed; @Name comes from base.Name, which was set to sName above.
                    // A theme cannot be renamed through this method.
                    oSqlCommand.CommandText = GetUpdateSQL();
                    oParamColl = oSqlCommand.Parameters;

                    // Apply rules to check for update errors
                    iRtnValue = CheckRules(bInTransaction, ref sRtnErrMsg);
                    // CheckRules returns 0 in every case, so this branch is not reached as the
                    // code stands.
                    if (iRtnValue != 0)
                    {
                        sRtnErrMsg = "Wsimagetheme: Update: " + sRtnErrMsg;
                        return iRtnValue;
                    }

                    // Set the parameters
                    iRtnValue = AssignFieldProperties(oParamColl, ref sRtnErrMsg);
                    if (iRtnValue != 0)
                    {
                        sRtnErrMsg = "Wsimagetheme: Update: " + sRtnErrMsg;
                        return iRtnValue;
                    }

                    // Run the SQL
                    iRtnValue = c_oDataConnection.SqlProcessor.ProcessSQL(
                        oSqlCommand,
                        bInTransaction,
                        ref sRtnErrMsg);
                    if (iRtnValue != 0)
                    {
                        sRtnErrMsg = "Wsimagetheme: Update: " + sRtnErrMsg;
                        return iRtnValue;
                    }
                }
            }
            catch (Exception ex)
            {
                sRtnErrMsg = "Wsimagetheme: Update: " + ex.Message;
                iRtnValue = -1;
            }
            finally
            {
                // Runs on every exit path, including early returns and caught exceptions, so a
                // later plain Read on the same instance resets its properties again.
                this.c_bIsUpdate = false;
            }

            return iRtnValue;
        }

        /// <summary>
        /// Deletes the db row for the provided name.
        /// </summary>
        /// <param name="sName">String</param>
        /// <param name="bInTransaction">Boolean</param>
        /// <param name="sRtnErrMsg">String</param>
        /// <returns>Integer</returns>
        public int Delete(
            string sName, 
            bool bInTransaction, 
            ref string sRtnErrMsg)
        {
            // Deletes by name without reading the row first and without CheckRules; whether a
            // missing row counts as an error is left to ProcessSQL.
            int iRtnValue = 0;

            try
            {
                if (string.IsNullOrWhiteSpace(sName))
                {
                    sRtnErrMsg = "Name cannot be blank";
                    return -1;
                }

                using (SqlCommand oSqlCommand = new SqlCommand())
                {
                    oSqlCommand.CommandText = GetDeleteSQL();
                    // The parameter is added directly here instead of through
                    // AssignFieldProperties, because the DELETE needs only @Name.
                    oSqlCommand.Parameters.Add("@Name", SqlDbType.VarChar, 50).Value = sName;

                    iRtnValue = c_oDataConnection.SqlProcessor.ProcessSQL(
                        oSqlCommand,
                        bInTransaction,
                        ref sRtnErrMsg);
                    if (iRtnValue != 0)
                    {
                        sRtnErrMsg = "Wsimagetheme: Delete: " + sRtnErrMsg;
                        return iRtnValue;
                    }
                }
            }
            catch (Exception ex)
            {
                sRtnErrMsg = "Wsimagetheme: Delete: " + ex.Message;
                iRtnValue = -1;
            }

            return iRtnValue;
        }

        /// <summary>
        /// Reads all themes
        /// </summary>
        /// <param name="oWsImageThemeList">List(WsImageTheme)</param>
        /// <param name="sRtnErrMsg">String</param>
        /// <returns>Integer</returns>
        public int ReadAllThemes(ref List<Fenbenex.ImageCommon.WsImageTheme> oWsImageThemeList, ref string sRtnErrMsg)
        {
            // Unlike the other data methods, this one takes no bInTransaction argument and adds no
            // class-name prefix to its messages.
            int iRtnValue = 0;
            // The list is replaced before the try block, so the caller always receives a non-null
            // list, empty when no rows are found or a step fails.
            oWsImageThemeList = new List<Fenbenex.ImageCommon.WsImageTheme>();
            DataTable dtImageTheme = null;
            Boolean bRecFound = false;

            try
            {
                using (SqlCommand oSqlCommand = new SqlCommand())
                {
                    oSqlCommand.CommandText = GetReadAllSQL();

                    // Transaction use is taken from the connection's SqlTransactionInUse instead
                    // of from the caller.
                    iRtnValue = c_oDataConnection.SqlProcessor.ReturnValues(
                        oSqlCommand,
                        c_oDataConnection.SqlTransactionInUse(),
                        ref dtImageTheme,
                        ref bRecFound,
                        ref sRtnErrMsg);

                    if (iRtnValue != 0)
                    {
                        // A failure from ReturnValues is returned with the processor's message as
                        // is, with no prefix added.
                        return iRtnValue;
                    }

                    // All three checks must pass before conversion; an empty or missing table
                    // leaves the empty list created above.
                    if (bRecFound && (dtImageTheme != null) && (dtImageTheme.Rows.Count > 0))
                    {
                        // Each row of the table becomes one WsImageTheme in the list through
                        // DatatableExtensions.ToObjectList.
                        oWsImageThemeList = DatatableExtensions.ToObjectList<Fenbenex.ImageCommon.WsImageTheme>(dtImageTheme);
                    }
                }
            }
            catch (Exception ex)
            {
                iRtnValue = -1;
                sRtnErrMsg = "ReadAllThemes: " + ex.Message;
            }

            return iRtnValue;
        }

        /// <summary>
        /// Resets the class variables.
        /// </summary>
        public void ResetVariables()
        {
            // Setting both properties to null marks them as unset, which is what makes
            // AssignClassProperties load them from the next row read.
            base.Name = null;
            base.IsEnabled = null;
        }

        #region Private Methods

        /// <summary>
        /// Assigns class variables to the parameter collection.
        /// </summary>
        /// <param name="oParamColl">SqlParameterCollection</param>
        /// <param name="sRtnErrMsg">String</param>
        /// <returns>Integer</returns>
        private int AssignFieldProperties(
            SqlParameterCollection oParamColl,
            ref string sRtnErrMsg)
        {
            int iRtnValue = 0;

            try
            {
                // Clearing first keeps parameters from building up if the same collection is
                // filled again.
                oParamColl.Clear();

                oParamColl.Add("@Name", SqlDbType.VarChar, 50).Value = base.Name;
                oParamColl.Add("@IsEnabled", SqlDbType.Bit, 1);
                // A null IsEnabled is sent as 0, so an unset flag is stored as disabled rather
                // than as NULL.
                if (base.IsEnabled != null)
                {
                    oParamColl["@IsEnabled"].Value = base.IsEnabled;
                }
                else
                {
                    oParamColl["@IsEnabled"].Value = 0;
                }
            }
            catch (Exception ex)
            {
                sRtnErrMsg = "AssignFieldProperties: " + ex.Message;
                iRtnValue = -1;
            }

            return iRtnValue;
        }

        /// <summary>
        /// Assigns class variables from the datarow.
        /// </summary>
        /// <param name="drDataRow">DataRow</param>
        /// <param name="sRtnErrMsg">String</param>
        /// <returns>Integer</returns>
        private int AssignClassProperties(
            DataRow drDataRow,
            ref string sRtnErrMsg)
        {
            int iRtnValue = 0;

            try
            {
                // Each property is filled only when null, so values already on the instance, such
                // as those set before Update, are not overwritten.
                if (base.Name == null)
                {
                    base.Name = drDataRow["Name"].ToString();
                }

                if (base.IsEnabled == null)
                {
                    // A NULL column is read as false, the same default AssignFieldProperties uses
                    // when writing a null flag.
                    if (Convert.IsDBNull(drDataRow["IsEnabled"]))
                    {
                        base.IsEnabled = false;
                    }
                    else
                    {
                        base.IsEnabled = Convert.ToBoolean(drDataRow["IsEnabled"]);
                    }
                }
            }
            catch (Exception ex)
            {
                sRtnErrMsg = "AssignClassProperties: " + ex.Message;
                iRtnValue = -1;
            }

            return iRtnValue;
        }

        /// <summary>
        /// Required data SET rules defined for this class.
        /// </summary>
        /// <param name="bInTransaction">Boolean</param>
        /// <param name="sRtnErrMsg">String</param>
        /// <returns>Integer</returns>
        private int CheckRules(
            Boolean bInTransaction,
            ref string sRtnErrMsg)
        {
            // Holds no rules and returns 0 for every input, so Insert and Update always continue
            // past their rule checks.
            return 0;
        }

        #endregion

        #region SQL String Methods

        /// <summary>
        /// Provides the insert string SQL.
        /// </summary>
        /// <returns>String</returns>
        private string GetInsertSQL()
        {
            // Column list and parameter names must match the @Name and @IsEnabled parameters that
            // AssignFieldProperties adds.
            StringBuilder sbSql = new StringBuilder();

            sbSql.AppendLine("INSERT INTO wsimagetheme ");
            sbSql.AppendLine("( ");
            sbSql.AppendLine("    Name ");
            sbSql.AppendLine("   ,IsEnabled ");
            sbSql.AppendLine(") ");
            sbSql.AppendLine("VALUES  ");
            sbSql.AppendLine("( ");
            sbSql.AppendLine("    @Name ");
            sbSql.AppendLine("   ,@IsEnabled ");
            sbSql.AppendLine(") ");

            return sbSql.ToString();
        }

        /// <summary>
        /// Provides the read string SQL.
        /// </summary>
        /// <returns>String</returns>
        private string GetReadSQL()
        {
            StringBuilder sbSql = new StringBuilder();

            sbSql.AppendLine("SELECT  Name ");
            sbSql.AppendLine("   ,IsEnabled ");
            sbSql.AppendLine("FROM    wsimagetheme ");
            // Matches on Name alone, so ReturnSingleRow is expected to get at most one row per
            // theme name.
            sbSql.AppendLine("WHERE   Name = @Name ");

            return sbSql.ToString();
        }

        private string GetReadAllSQL()
        {
            StringBuilder sbSql = new StringBuilder();

            sbSql.AppendLine("SELECT  Name ");
            sbSql.AppendLine("   ,IsEnabled ");
            // No WHERE or ORDER BY, so every theme row is returned in whatever order the database
            // produces.
            sbSql.AppendLine("FROM    wsimagetheme ");

            return sbSql.ToString();
        }

        /// <summary>
        /// Provides the update string SQL.
        /// </summary>
        /// <returns>String</returns>
        private string GetUpdateSQL()
        {
            StringBuilder sbSql = new StringBuilder();

            sbSql.AppendLine("UPDATE wsimagetheme ");
            // Only IsEnabled is changed; the WHERE clause uses @Name, the same value as the row
            // being updated, so the name itself never changes.
            sbSql.AppendLine("SET    IsEnabled = @IsEnabled ");
            sbSql.AppendLine("WHERE   Name = @Name ");

            return sbSql.ToString();
        }

        /// <summary>
        /// Provides the delete string SQL.
        /// </summary>
        /// <returns>String</returns>
        private string GetDeleteSQL()
        {
            StringBuilder sbSql = new StringBuilder();

            sbSql.AppendLine("Delete FROM wsimagetheme ");
            // Removes every row whose Name equals @Name.
            sbSql.AppendLine("WHERE   Name = @Name ");

            return sbSql.ToString();
        }

        #endregion

        #region IDisposable Methods

        protected virtual void Dispose(bool disposing)
        {
            if (!disposedValue)
            {
                // Only records that disposal happened; it frees nothing and does not touch
                // c_oDataConnection.
                disposedValue = true;
            }
        }

        public void Dispose()
        {
            // Calls the overload with true and does not call GC.SuppressFinalize.
            Dispose(true);
        }

        #endregion
    }
}
