/*
 * Stores and queries links between an image id and a tag name in the WsImageTagLink table.
 * Connection must be called first, because every database method goes through the stored
 * ConnectionInfo and its SqlProcessor. Insert and Read fill the inherited ImageId and TagName
 * properties, and AssignFieldProperties later turns those properties into SQL parameters.
 * UpdateImageTags chains the pieces: it deletes the links left out of the new list, reads back
 * what remains through GetTagsByImage, then calls Insert for each missing tag. Every method
 * returns 0 on success or a nonzero code, with the message prefixed by class and method name and
 * exceptions turned into -1.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Text;
using Fenbenex.AllSystem;
using Fenbenex.ImageCommon;

namespace Fenbenex.ImageCore
{

    /// <summary>
    /// Only the two inherited properties ImageId and TagName are read or written here, and ImageId
    /// takes null, so null marks a property that has not been loaded yet.
    /// </summary>
    public class WsImageTagLink : ImageCommon.WsImageTagLink, IDisposable
    {
        #region LocalVariables
        /// <summary>
        /// Set by Connection and null until then; a database call made before it is set throws, and
        /// the surrounding catch turns that into -1 with the exception message.
        /// </summary>
        private ConnectionInfo c_oDataConnection;
        private DateTimeFunctions c_oDateTimeFunc = new DateTimeFunctions();
        /// <summary>
        /// When true, Read keeps the current ImageId and TagName instead of clearing them, and
        /// AssignClassProperties then fills only the properties that are still null.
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
            int iRetVal = 0;
            // Stores the reference the caller passed; the ref variable is not reassigned, and the
            // method always returns 0.
            c_oDataConnection = oDataConnection;
            return iRetVal;
        } // Connection

        /// <summary>
        /// inserts the object props into the database
        /// </summary>
        /// <param name="iImageId">image id of the image</param>
        /// <param name="sTagName">tag name</param>
        /// <param name="bInTransaction">is this a transaction</param>
        /// <param name="sRtnErrMsg">error message to return</param>
        /// <returns>0 or error code</returns>
        public int Insert(int iImageId, string sTagName, bool bInTransaction, ref string sRtnErrMsg)
        {
            int iRetVal = 0;
            string sSQL = string.Empty;
            SqlParameterCollection objParams;
            try
            {
                // Only the tag name is checked here; any integer, including 0 or a negative value,
                // is accepted as the image id.
                if (string.IsNullOrWhiteSpace(sTagName))
                {
                    sRtnErrMsg = "TagName cannot be blank";
                    return -1;
                }

                using (SqlCommand objSQLCmd = new SqlCommand())
                {
                    bool bValid = false;
                    // Looks up the exact (ImageId, TagName) pair first so the same link is not
                    // inserted twice.
                    objSQLCmd.CommandText = "select ImageId, TagName from wsImageTagLink Where ImageId = @ImageId and TagName = @TagName";
                    objSQLCmd.Parameters.AddWithValue("@ImageId", iImageId);
                    objSQLCmd.Parameters.AddWithValue("@TagName", sTagName);

                    // Runs the lookup under the connection's current transaction state rather than
                    // bInTransaction; bValid comes back from Validate and is read as "the pair
                    // already exists".
                    iRetVal = c_oDataConnection.SqlProcessor.Validate(objSQLCmd, c_oDataConnection.SqlTransactionInUse(), ref bValid, ref sRtnErrMsg);
                    if (iRetVal != 0)
                    {
                        sRtnErrMsg = "WsImageTagLink: Insert: " + sRtnErrMsg;
                        return iRetVal;
                    }
                    // Returns 0 without inserting, so the caller gets the same result whether the
                    // link was added or was already there.
                    if (bValid)
                    {
                        //tag is already inserted
                        return 0;
                    }
                }
                using (SqlCommand objSQLCmd = new SqlCommand())
                {
                    objSQLCmd.CommandText = GetInsertSQL();
                    objParams = objSQLCmd.Parameters;
                    // assign the new key
                    ImageId = iImageId;
                    TagName = sTagName;

                    iRetVal = CheckRules(bInTransaction, ref sRtnErrMsg);
                    if (iRetVal != 0)
                    {
                        sRtnErrMsg = "WsImageTagLink: Insert: " + sRtnErrMsg;
                        return iRetVal;
                    }

                    // assign the fields
                    iRetVal = AssignFieldProperties(objParams, ref sRtnErrMsg);
                    if (iRetVal != 0)
                    {
                        sRtnErrMsg = "WsImageTagLink: Insert: " + sRtnErrMsg;
                        return iRetVal;
                    } // if ...

                    // Runs the INSERT with the caller's bInTransaction flag, unlike the existence
                    // check above.
                    iRetVal = c_oDataConnection.SqlProcessor.ProcessSQL(objSQLCmd, bInTransaction, ref sRtnErrMsg);
                    if (iRetVal != 0)
                    {
                        sRtnErrMsg = "WsImageTagLink: Insert: " + sRtnErrMsg;
                        return iRetVal;
                    }
                } // using
            }
            catch (Exception ex)
            {
                sRtnErrMsg = "WsImageTagLink: Insert: " + ex.Message;
                iRetVal = -1;
            }
            return iRetVal;
        } // Insert

        /// <summary>
        /// reads the record with the (iImageId, sTagName) key and returns
        /// the DataRow and a record found flag
        /// </summary>
        /// <param name="iImageId">image id of the image</param>
        /// <param name="sTagName">tag name</param>
        /// <param name="bInTransaction">is this a transaction</param>
        /// <param name="bRtnRecordFound">return record found flag</param>
        /// <param name="oRtnDataRow">returned data row</param>
        /// <param name="sRtnErrMsg">error message to return</param>
        /// <returns></returns>
        public int Read(int iImageId, string sTagName, bool bInTransaction, ref bool bRtnRecordFound,
                        ref DataRow oRtnDataRow, ref string sRtnErrMsg)
        {
            int iRetVal = 0;

            try
            {
                // The check comes before ResetVariables, so a blank tag name leaves the current
                // properties untouched.
                if (string.IsNullOrWhiteSpace(sTagName))
                {
                    sRtnErrMsg = "TagName cannot be blank";
                    return -1;
                }
                if (!c_bIsUpdate)
                {
                    // Clearing both properties to null lets AssignClassProperties reload them from
                    // the row that is found; if no row is found they stay null.
                    ResetVariables();
                }

                using (SqlCommand objSQLCmd = new SqlCommand())
                {
                    objSQLCmd.CommandText = GetReadSQL();
                    SqlParameterCollection objParameters = objSQLCmd.Parameters;
                    // AddWithValue infers the SQL types from the C# values, an int for the id and
                    // a string for the tag.
                    objParameters.AddWithValue("@ImageId", iImageId);
                    objParameters.AddWithValue("@TagName", sTagName);

                    iRetVal = c_oDataConnection.SqlProcessor.ReturnSingleRow(objSQLCmd, bInTransaction,
                                               ref oRtnDataRow, ref bRtnRecordFound, ref sRtnErrMsg);
                    if (iRetVal != 0)
                    {
                        sRtnErrMsg = "WsImageTagLink: Read: " + sRtnErrMsg;
                        return iRetVal;
                    }

                    // set the class properties on a successful read
                    if (bRtnRecordFound)
                    {
                        // Runs only when a row came back; otherwise oRtnDataRow is whatever
                        // ReturnSingleRow left and the properties stay as reset.
                        iRetVal = AssignClassProperties(oRtnDataRow, ref sRtnErrMsg);
                        if (iRetVal != 0)
                        {
                            sRtnErrMsg = "WsImageTagLink: Read: " + sRtnErrMsg;
                            return iRetVal;
                        }
                    }
                } // ... using
            }
            catch (Exception ex)
            {
                sRtnErrMsg = "WsImageTagLink: Read: " + ex.Message;
                iRetVal = -1;
            }

            return iRetVal;
        } // Read

        /// <summary>
        /// deletes the tags using the imageid
        /// </summary>
        /// <param name="iImageId">delete key</param>
        /// <param name="bInTransaction">is this a transaction</param>
        /// <param name="sRtnErrMsg">error message to return</param>
        /// <returns>0 or error code</returns>
        public int DeleteTagsForImage(int iImageId, bool bInTransaction, ref string sRtnErrMsg)
        {
            int iRetVal = 0;

            try
            {
                using (SqlCommand objSQLCmd = new SqlCommand())
                {
                    // Removes every link for the image, whatever its tag name; if no rows match,
                    // ProcessSQL is still the only source of the return code.
                    objSQLCmd.CommandText = "Delete from wsImageTagLink where ImageId = @ImageId";
                    objSQLCmd.Parameters.AddWithValue("@ImageId", iImageId);

                    // Uses the connection's current transaction state, so the bInTransaction
                    // argument does not change how this statement runs.
                    iRetVal = c_oDataConnection.SqlProcessor.ProcessSQL(objSQLCmd, c_oDataConnection.SqlTransactionInUse(), ref sRtnErrMsg);
                    if (iRetVal != 0)
                    {
                        sRtnErrMsg = "WsImageTagLink: DeleteTagsForImage: " + sRtnErrMsg;
                        return iRetVal;
                    }
                } // using
            }
            catch (Exception ex)
            {
                sRtnErrMsg = "WsImageTagLink: DeleteTagsForImage: " + ex.Message;
                iRetVal = -1;
            }
            return iRetVal;
        } // DeleteTagsForImage
        /// <summary>
        /// updates the tags using the imageid
        /// </summary>
        /// <param name="iImageId"></param>
        /// <param name="oTagList"></param>
        /// <param name="sRtnErrMsg"></param>
        /// <returns></returns>
        public int UpdateImageTags(int iImageId, List<string> oTagList, ref string sRtnErrMsg)
        {
            int iRetVal = 0;

            try
            {
                // A null or empty list means the image should end up with no tags, so all of its
                // links are deleted and the result of that delete is returned.
                if (oTagList == null || oTagList.Count == 0)
                    return DeleteTagsForImage(iImageId, c_oDataConnection.SqlTransactionInUse(), ref sRtnErrMsg);

                StringBuilder sbTagsList = new StringBuilder();

                // Builds one placeholder per tag; for three tags this gives "@Tag0,@Tag1,@Tag2,"
                // and the trailing comma is trimmed when the SQL is built below.
                for (int iTagIndex = 0; iTagIndex < oTagList.Count; iTagIndex++)
                {
                    sbTagsList.Append("@Tag" + iTagIndex + ",");
                }
                
                using (SqlCommand objSQLCmd = new SqlCommand())
                {
                    // Trimming the last character is only valid because the list is known to be
                    // non-empty at this point.
                    objSQLCmd.CommandText = GetRemoveImageTagsSQL(sbTagsList.ToString().Remove(sbTagsList.Length-1,1));
                    objSQLCmd.Parameters.AddWithValue("@ImageId", iImageId);
                    for (int iTagIndex = 0; iTagIndex < oTagList.Count; iTagIndex++)
                    {
                        // Indexes here must match the placeholders built above; a null entry is
                        // bound as an empty string so no NULL lands in the NOT IN list, since in
                        // SQL that would make the condition never true and nothing would be
                        // deleted.
                        objSQLCmd.Parameters.AddWithValue("@Tag" + iTagIndex, oTagList[iTagIndex] ?? string.Empty);
                    }
                    // Deletes the image's links whose names are not in the list; for example, with
                    // stored tags a, b, c and a new list b, d, links a and c are removed.
                    iRetVal = c_oDataConnection.SqlProcessor.ProcessSQL(objSQLCmd, c_oDataConnection.SqlTransactionInUse(), ref sRtnErrMsg);
                    if (iRetVal != 0)
                    {
                        sRtnErrMsg = "WsImageTagLink: UpdateImageTags: " + sRtnErrMsg;
                        return iRetVal;
                    }
                } // using

                DataTable dtTagNames = null;
                // Reads back the tags that survived the delete; in the example above only b
                // remains.
                iRetVal = GetTagsByImage(iImageId, ref dtTagNames, ref sRtnErrMsg);
                if (iRetVal != 0)
                {
                    sRtnErrMsg = "WsImageTagLink: UpdateImageTags: " + sRtnErrMsg;
                    return iRetVal;
                }
                List<string> lstTagsSaved = null;
                if(dtTagNames != null && dtTagNames.Rows.Count > 0)
                {
                    // Flattens the TagName column into a list; it stays null when the image has no
                    // remaining links.
                    lstTagsSaved = dtTagNames.AsEnumerable().Select(t => t["TagName"].ToString()).ToList();
                }

                //Insert if not Exists
                foreach (string tag in oTagList)
                {
                    bool bInsert = true;
                    // List.Contains uses exact string equality; a tag it does not match still goes
                    // to Insert, whose own lookup skips the pair if the database finds it.
                    if (lstTagsSaved != null && lstTagsSaved.Contains(tag))
                    {
                        bInsert = false;
                    }
                    if (bInsert)
                    {
                        // In the example only d is inserted; a null or blank entry in the list
                        // makes Insert return -1, which ends the loop with the deletes and earlier
                        // inserts already done and not undone here.
                        iRetVal = Insert(iImageId, tag, c_oDataConnection.SqlTransactionInUse(), ref sRtnErrMsg);
                        if (iRetVal != 0)
                        {
                            sRtnErrMsg = "WsImageTagLink: UpdateImageTags: " + sRtnErrMsg;
                            return iRetVal;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                sRtnErrMsg = "WsImageTagLink: Update: " + ex.Message;
                iRetVal = -1;
            }
            
            return iRetVal;
        } // UpdateImageTags

        /// <summary>
        /// deletes the record based on the key
        /// </summary>
        /// <param name="iImageId">image id of the image</param>
        /// <param name="sTagName">tag name delete key</param>
        /// <param name="bInTransaction">is this a transaction</param>
        /// <param name="sRtnErrMsg">error message to return</param>
        /// <returns>0 or error code</returns>
        public int Delete(int iImageId, string sTagName, bool bInTransaction, ref string sRtnErrMsg)
        {
            int iRetVal = 0;

            try
            {
                // Deletes only the exact (ImageId, TagName) pair; the tag name is not checked for
                // blanks before the call.
                using (SqlCommand objSQLCmd = new SqlCommand())
                {
                    objSQLCmd.CommandText = GetDeleteSQL();
                    objSQLCmd.Parameters.AddWithValue("@ImageId", iImageId);
                    objSQLCmd.Parameters.AddWithValue("@TagName", sTagName);

                    iRetVal = c_oDataConnection.SqlProcessor.ProcessSQL(objSQLCmd, bInTransaction, ref sRtnErrMsg);
                    if (iRetVal != 0)
                    {
                        sRtnErrMsg = "WsImageTagLink: Delete: " + sRtnErrMsg;
                        return iRetVal;
                    }
                } // using
            }
            catch (Exception ex)
            {
                sRtnErrMsg = "WsImageTagLink: Delete: " + ex.Message;
                iRetVal = -1;
            }
            return iRetVal;
        } // Delete

        /// <summary>
        /// gets the tags by image id
        /// </summary>
        /// <param name="iImageId"></param>
        /// <param name="dtTagNames"></param>
        /// <param name="sRtnErrMsg"></param>
        /// <returns></returns>
        public int GetTagsByImage(Int32 iImageId, ref DataTable dtTagNames, ref string sRtnErrMsg)
        {
            int iRetVal = 0;
            bool bRecordFound = false;
            try
            {
                using (SqlCommand objSQLCmd = new SqlCommand())
                {
                    objSQLCmd.CommandText = GetTagsByImageSQL();
                    objSQLCmd.Parameters.AddWithValue("@ImageId", iImageId);
                    // ReturnValues fills dtTagNames, and bRecordFound is not passed back, so
                    // callers check the table for null or zero rows themselves.
                    iRetVal = c_oDataConnection.SqlProcessor.ReturnValues(objSQLCmd, c_oDataConnection.SqlTransactionInUse(), ref dtTagNames, ref bRecordFound, ref sRtnErrMsg);
                    if (iRetVal != 0)
                    {
                        sRtnErrMsg = "WsImageTagLink: GetTagsByImage: " + sRtnErrMsg;
                        return iRetVal;
                    }
                }
            }
            catch (Exception ex)
            {
                sRtnErrMsg = "WsImageTagLink: GetTagsByImageTheme: " + ex.Message;
                iRetVal = -1;
            }
            return iRetVal;
        }//GetTagsByImage

        /// <summary>
        /// gets the tag links of the images with the given theme
        /// </summary>
        /// <param name="sTheme">image theme</param>
        /// <param name="oImageTagLinkByTheme">returned tag links</param>
        /// <param name="sRtnErrMsg">error message to return</param>
        /// <returns>0 or error code</returns>
        public int GetTagsByImageTheme(string sTheme, ref List<ImageCommon.WsImageTagLink> oImageTagLinkByTheme, ref string sRtnErrMsg)
        {
            int iRetVal = 0;
            bool bRecordFound = false;
            DataTable dtTagNames = null;
            // Cleared first, so a blank theme, a failed query or no matching rows all leave the
            // caller with null rather than an empty list.
            oImageTagLinkByTheme = null;
            try
            {
                if (string.IsNullOrWhiteSpace(sTheme))
                {
                    sRtnErrMsg = "Theme cannot be blank";
                    return -1;
                }
                using (SqlCommand objSQLCmd = new SqlCommand())
                {
                    // The query joins to wsImages to filter links by that image's Theme column.
                    objSQLCmd.CommandText = GetReadByImageThemeSQL();
                    objSQLCmd.Parameters.AddWithValue("@Theme", sTheme);

                    iRetVal = c_oDataConnection.SqlProcessor.ReturnValues(objSQLCmd, c_oDataConnection.SqlTransactionInUse(), ref dtTagNames, ref bRecordFound, ref sRtnErrMsg);
                    if (iRetVal != 0)
                    {
                        sRtnErrMsg = "WsImageTagLink: GetTagsByImageTheme: " + sRtnErrMsg;
                        return iRetVal;
                    }
                    if(dtTagNames != null && dtTagNames.Rows.Count > 0)
                    {
                        // Maps each row's ImageId and TagName columns into a list of
                        // ImageCommon.WsImageTagLink objects.
                        oImageTagLinkByTheme = DatatableExtensions.ToObjectList<ImageCommon.WsImageTagLink>(dtTagNames);
                    }
                }
            }
            catch (Exception ex)
            {
                sRtnErrMsg = "WsImageTagLink: GetTagsByImageTheme: " + ex.Message;
                iRetVal = -1;
            }
            return iRetVal;
        }//GetTagsByImageTheme

        /// <summary>
        /// resets the class properties
        /// </summary>
        public void ResetVariables()
        {
            // Null is the "not loaded" marker that AssignClassProperties checks before copying
            // values from a row.
            ImageId = null;

            TagName = null;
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
                // Clearing first means the collection holds exactly @ImageId and @TagName, however
                // many parameters it had before.
                oParamColl.Clear();
                // Takes the value from the ImageId property, which Insert sets just before calling
                // this method.
                oParamColl.Add("@ImageId", SqlDbType.Int, 4).Value = ImageId;

                oParamColl.Add("@TagName", SqlDbType.VarChar, 50).Value = TagName;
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
                if (ImageId == null)
                {
                    // A database NULL image id is stored as 0, not null, so after a read the
                    // property is never null.
                    if (Convert.IsDBNull(drDataRow["ImageId"]))
                        ImageId = 0;
                    else
                        ImageId = Convert.ToInt32(drDataRow["ImageId"]);
                }

                if (TagName == null)
                {
                    // A NULL TagName becomes an empty string, because DBNull.ToString returns an
                    // empty string.
                    TagName = drDataRow["TagName"].ToString();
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
            // Always returns 0, so the calls in Insert never stop a write; it is the place where
            // pre-write checks would return a nonzero code.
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
            // Column order ImageId, TagName matches the parameter names that AssignFieldProperties
            // adds.
            sSQL.AppendLine("INSERT INTO WsImageTagLink ");
            sSQL.AppendLine("( ");
            sSQL.AppendLine("    ImageId ");
            sSQL.AppendLine("   ,TagName ");
            sSQL.AppendLine(") ");
            sSQL.AppendLine("VALUES  ");
            sSQL.AppendLine("( ");
            sSQL.AppendLine("    @ImageId ");
            sSQL.AppendLine("   ,@TagName ");
            sSQL.AppendLine(") ");
            return sSQL.ToString();
        } // GetInsertSQL

        /// <summary>
        /// returns the single record SQL
        /// </summary>
        /// <returns>single record SQL</returns>
        private string GetReadSQL()
        {
            // Matches both key columns, so at most the one link for that pair is expected;
            // ReturnSingleRow hands back a single row.
            System.Text.StringBuilder sSQL = new System.Text.StringBuilder();
            sSQL.AppendLine("SELECT  ImageId ");
            sSQL.AppendLine("   ,TagName ");
            sSQL.AppendLine("FROM    WsImageTagLink ");
            sSQL.AppendLine("WHERE   ImageId = @ImageId ");
            sSQL.AppendLine("AND     TagName = @TagName ");
            return sSQL.ToString();
        } // GetReadSQL

        /// <summary>
        /// returns the update SQL
        /// </summary>
        /// <returns>update SQL</returns>
        private string GetUpdateSQL()
        {
            System.Text.StringBuilder sSQL = new System.Text.StringBuilder();
            sSQL.AppendLine("UPDATE WsImageTagLink ");
            sSQL.AppendLine("SET    ImageId = @ImageId ");
            sSQL.AppendLine("      ,TagName = @TagName ");
            return sSQL.ToString();
        } // GetUpdateSQL

        /// <summary>
        /// returns the delete SQL
        /// </summary>
        /// <returns>delete SQL</returns>
        private string GetDeleteSQL()
        {
            System.Text.StringBuilder sSQL = new System.Text.StringBuilder();
            // The filter uses the same two parameter names that Delete adds.
            sSQL.AppendLine("Delete FROM WsImageTagLink Where ImageId = @ImageId and TagName = @TagName ");
            return sSQL.ToString();
        } // GetDeleteSQL

        /// <summary>
        /// returns the tags by image theme SQL
        /// </summary>
        /// <returns>tags by image theme SQL</returns>
        private string GetReadByImageThemeSQL()
        {
            System.Text.StringBuilder sSQL = new System.Text.StringBuilder();
            sSQL.AppendLine("SELECT  WsImageTagLink.ImageId,  ");
            sSQL.AppendLine("        WsImageTagLink.TagName ");
            sSQL.AppendLine("FROM    WsImageTagLink ");
            // The inner join drops links whose ImageId has no row in wsImages, so those never show
            // up for any theme.
            sSQL.AppendLine("        INNER JOIN wsImages ON wsImages.ImageId = WsImageTagLink.ImageId ");
            sSQL.AppendLine("WHERE wsImages.Theme = @Theme ");
            return sSQL.ToString();
        } // GetReadByImageThemeSQL 

        /// <summary>
        /// returns the tags by image SQL
        /// </summary>
        /// <returns>tags by image SQL</returns>
        private string GetTagsByImageSQL()
        {
            System.Text.StringBuilder sSQL = new System.Text.StringBuilder();
            // Returns only the TagName column, which is what UpdateImageTags reads from each row.
            sSQL.AppendLine("SELECT  TagName ");
            sSQL.AppendLine("FROM    WsImageTagLink ");
            sSQL.AppendLine("WHERE   ImageId = @ImageId");
            return sSQL.ToString();
        } // GetTagsByImageSQL 
        /// <summary>
        /// returns the SQL to remove all non passed tags
        /// </summary>
        /// <returns>SQL to remove tags </returns>
        private string GetRemoveImageTagsSQL(string sTagInClause)
        {
            System.Text.StringBuilder sSQL = new System.Text.StringBuilder();
            sSQL.AppendLine("DELETE ");
            sSQL.AppendLine("FROM    WsImageTagLink ");
            sSQL.AppendLine("WHERE   ImageId = @ImageId");
            // sTagInClause holds only the generated @TagN placeholder names; the tag values
            // themselves go in as command parameters.
            sSQL.AppendLine("AND     TagName NOT IN (" + sTagInClause + ")");
            return sSQL.ToString();
        } // GetRemoveImageTagsSQL 
        #endregion
        #region Infrastructure
        #region IDisposable Support
        private bool disposedValue = false;

        #region DisposeMethods
        /// <summary>
        /// No resources are released here; it only records that disposal happened, and the stored
        /// connection is left to its owner.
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
            // Calls the virtual overload with true; there is no finalizer and no
            // GC.SuppressFinalize call.
            Dispose(true);
        } // Dispose
        #endregion IDisposable Support
        #endregion Infrastructure

    } // WsImageTagLink
} // Fenbenex.ImageCore
