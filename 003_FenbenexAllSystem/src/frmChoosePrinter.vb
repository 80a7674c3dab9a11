''' <summary>
''' A printer-choice dialog: on load it fills an output combo with a Printer entry and, when
''' allowed, a Screen entry, then lists the installed printers and marks and selects the system
''' default. The caller sets DocumentPrintingMode and AllowPrintToScreen before showing the form.
''' After it closes, the caller reads SelectedPrinter, SelectedOutputChoice and
''' SelectedChoiceToBeSaved. SelectedPrinter is filled only by PrinterSelected, which runs on OK or
''' on a double-click in the list. Cancel clears it, and any output other than printer empties and
''' disables the printer list.
''' </summary>
Public Class frmChoosePrinter

    ''' <summary>
    ''' Holds a printer name, "PRINT TO SCREEN" for screen output, or an empty string when nothing
    ''' was chosen.
    ''' </summary>
    Dim f_sSelectedPrinter As String = ""
    Dim f_bAllowPrintToScreen As Boolean = True

    Dim f_bDocumentPrintingMode As Boolean = False

    ''' <summary>
    ''' In document mode, Load later checks chkRemember again, so this False is overridden once the
    ''' form loads.
    ''' </summary>
    Public WriteOnly Property DocumentPrintingMode() As Boolean
        Set(ByVal value As Boolean)
            f_bDocumentPrintingMode = value
            If f_bDocumentPrintingMode = True Then
                grpDocumentInfo.Visible = True
                chkRemember.Checked = False
            Else
                grpDocumentInfo.Visible = False
                icbOutput.SelectedIndex = 0
                chkRemember.Checked = False
            End If

        End Set
    End Property

    Public ReadOnly Property SelectedPrinter() As String
        Get
            Return f_sSelectedPrinter
        End Get
    End Property

    Public ReadOnly Property SelectedOutputChoice() As String
        Get
            Return CType(icbOutput.SelectedItem, DevExpress.XtraEditors.Controls.ImageComboBoxItem).Value.ToString
        End Get
    End Property

    Public ReadOnly Property SelectedChoiceToBeSaved() As Boolean
        Get
            Return chkRemember.Checked
        End Get
    End Property

    ''' <summary>
    ''' Reloads the combo only when screen output is turned off and items already exist; before
    ''' Load, the stored flag is read by Load instead.
    ''' </summary>
    Public WriteOnly Property AllowPrintToScreen() As Boolean
        Set(ByVal Value As Boolean)
            f_bAllowPrintToScreen = Value
            If f_bAllowPrintToScreen = False Then
                If icbOutput.Properties.Items.Count > 0 Then
                    LoadOutputOptions(f_bAllowPrintToScreen)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Output options load first: setting index 0 fires icbOutput_SelectedIndexChanged, which
    ''' enables the list while it is still empty. LoadPrinterList can then select the default
    ''' printer without that handler overriding it.
    ''' </summary>
    Private Sub frmChoosePrinter_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadOutputOptions(f_bAllowPrintToScreen)
        LoadPrinterList()

        If f_bDocumentPrintingMode = True Then
            chkRemember.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' The Value strings are compared literally in PrinterSelected and
    ''' icbOutput_SelectedIndexChanged, and SelectedOutputChoice returns them as is.
    ''' </summary>
    Private Sub LoadOutputOptions(bIncludePrintToScreen As Boolean)
        icbOutput.Properties.Items.Clear()
        Dim cb1 As New DevExpress.XtraEditors.Controls.ImageComboBoxItem
        cb1.Description = "Printer"
        cb1.Value = "PRINT TO PRINTER"
        icbOutput.Properties.Items.Add(cb1)

        If bIncludePrintToScreen Then
            cb1 = New DevExpress.XtraEditors.Controls.ImageComboBoxItem
            cb1.Description = "Screen"
            cb1.Value = "PRINT TO SCREEN"
            icbOutput.Properties.Items.Add(cb1)
        End If

        icbOutput.SelectedIndex = 0
    End Sub

    Private Sub LoadPrinterList()
        ' dStep records how far loading got and is shown in the error message, so a failure while
        ' adding an item reports "Error point:2.2".
        Dim dStep As Double = 0
        lvPrinters.Items.Clear()

        dStep = 1

        Try
            Dim lvItem As ListViewItem

            Dim oPD As System.Drawing.Printing.PrintDocument
            Dim sPrterName As String = ""
            Dim sASCurrentPrter As String = ""
            oPD = New System.Drawing.Printing.PrintDocument

            'get default printer name
            Try
                dStep = 1.1
                sASCurrentPrter = oPD.PrinterSettings.PrinterName
            Catch ex As Exception
                dStep = 1.2
            End Try

            dStep = 2

            For Each sPrterName In System.Drawing.Printing.PrinterSettings.InstalledPrinters
                dStep = 2.1

                lvItem = New ListViewItem

                dStep = 2.2
                lvItem = lvPrinters.Items.Add(sPrterName)
                dStep = 2.3
                ' The trimmed, case-insensitive match gives the default printer image 1 and the
                ' selection, and gives every other printer image 0.
                If sPrterName.Trim.ToUpper = sASCurrentPrter.Trim.ToUpper Then
                    dStep = 2.4
                    lvItem.ImageIndex = 1
                    dStep = 2.5
                    lvItem.Selected = True
                    dStep = 2.6
                Else
                    dStep = 2.7
                    lvItem.ImageIndex = 0
                    dStep = 2.8
                End If

                dStep = 2.9
            Next

            dStep = 2.9
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show("Failed loading printer list:" & ex.Message & Chr(13) & Chr(10) & "Error point:" & dStep.ToString, "Fenbenex", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub PrinterSelected()
        ' With no printers installed and printer output chosen, the result is empty, while screen
        ' output still works with an empty list.
        If lvPrinters.Items.Count = 0 AndAlso CType(icbOutput.SelectedItem, DevExpress.XtraEditors.Controls.ImageComboBoxItem).Value <> "PRINT TO SCREEN" Then
            f_sSelectedPrinter = ""
        Else
            Dim lvSelected As ListView.SelectedListViewItemCollection
            lvSelected = lvPrinters.SelectedItems

            If CType(icbOutput.SelectedItem, DevExpress.XtraEditors.Controls.ImageComboBoxItem).Value = "PRINT TO SCREEN" Then
                f_sSelectedPrinter = "PRINT TO SCREEN"
            Else
                ' Only the first selected item is taken. With nothing selected, f_sSelectedPrinter
                ' keeps its earlier value.
                For Each lvItem As ListViewItem In lvSelected
                    f_sSelectedPrinter = lvItem.Text
                    Exit Sub
                Next
            End If
        End If
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        PrinterSelected()
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        f_sSelectedPrinter = ""
    End Sub

    Private Sub lvPrinters_DoubleClick(sender As Object, e As EventArgs) Handles lvPrinters.DoubleClick
        PrinterSelected()

        ' A double-click acts as OK and closes the dialog directly.
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub icbOutput_SelectedIndexChanged(sender As Object, e As EventArgs) Handles icbOutput.SelectedIndexChanged
        ' Any choice other than the printer entry clears the selection, so PrinterSelected cannot
        ' pick up a printer. Switching back selects the first printer, not the default.
        If CType(icbOutput.SelectedItem, DevExpress.XtraEditors.Controls.ImageComboBoxItem).Value <> "PRINT TO PRINTER" Then
            Dim lvSelected As ListView.SelectedListViewItemCollection
            lvSelected = lvPrinters.SelectedItems

            For Each lvItem As ListViewItem In lvSelected
                lvItem.Selected = False
            Next
            lvPrinters.Enabled = False
        Else
            lvPrinters.Enabled = True
            If lvPrinters.Items.Count > 0 Then
                lvPrinters.Items(0).Selected = True
            End If
        End If
    End Sub

    Private Sub PanelControl1_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles PanelControl1.Paint

    End Sub


    Private Sub chkRemember_CheckedChanged(sender As Object, e As EventArgs) Handles chkRemember.CheckedChanged

    End Sub
End Class
