''' <summary>
''' Caches which application modules a company uses, read from one company-file record. Read opens a
''' connection, selects the compfile_sql row whose comp_key_1 is 1, copies comp_no_of_dec into the
''' shared g_iDecimalPlacesForQtyTrx and turns each Uses_*_fg column into a private Boolean. The
''' read-only properties expose those Booleans. If no row comes back, ResetVariables clears every
''' flag. All flags start False, so the properties return False until a Read has loaded a row.
''' </summary>
Public Class cCompanyFile
    Implements IDisposable
    ' CLASS DATA
    Private c_bUses_sy_fg As Boolean = False
    ''' <summary>
    ''' Like c_bUses_sy_fg above, each flag is written only by Read, from the column of the same
    ''' name, and by ResetVariables, which sets it back to False.
    ''' </summary>
    Private c_bUses_rm_fg As Boolean = False
    Private c_bUses_mv_fg As Boolean = False
    Private c_bUses_bc_fg As Boolean = False
    Private c_bUses_ed_fg As Boolean = False
    Private c_bUses_je_fg As Boolean = False
    Private c_bUses_pp_fg As Boolean = False
    Private c_bUses_crp_fg As Boolean = False
    Private c_bUses_ms_fg As Boolean = False
    Private c_bUses_mrp_fg As Boolean = False
    Private c_bUses_spr_fg As Boolean = False
    Private c_bUses_spc_fg As Boolean = False
    Private c_bUses_lp_fg As Boolean = False
    Private c_bUses_po_fg As Boolean = False
    Private c_bUses_jc_fg As Boolean = False
    Private c_bUses_sfc_fg As Boolean = False
    Private c_bUses_bomp_fg As Boolean = False
    Private c_bUses_oe_fg As Boolean = False
    Private c_bUses_im_fg As Boolean = False
    Private c_bUses_cm_fg As Boolean = False
    Private c_bUses_gl_fg As Boolean = False
    Private c_bUses_ad_fg As Boolean = False
    Private c_bUses_pr_fg As Boolean = False
    Private c_bUses_ap_fg As Boolean = False
    Private c_bUses_ar_fg As Boolean = False

    ' CONSTRUCTOR
    Friend Sub New()

    End Sub

#Region "IDisposable Support"
    ''' <summary>
    ''' Set on the first Dispose call so that later calls skip the cleanup branch.
    ''' </summary>
    Private disposedValue As Boolean = False ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Neither the managed branch nor the outer level releases anything, so disposing leaves
        ' the cached flags readable.
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub
    ''' <summary>
    ''' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        ' Tells the garbage collector not to run a finalizer for this object once Dispose has run.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    ' PROPERTIES
    Public ReadOnly Property Uses_ar_fg As Boolean
        Get
            ' Each property returns the cached flag without touching the database, so its value is
            ' whatever the last Read or ResetVariables left.
            Return Me.c_bUses_ar_fg
        End Get
    End Property
    Public ReadOnly Property Uses_ap_fg As Boolean
        Get
            Return Me.c_bUses_ap_fg
        End Get
    End Property
    Public ReadOnly Property Uses_pr_fg As Boolean
        Get
            Return Me.c_bUses_pr_fg
        End Get
    End Property
    Public ReadOnly Property Uses_ad_fg As Boolean
        Get
            Return Me.c_bUses_ad_fg
        End Get
    End Property
    Public ReadOnly Property Uses_gl_fg As Boolean
        Get
            Return Me.c_bUses_gl_fg
        End Get
    End Property
    Public ReadOnly Property Uses_cm_fg As Boolean
        Get
            Return Me.c_bUses_cm_fg
        End Get
    End Property
    Public ReadOnly Property Uses_im_fg As Boolean
        Get
            Return Me.c_bUses_im_fg
        End Get
    End Property
    Public ReadOnly Property Uses_oe_fg As Boolean
        Get
            Return Me.c_bUses_oe_fg
        End Get
    End Property
    Public ReadOnly Property Uses_bomp_fg As Boolean
        Get
            Return Me.c_bUses_bomp_fg
        End Get
    End Property
    Public ReadOnly Property Uses_sfc_fg As Boolean
        Get
            Return Me.c_bUses_sfc_fg
        End Get
    End Property
    Public ReadOnly Property Uses_jc_fg As Boolean
        Get
            Return Me.c_bUses_jc_fg
        End Get
    End Property
    Public ReadOnly Property Uses_po_fg As Boolean
        Get
            Return Me.c_bUses_po_fg
        End Get
    End Property
    Public ReadOnly Property Uses_lp_fg As Boolean
        Get
            Return Me.c_bUses_lp_fg
        End Get
    End Property
    Public ReadOnly Property Uses_spc_fg As Boolean
        Get
            Return Me.c_bUses_spc_fg
        End Get
    End Property
    Public ReadOnly Property Uses_spr_fg As Boolean
        Get
            Return Me.c_bUses_spr_fg
        End Get
    End Property
    Public ReadOnly Property Uses_mrp_fg As Boolean
        Get
            Return Me.c_bUses_mrp_fg
        End Get
    End Property
    Public ReadOnly Property Uses_ms_fg As Boolean
        Get
            Return Me.c_bUses_ms_fg
        End Get
    End Property
    Public ReadOnly Property Uses_crp_fg As Boolean
        Get
            Return Me.c_bUses_crp_fg
        End Get
    End Property
    Public ReadOnly Property Uses_pp_fg As Boolean
        Get
            Return Me.c_bUses_pp_fg
        End Get
    End Property
    Public ReadOnly Property Uses_je_fg As Boolean
        Get
            Return Me.c_bUses_je_fg
        End Get
    End Property
    Public ReadOnly Property Uses_ed_fg As Boolean
        Get
            Return Me.c_bUses_ed_fg
        End Get
    End Property
    Public ReadOnly Property Uses_bc_fg As Boolean
        Get
            Return Me.c_bUses_bc_fg
        End Get
    End Property
    Public ReadOnly Property Uses_mv_fg As Boolean
        Get
            Return Me.c_bUses_mv_fg
        End Get
    End Property
    Public ReadOnly Property Uses_rm_fg As Boolean
        Get
            Return Me.c_bUses_rm_fg
        End Get
    End Property
    Public ReadOnly Property Uses_sy_fg As Boolean
        Get
            Return Me.c_bUses_sy_fg
        End Get
    End Property
    ' PROPERTY METHODS
    Friend Function Read(ByRef sRtnErrMsg As String) As Integer
        ' ---------------------------
        ' Purpose: read a cCompanyFile object.  note that the utility layer
        '          opens the input table
        ' ---------------------------
        Try

        Catch ex As Exception
            ' On an exception the message is prefixed with "Read:" and -1 is returned, the same
            ' error convention as the other Read overload.
            sRtnErrMsg = "Read:" & ex.Message
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Returns 0 when the query runs, whether or not a row is found, and -1 with sRtnErrMsg filled
    ''' when an exception is caught in the Try.
    ''' </summary>
    Public Function Read(ByVal sConnString As String,
                         ByRef bRtnRecordsFound As Boolean,
                         ByRef sRtnErrMsg As String) As Integer
        '------------------
        ' Purpose: READ/select one record in the table
        '------------------
        Dim sSql As String = "Select * from compfile_sql where comp_key_1 = 1"
        Dim oSqlCommand As New SqlClient.SqlCommand(sSql)
        Dim oSqlDataAdapter As New SqlClient.SqlDataAdapter
        ' The connection is built before the Try so that the Finally can close it. An exception
        ' from this constructor, such as one for a malformed connection string, therefore reaches
        ' the caller instead of becoming a -1 return.
        Dim oSqlConnection = New SqlClient.SqlConnection(sConnString)
        Dim oDataSet As DataSet
        Dim oRow As DataRow
        Try
            oSqlCommand.Connection = oSqlConnection
            ' A newly created connection is closed, so it is opened here. Fill would otherwise
            ' open and close it by itself; opening it here keeps it open until the Finally.
            If oSqlCommand.Connection.State <> ConnectionState.Open Then
                oSqlCommand.Connection.Open()
            End If
            oSqlDataAdapter.SelectCommand = oSqlCommand
            oDataSet = New DataSet("Records")
            ' Fill adds one table for the query's result set, which the Tables.Count check below
            ' relies on.
            oSqlDataAdapter.Fill(oDataSet)
            If oDataSet.Tables.Count > 0 Then
                If oDataSet.Tables(0).Rows.Count > 0 Then
                    ' Only the first row is used. Its comp_no_of_dec becomes the shared quantity
                    ' decimal count as a Short, with 2 used when the column is null. That value is
                    ' not reset by ResetVariables, so after a read that finds no row it keeps its
                    ' previous value.
                    oRow = oDataSet.Tables(0).Rows(0)
                    ' QUANTITY decimal places
                    g_iDecimalPlacesForQtyTrx = CType(IIf(IsDBNull(oRow.Item("comp_no_of_dec")),
                                                          2,
                                                          oRow.Item("comp_no_of_dec")), Short)
                    ' Each flag is True only when the column's trimmed, upper-cased text is "Y".
                    ' For example " y " gives True, while "N", "" or null give False. IIf
                    ' evaluates both branches, so ToString also runs on a DBNull value, where it
                    ' yields an empty string and raises no error.
                    c_bUses_sy_fg = IIf(IsDBNull(oRow.Item("Uses_sy_fg")), False, IIf(oRow.Item("Uses_sy_fg").ToString.Trim.ToUpper = "Y", True, False))
                    c_bUses_rm_fg = IIf(IsDBNull(oRow.Item("Uses_rm_fg")), False, IIf(oRow.Item("Uses_rm_fg").ToString.Trim.ToUpper = "Y", True, False))
                    c_bUses_mv_fg = IIf(IsDBNull(oRow.Item("Uses_mv_fg")), False, IIf(oRow.Item("Uses_mv_fg").ToString.Trim.ToUpper = "Y", True, False))
                    c_bUses_bc_fg = IIf(IsDBNull(oRow.Item("Uses_bc_fg")), False, IIf(oRow.Item("Uses_bc_fg").ToString.Trim.ToUpper = "Y", True, False))
                    c_bUses_ed_fg = IIf(IsDBNull(oRow.Item("Uses_ed_fg")), False, IIf(oRow.Item("Uses_ed_fg").ToString.Trim.ToUpper = "Y", True, False))
                    c_bUses_je_fg = IIf(IsDBNull(oRow.Item("Uses_je_fg")), False, IIf(oRow.Item("Uses_je_fg").ToString.Trim.ToUpper = "Y", True, False))
                    c_bUses_pp_fg = IIf(IsDBNull(oRow.Item("Uses_pp_fg")), False, IIf(oRow.Item("Uses_pp_fg").ToString.Trim.ToUpper = "Y", True, False))
                    c_bUses_crp_fg = IIf(IsDBNull(oRow.Item("Uses_crp_fg")), False, IIf(oRow.Item("Uses_crp_fg").ToString.Trim.ToUpper = "Y", True, False))
                    c_bUses_ms_fg = IIf(IsDBNull(oRow.Item("Uses_ms_fg")), False, IIf(oRow.Item("Uses_ms_fg").ToString.Trim.ToUpper = "Y", True, False))
                    c_bUses_mrp_fg = IIf(IsDBNull(oRow.Item("Uses_mrp_fg")), False, IIf(oRow.Item("Uses_mrp_fg").ToString.Trim.ToUpper = "Y", True, False))
                    c_bUses_spr_fg = IIf(IsDBNull(oRow.Item("Uses_spr_fg")), False, IIf(oRow.Item("Uses_spr_fg").ToString.Trim.ToUpper = "Y", True, False))
                    c_bUses_spc_fg = IIf(IsDBNull(oRow.Item("Uses_spc_fg")), False, IIf(oRow.Item("Uses_spc_fg").ToString.Trim.ToUpper = "Y", True, False))
                    c_bUses_lp_fg = IIf(IsDBNull(oRow.Item("Uses_lp_fg")), False, IIf(oRow.Item("Uses_lp_fg").ToString.Trim.ToUpper = "Y", True, False))
                    c_bUses_po_fg = IIf(IsDBNull(oRow.Item("Uses_po_fg")), False, IIf(oRow.Item("Uses_po_fg").ToString.Trim.ToUpper = "Y", True, False))
                    c_bUses_jc_fg = IIf(IsDBNull(oRow.Item("Uses_jc_fg")), False, IIf(oRow.Item("Uses_jc_fg").ToString.Trim.ToUpper = "Y", True, False))
                    c_bUses_sfc_fg = IIf(IsDBNull(oRow.Item("Uses_sfc_fg")), False, IIf(oRow.Item("Uses_sfc_fg").ToString.Trim.ToUpper = "Y", True, False))
                    c_bUses_bomp_fg = IIf(IsDBNull(oRow.Item("Uses_bomp_fg")), False, IIf(oRow.Item("Uses_bomp_fg").ToString.Trim.ToUpper = "Y", True, False))
                    c_bUses_oe_fg = IIf(IsDBNull(oRow.Item("Uses_oe_fg")), False, IIf(oRow.Item("Uses_oe_fg").ToString.Trim.ToUpper = "Y", True, False))
                    c_bUses_im_fg = IIf(IsDBNull(oRow.Item("Uses_im_fg")), False, IIf(oRow.Item("Uses_im_fg").ToString.Trim.ToUpper = "Y", True, False))
                    c_bUses_cm_fg = IIf(IsDBNull(oRow.Item("Uses_cm_fg")), False, IIf(oRow.Item("Uses_cm_fg").ToString.Trim.ToUpper = "Y", True, False))
                    c_bUses_gl_fg = IIf(IsDBNull(oRow.Item("Uses_gl_fg")), False, IIf(oRow.Item("Uses_gl_fg").ToString.Trim.ToUpper = "Y", True, False))
                    c_bUses_ad_fg = IIf(IsDBNull(oRow.Item("Uses_ad_fg")), False, IIf(oRow.Item("Uses_ad_fg").ToString.Trim.ToUpper = "Y", True, False))
                    c_bUses_pr_fg = IIf(IsDBNull(oRow.Item("Uses_pr_fg")), False, IIf(oRow.Item("Uses_pr_fg").ToString.Trim.ToUpper = "Y", True, False))
                    c_bUses_ap_fg = IIf(IsDBNull(oRow.Item("Uses_ap_fg")), False, IIf(oRow.Item("Uses_ap_fg").ToString.Trim.ToUpper = "Y", True, False))
                    ' A missing column throws inside the Try, so the flags assigned before it keep
                    ' their new values and the later ones keep their old ones.
                    c_bUses_ar_fg = IIf(IsDBNull(oRow.Item("Uses_ar_fg")), False, IIf(oRow.Item("Uses_ar_fg").ToString.Trim.ToUpper = "Y", True, False))
                Else
                    ' With no matching row every flag is cleared, but the method still returns 0.
                    ' A caller cannot tell this from a row whose flags are all "N" by the return
                    ' value alone.
                    ResetVariables()
                End If
            Else
                ' With no result table the flags are cleared the same way as with an empty table.
                ResetVariables()
            End If
            Return 0
        Catch ex As Exception
            ' The error text carries the "Read:" prefix, and the flags stay as they were when the
            ' exception occurred.
            sRtnErrMsg = "Read:" & ex.Message
            Return -1
        Finally
            ' Runs on both the success and the error path, so the connection opened above does not
            ' stay open after Read returns.
            oSqlConnection.Close()
        End Try
    End Function
    ''' <summary>
    ''' Public, so callers can also clear the flags directly. It does not touch
    ''' g_iDecimalPlacesForQtyTrx.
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
End Class
