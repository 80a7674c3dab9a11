using System;
using System.Data;
using System.Data.SqlClient;
using System.Text;
using Fenbenex.AllSystem;

namespace Fenbenex.ImageCore
{
    /// <summary>
    /// Data access for images in the wsimages table, keyed by ImageId and Theme. Every database
    /// method reports success as 0; any other value comes with a message in sRtnErrMsg. The density
    /// variants are stored as Base64 text, since the table holds them in CLOB columns.
    /// Connection must be called before any of them.
    /// </summary>
    public class WsImages : Fenbenex.ImageCommon.WsImages, IDisposable
    {
        private ConnectionInfo c_oDataConnection;
        private bool disposedValue;

        /// <summary>
        /// When an image with the same ImageId and Theme already exists, Insert takes the next free
        /// ImageId instead of failing.
        /// </summary>
        public bool AllowNewImageIdIfExists { get; set; }

        /// <summary>
        /// Assigns the connection for the class.
        /// </summary>
        public int Connection(ref ConnectionInfo oDataConnection)
        {
            this.c_oDataConnection = oDataConnection;
            return 0;
        }

        /// <summary>
        /// Creates a new image record from the class properties; iRtnNewImageId is the ImageId
        /// the row was stored under.
        /// </summary>
        public int Insert(int iImageId, string sTheme, bool bInTransaction, ref int iRtnNewImageId, ref string sRtnErrMsg)
        {
            int iRtnValue = 0;
            bool bRecFound = false;
            DataRow oDataRow = null;

            try
            {
                if (string.IsNullOrWhiteSpace(sTheme))
                {
                    sRtnErrMsg = "Theme cannot be blank";
                    return -1;
                }

                using (SqlCommand oSqlCommand = new SqlCommand())
                {
                    oSqlCommand.CommandText = GetReadSQL();
                    oSqlCommand.Parameters.Add("@ImageId", SqlDbType.Int, 4).Value = iImageId;
                    oSqlCommand.Parameters.Add("@Theme", SqlDbType.VarChar, 50).Value = sTheme;
                    iRtnValue = c_oDataConnection.SqlProcessor.ReturnSingleRow(oSqlCommand, bInTransaction, ref oDataRow, ref bRecFound, ref sRtnErrMsg);
                    if (iRtnValue != 0)
                    {
                        sRtnErrMsg = "Wsimages: Insert: " + sRtnErrMsg;
                        return iRtnValue;
                    }
                }

                if (bRecFound)
                {
                    if (!AllowNewImageIdIfExists)
                    {
                        sRtnErrMsg = "Wsimages: Insert: Image " + iImageId + " already exists for theme " + sTheme;
                        return -1;
                    }

                    using (SqlCommand oSqlCommand = new SqlCommand())
                    {
                        oSqlCommand.CommandText = GetNextImageIdSQL();
                        iRtnValue = c_oDataConnection.SqlProcessor.ReturnSingleRow(oSqlCommand, bInTransaction, ref oDataRow, ref bRecFound, ref sRtnErrMsg);
                        if (iRtnValue != 0)
                        {
                            sRtnErrMsg = "Wsimages: Insert: " + sRtnErrMsg;
                            return iRtnValue;
                        }
                        iImageId = Convert.ToInt32(oDataRow[0]);
                    }
                }

                base.ImageId = iImageId;
                base.Theme = sTheme;

                using (SqlCommand oSqlCommand = new SqlCommand())
                {
                    oSqlCommand.CommandText = GetInsertSQL();
                    iRtnValue = AssignFieldProperties(oSqlCommand.Parameters, ref sRtnErrMsg);
                    if (iRtnValue == 0)
                    {
                        iRtnValue = c_oDataConnection.SqlProcessor.ProcessSQL(oSqlCommand, bInTransaction, ref sRtnErrMsg);
                    }
                    if (iRtnValue != 0)
                    {
                        sRtnErrMsg = "Wsimages: Insert: " + sRtnErrMsg;
                        return iRtnValue;
                    }
                }

                iRtnNewImageId = iImageId;
            }
            catch (Exception ex)
            {
                sRtnErrMsg = "Wsimages: Insert: " + ex.Message;
                iRtnValue = -1;
            }

            return iRtnValue;
        }

        /// <summary>
        /// Reads an image by ImageId and Theme into the class properties.
        /// </summary>
        public int Read(int iImageId, string sTheme, bool bInTransaction, ref bool bRtnRecordFound, ref DataRow oRtnDataRow, ref string sRtnErrMsg)
        {
            int iRtnValue = 0;

            try
            {
                ResetVariables();

                using (SqlCommand oSqlCommand = new SqlCommand())
                {
                    oSqlCommand.CommandText = GetReadSQL();
                    oSqlCommand.Parameters.Add("@ImageId", SqlDbType.Int, 4).Value = iImageId;
                    oSqlCommand.Parameters.Add("@Theme", SqlDbType.VarChar, 50).Value = sTheme;

                    iRtnValue = c_oDataConnection.SqlProcessor.ReturnSingleRow(oSqlCommand, bInTransaction, ref oRtnDataRow, ref bRtnRecordFound, ref sRtnErrMsg);
                    if (iRtnValue != 0)
                    {
                        sRtnErrMsg = "Wsimages: Read: " + sRtnErrMsg;
                        return iRtnValue;
                    }

                    if (bRtnRecordFound)
                    {
                        base.ImageId = Convert.ToInt32(oRtnDataRow["ImageId"]);
                        base.Theme = oRtnDataRow["Theme"].ToString();
                        base.Name = oRtnDataRow["Name"].ToString();
                        base.Ext = oRtnDataRow["Ext"].ToString();
                        base.MDPI = FromText(oRtnDataRow["MDPI"]);
                        base.HDPI = FromText(oRtnDataRow["HDPI"]);
                        base.XHDPI = FromText(oRtnDataRow["XHDPI"]);
                        base.XXHDPI = FromText(oRtnDataRow["XXHDPI"]);
                        base.XXXHDPI = FromText(oRtnDataRow["XXXHDPI"]);
                        base.Width = Convert.IsDBNull(oRtnDataRow["Width"]) ? (short?)null : Convert.ToInt16(oRtnDataRow["Width"]);
                        base.Height = Convert.IsDBNull(oRtnDataRow["Height"]) ? (short?)null : Convert.ToInt16(oRtnDataRow["Height"]);
                    }
                }
            }
            catch (Exception ex)
            {
                sRtnErrMsg = "Wsimages: Read: " + ex.Message;
                iRtnValue = -1;
            }

            return iRtnValue;
        }

        /// <summary>
        /// Deletes the image with the given ImageId and Theme.
        /// </summary>
        public int Delete(int iImageId, string sTheme, bool bInTransaction, ref string sRtnErrMsg)
        {
            int iRtnValue = 0;

            try
            {
                using (SqlCommand oSqlCommand = new SqlCommand())
                {
                    oSqlCommand.CommandText = GetDeleteSQL();
                    oSqlCommand.Parameters.Add("@ImageId", SqlDbType.Int, 4).Value = iImageId;
                    oSqlCommand.Parameters.Add("@Theme", SqlDbType.VarChar, 50).Value = sTheme;

                    iRtnValue = c_oDataConnection.SqlProcessor.ProcessSQL(oSqlCommand, bInTransaction, ref sRtnErrMsg);
                    if (iRtnValue != 0)
                    {
                        sRtnErrMsg = "Wsimages: Delete: " + sRtnErrMsg;
                    }
                }
            }
            catch (Exception ex)
            {
                sRtnErrMsg = "Wsimages: Delete: " + ex.Message;
                iRtnValue = -1;
            }

            return iRtnValue;
        }

        /// <summary>
        /// Resets the class variables.
        /// </summary>
        public void ResetVariables()
        {
            base.ImageId = null;
            base.Theme = null;
            base.Name = null;
            base.Ext = null;
            base.MDPI = null;
            base.HDPI = null;
            base.XHDPI = null;
            base.XXHDPI = null;
            base.XXXHDPI = null;
            base.Width = null;
            base.Height = null;
        }

        #region Private Methods

        private int AssignFieldProperties(SqlParameterCollection oParamColl, ref string sRtnErrMsg)
        {
            int iRtnValue = 0;

            try
            {
                oParamColl.Clear();
                oParamColl.Add("@ImageId", SqlDbType.Int, 4).Value = base.ImageId;
                oParamColl.Add("@Theme", SqlDbType.VarChar, 50).Value = base.Theme;
                oParamColl.Add("@Name", SqlDbType.VarChar, 50).Value = (object)base.Name ?? DBNull.Value;
                oParamColl.Add("@Ext", SqlDbType.VarChar, 20).Value = (object)base.Ext ?? DBNull.Value;
                oParamColl.Add("@MDPI", SqlDbType.NText).Value = ToText(base.MDPI);
                oParamColl.Add("@HDPI", SqlDbType.NText).Value = ToText(base.HDPI);
                oParamColl.Add("@XHDPI", SqlDbType.NText).Value = ToText(base.XHDPI);
                oParamColl.Add("@XXHDPI", SqlDbType.NText).Value = ToText(base.XXHDPI);
                oParamColl.Add("@XXXHDPI", SqlDbType.NText).Value = ToText(base.XXXHDPI);
                oParamColl.Add("@Width", SqlDbType.SmallInt).Value = (object)base.Width ?? DBNull.Value;
                oParamColl.Add("@Height", SqlDbType.SmallInt).Value = (object)base.Height ?? DBNull.Value;
            }
            catch (Exception ex)
            {
                sRtnErrMsg = "AssignFieldProperties: " + ex.Message;
                iRtnValue = -1;
            }

            return iRtnValue;
        }

        private static object ToText(byte[] bImage)
        {
            return bImage == null ? (object)DBNull.Value : Convert.ToBase64String(bImage);
        }

        private static byte[] FromText(object oValue)
        {
            return Convert.IsDBNull(oValue) || string.IsNullOrEmpty(oValue.ToString()) ? null : Convert.FromBase64String(oValue.ToString());
        }

        #endregion

        #region SQL String Methods

        private string GetInsertSQL()
        {
            StringBuilder sbSql = new StringBuilder();

            sbSql.AppendLine("INSERT INTO wsimages ");
            sbSql.AppendLine("(ImageId, Theme, Name, Ext, MDPI, HDPI, XHDPI, XXHDPI, XXXHDPI, Width, Height) ");
            sbSql.AppendLine("VALUES ");
            sbSql.AppendLine("(@ImageId, @Theme, @Name, @Ext, @MDPI, @HDPI, @XHDPI, @XXHDPI, @XXXHDPI, @Width, @Height) ");

            return sbSql.ToString();
        }

        private string GetReadSQL()
        {
            StringBuilder sbSql = new StringBuilder();

            sbSql.AppendLine("SELECT  ImageId, Theme, Name, Ext, MDPI, HDPI, XHDPI, XXHDPI, XXXHDPI, Width, Height ");
            sbSql.AppendLine("FROM    wsimages ");
            sbSql.AppendLine("WHERE   ImageId = @ImageId AND Theme = @Theme ");

            return sbSql.ToString();
        }

        private string GetNextImageIdSQL()
        {
            return "SELECT COALESCE(MAX(ImageId), 0) + 1 AS ImageId FROM wsimages ";
        }

        private string GetDeleteSQL()
        {
            StringBuilder sbSql = new StringBuilder();

            sbSql.AppendLine("DELETE FROM wsimages ");
            sbSql.AppendLine("WHERE   ImageId = @ImageId AND Theme = @Theme ");

            return sbSql.ToString();
        }

        #endregion

        #region IDisposable Methods

        protected virtual void Dispose(bool disposing)
        {
            if (!disposedValue)
            {
                disposedValue = true;
            }
        }

        public void Dispose()
        {
            Dispose(true);
        }

        #endregion
    }
}
