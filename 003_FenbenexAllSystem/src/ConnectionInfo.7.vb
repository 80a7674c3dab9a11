' Loads the company-file row whose comp_key_1 is 1 and copies its settings into fields: one
' Boolean per module flag column, the quantity decimal places and a custom-precision switch. Read
' opens its own connection, fills a DataSet and either sets the fields from row 0 or calls
' ResetVariables when no row comes back. Two optional rows from wssettings_sql are folded into the
' same query as computed columns, so one round trip yields every value. Dispose releases nothing
' and only marks the instance disposed.
Imports System.Data.SqlClient
Partial Public Class ConnectionInfo
    Implements IDisposable

    Partial Public Class cCompanyFile
        Implements IDisposable

        ''' <summary>
        ''' Returns 0 on success, including when no row is found, and -1 when any step inside the
        ''' Try throws, with the message in sRtnErrMsg. bRtnRecordsFound is only ever set to True
        ''' here, so on an empty result it keeps whatever value the caller passed in.
        ''' </summary>
        Friend Function Read(ByVal sConnString As String, ByRef bRtnRecordsFound As Boolean, ByRef sRtnErrMsg As String) As Integer
            Dim sSQL As String
            ' Each CASE WHEN EXISTS yields a sentinel when its setting row is absent: -1 for
            ' RoundingDecimalOverride and 0 for UseCustomBinSerialLotPrecision. Those are the
            ' values the checks near the end of the row handling treat as "not set". A present row
            ' with a NULL IntValue comes back as DBNull instead. Two rows with the same
            ' SettingName make the scalar subquery fail, which lands in the Catch.
            sSQL = "Select *, " &
                            " case when exists (select IntValue from wssettings_sql where SettingName='RoundingDecimalOverride') " &
                            "then (select IntValue from wssettings_sql where SettingName='RoundingDecimalOverride')  " &
                            "ELSE -1 END AS DecimalPrecision, " &
                            "case when exists (select IntValue from wssettings_sql where SettingName='UseCustomBinSerialLotPrecision') " &
                            "then (select IntValue from wssettings_sql where SettingName='UseCustomBinSerialLotPrecision')  " &
                            "ELSE 0 END AS UseCustomBinSerialLotPrecision " &
                        " from compfile_sql where comp_key_1 = 1"
            Dim command As New SqlCommand(sSQL)

            Dim data_set As DataSet
            Dim data_adapter As New SqlDataAdapter
            Dim db_connection As Object

            ' The connection is built before the Try, so an exception from the constructor reaches
            ' the caller instead of becoming a -1 return.
            db_connection = New SqlClient.SqlConnection(sConnString)
            Try
                command.Connection = db_connection
                If command.Connection.State <> ConnectionState.Open Then
                    command.Connection.Open()
                End If
                data_adapter.SelectCommand = command
                data_set = New DataSet("Records")
                ' Fill adds one table named after the query result, so Tables(0) holds the company
                ' row when one exists.
                data_adapter.Fill(data_set)

                If data_set.Tables.Count > 0 Then
                    If data_set.Tables(0).Rows.Count > 0 Then
                        bRtnRecordsFound = True
                        ' NULL falls back to 2 decimal places. The value set here can still be
                        ' replaced by the DecimalPrecision override below.
                        g_iDecimalPlacesForQtyTrx = IIf(IsDBNull(data_set.Tables(0).Rows(0)("comp_no_of_dec")), 2, data_set.Tables(0).Rows(0)("comp_no_of_dec"))
                        ' A flag is True only when the trimmed, upper-cased text equals "Y": " y "
                        ' gives True, while "N", "" or NULL give False. IIf evaluates both
                        ' branches, but DBNull.ToString returns an empty string, so the inner test
                        ' does not throw on NULL.
                        c_bUses_sy_fg = IIf(IsDBNull(data_set.Tables(0).Rows(0)("Uses_sy_fg")), False, IIf(data_set.Tables(0).Rows(0)("Uses_sy_fg").ToString.Trim.ToUpper = "Y", True, False))
                        c_bUses_rm_fg = IIf(IsDBNull(data_set.Tables(0).Rows(0)("Uses_rm_fg")), False, IIf(data_set.Tables(0).Rows(0)("Uses_rm_fg").ToString.Trim.ToUpper = "Y", True, False))
                        c_bUses_mv_fg = IIf(IsDBNull(data_set.Tables(0).Rows(0)("Uses_mv_fg")), False, IIf(data_set.Tables(0).Rows(0)("Uses_mv_fg").ToString.Trim.ToUpper = "Y", True, False))
                        c_bUses_bc_fg = IIf(IsDBNull(data_set.Tables(0).Rows(0)("Uses_bc_fg")), False, IIf(data_set.Tables(0).Rows(0)("Uses_bc_fg").ToString.Trim.ToUpper = "Y", True, False))
                        c_bUses_ed_fg = IIf(IsDBNull(data_set.Tables(0).Rows(0)("Uses_ed_fg")), False, IIf(data_set.Tables(0).Rows(0)("Uses_ed_fg").ToString.Trim.ToUpper = "Y", True, False))
                        c_bUses_je_fg = IIf(IsDBNull(data_set.Tables(0).Rows(0)("Uses_je_fg")), False, IIf(data_set.Tables(0).Rows(0)("Uses_je_fg").ToString.Trim.ToUpper = "Y", True, False))
                        c_bUses_pp_fg = IIf(IsDBNull(data_set.Tables(0).Rows(0)("Uses_pp_fg")), False, IIf(data_set.Tables(0).Rows(0)("Uses_pp_fg").ToString.Trim.ToUpper = "Y", True, False))
                        c_bUses_crp_fg = IIf(IsDBNull(data_set.Tables(0).Rows(0)("Uses_crp_fg")), False, IIf(data_set.Tables(0).Rows(0)("Uses_crp_fg").ToString.Trim.ToUpper = "Y", True, False))
                        c_bUses_ms_fg = IIf(IsDBNull(data_set.Tables(0).Rows(0)("Uses_ms_fg")), False, IIf(data_set.Tables(0).Rows(0)("Uses_ms_fg").ToString.Trim.ToUpper = "Y", True, False))
                        c_bUses_mrp_fg = IIf(IsDBNull(data_set.Tables(0).Rows(0)("Uses_mrp_fg")), False, IIf(data_set.Tables(0).Rows(0)("Uses_mrp_fg").ToString.Trim.ToUpper = "Y", True, False))
                        c_bUses_spr_fg = IIf(IsDBNull(data_set.Tables(0).Rows(0)("Uses_spr_fg")), False, IIf(data_set.Tables(0).Rows(0)("Uses_spr_fg").ToString.Trim.ToUpper = "Y", True, False))
                        c_bUses_spc_fg = IIf(IsDBNull(data_set.Tables(0).Rows(0)("Uses_spc_fg")), False, IIf(data_set.Tables(0).Rows(0)("Uses_spc_fg").ToString.Trim.ToUpper = "Y", True, False))
                        c_bUses_lp_fg = IIf(IsDBNull(data_set.Tables(0).Rows(0)("Uses_lp_fg")), False, IIf(data_set.Tables(0).Rows(0)("Uses_lp_fg").ToString.Trim.ToUpper = "Y", True, False))
                        c_bUses_po_fg = IIf(IsDBNull(data_set.Tables(0).Rows(0)("Uses_po_fg")), False, IIf(data_set.Tables(0).Rows(0)("Uses_po_fg").ToString.Trim.ToUpper = "Y", True, False))
                        c_bUses_jc_fg = IIf(IsDBNull(data_set.Tables(0).Rows(0)("Uses_jc_fg")), False, IIf(data_set.Tables(0).Rows(0)("Uses_jc_fg").ToString.Trim.ToUpper = "Y", True, False))
                        c_bUses_sfc_fg = IIf(IsDBNull(data_set.Tables(0).Rows(0)("Uses_sfc_fg")), False, IIf(data_set.Tables(0).Rows(0)("Uses_sfc_fg").ToString.Trim.ToUpper = "Y", True, False))
                        c_bUses_bomp_fg = IIf(IsDBNull(data_set.Tables(0).Rows(0)("Uses_bomp_fg")), False, IIf(data_set.Tables(0).Rows(0)("Uses_bomp_fg").ToString.Trim.ToUpper = "Y", True, False))
                        c_bUses_oe_fg = IIf(IsDBNull(data_set.Tables(0).Rows(0)("Uses_oe_fg")), False, IIf(data_set.Tables(0).Rows(0)("Uses_oe_fg").ToString.Trim.ToUpper = "Y", True, False))
                        c_bUses_im_fg = IIf(IsDBNull(data_set.Tables(0).Rows(0)("Uses_im_fg")), False, IIf(data_set.Tables(0).Rows(0)("Uses_im_fg").ToString.Trim.ToUpper = "Y", True, False))
                        c_bUses_cm_fg = IIf(IsDBNull(data_set.Tables(0).Rows(0)("Uses_cm_fg")), False, IIf(data_set.Tables(0).Rows(0)("Uses_cm_fg").ToString.Trim.ToUpper = "Y", True, False))
                        c_bUses_gl_fg = IIf(IsDBNull(data_set.Tables(0).Rows(0)("Uses_gl_fg")), False, IIf(data_set.Tables(0).Rows(0)("Uses_gl_fg").ToString.Trim.ToUpper = "Y", True, False))
                        c_bUses_ad_fg = IIf(IsDBNull(data_set.Tables(0).Rows(0)("Uses_ad_fg")), False, IIf(data_set.Tables(0).Rows(0)("Uses_ad_fg").ToString.Trim.ToUpper = "Y", True, False))
                        c_bUses_pr_fg = IIf(IsDBNull(data_set.Tables(0).Rows(0)("Uses_pr_fg")), False, IIf(data_set.Tables(0).Rows(0)("Uses_pr_fg").ToString.Trim.ToUpper = "Y", True, False))
                        c_bUses_ap_fg = IIf(IsDBNull(data_set.Tables(0).Rows(0)("Uses_ap_fg")), False, IIf(data_set.Tables(0).Rows(0)("Uses_ap_fg").ToString.Trim.ToUpper = "Y", True, False))
                        c_bUses_ar_fg = IIf(IsDBNull(data_set.Tables(0).Rows(0)("Uses_ar_fg")), False, IIf(data_set.Tables(0).Rows(0)("Uses_ar_fg").ToString.Trim.ToUpper = "Y", True, False))

                        ' Only a negative or NULL override keeps the company value. With
                        ' comp_no_of_dec = 4 and no setting row, DecimalPrecision is -1 and 4
                        ' stays. With an override of 2 the result is 2, and an override of 0 gives
                        ' 0 because zero is not negative.
                        g_iDecimalPlacesForQtyTrx = If(IsDBNull(data_set.Tables(0).Rows(0)("DecimalPrecision")) OrElse CInt(data_set.Tables(0).Rows(0)("DecimalPrecision")) < 0, g_iDecimalPlacesForQtyTrx, CInt(data_set.Tables(0).Rows(0)("DecimalPrecision")))
                        ' Any value of 1 or more gives True. 0, the missing-row sentinel 0,
                        ' negative values and NULL all give False.
                        g_bUseCustomPrecision = CBool(If(IsDBNull(data_set.Tables(0).Rows(0)("UseCustomBinSerialLotPrecision")) OrElse CInt(data_set.Tables(0).Rows(0)("UseCustomBinSerialLotPrecision")) < 1, 0, 1))
                    Else
                        ' No row: only the module flags are cleared. The decimal places and
                        ' custom-precision fields keep their previous values, and the method still
                        ' returns 0.
                        ResetVariables()
                    End If
                Else
                    ResetVariables()
                End If

                Return 0

            Catch ex As Exception
                ' The "Read:" prefix tells callers which routine produced the message.
                sRtnErrMsg = "Read:" + ex.Message
                Return -1
            Finally
                ' Runs on both the success and the error path. It is called late-bound because
                ' db_connection is typed Object.
                db_connection.close()
            End Try
        End Function

        ''' <summary>
        ''' Sets all 25 module flags to False, the same set that Read assigns from the row. It does
        ''' not touch the decimal-place or custom-precision fields. It is Public, so callers can
        ''' also clear the flags without reading.
        ''' </summary>
        Public Sub ResetVariables()
            c_bUses_sy_fg = False
            c_bUses_rm_fg = False
            c_bUses_mv_fg = False
            c_bUses_bc_fg = False
            c_bUses_ed_fg = False
            c_bUses_je_fg = False
            c_bUses_pp_fg = False
            c_bUses_crp_fg = False
            c_bUses_ms_fg = False
            c_bUses_mrp_fg = False
            c_bUses_spr_fg = False
            c_bUses_spc_fg = False
            c_bUses_lp_fg = False
            c_bUses_po_fg = False
            c_bUses_jc_fg = False
            c_bUses_sfc_fg = False
            c_bUses_bomp_fg = False
            c_bUses_oe_fg = False
            c_bUses_im_fg = False
            c_bUses_cm_fg = False
            c_bUses_gl_fg = False
            c_bUses_ad_fg = False
            c_bUses_pr_fg = False
            c_bUses_ap_fg = False
            c_bUses_ar_fg = False
        End Sub

#Region "tables"

#End Region

#Region " IDisposable Support "
        ' IDisposable
        ''' <summary>
        ''' This class holds nothing to release, so this only marks the instance as disposed.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            ' There are no resources to free, so the block is empty. disposedValue is set
            ' unconditionally afterward, which makes repeated calls harmless.
            If Not Me.disposedValue Then
            End If
            Me.disposedValue = True
        End Sub

#Region " IDisposable Support "
        ' Do not change or add Overridable to these methods.
        ' Put cleanup code in Dispose(ByVal disposing As Boolean).
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Runs the disposal logic and then tells the garbage collector that no finalization is
            ' needed for this instance.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

#End Region

    End Class
End Class
