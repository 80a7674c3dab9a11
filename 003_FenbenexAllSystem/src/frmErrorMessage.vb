''' <summary>
''' Shows an error to the user in a resizable, skinned dialog. The caller passes an error object and
''' a technical message to SetErrorObjectValues, which picks the main text, fills or hides the help
''' areas, and builds a detail text block. The form starts at the collapsed height, and the Detail
''' button grows it to reveal that block. The Load handler applies the application skin, and the
''' Copy button puts the main message and the detail text on the clipboard. Help text and detail
''' text are appended to whatever the controls already hold, so each call adds to earlier content.
''' </summary>
Public Class frmErrorMessage

    Private f_sSkinName As String = ""
    Private f_oTrxComm As New TrxCommon

    Private Const f_iEXPANDED_HEIGHT As Short = 429
    Private Const f_iCOLLAPSED_HEIGHT As Short = 310
    Private f_oErrorObject As New FenbenexErrorObject

    ''' <summary>
    ''' The parameter has the same name as the class field and hides it, so every read and write
    ''' here uses the caller's object, including the overwrite of its TechnicalErrorMessage with
    ''' sTechnicalErrMsg.
    ''' </summary>
    Public Sub SetErrorObjectValues(ByVal bShowFenbenexLogo As Boolean, ByVal f_oErrorObject As FenbenexErrorObject, ByVal sTechnicalErrMsg As String)
        Dim bHasDetail As Boolean = False
        ' The height is reset before any hiding below subtracts from it, so every shrink starts
        ' from 310.
        Me.Height = f_iCOLLAPSED_HEIGHT

        ' When the friendly text is blank, the technical message becomes the main text instead.
        If f_oErrorObject.UserFriendlyErrorMessage.Trim = "" Then
            Me.lblErrorMessage.Text = sTechnicalErrMsg
        Else
            Me.lblErrorMessage.Text = f_oErrorObject.UserFriendlyErrorMessage
        End If

        If f_oErrorObject.HelpMessage.Trim <> "" Then
            Me.lblHelpMessageText.Text &= f_oErrorObject.HelpMessage & vbNewLine
        Else
            Me.lblHelpMessageText.Visible = False
            Me.lblHelpMsg.Visible = False
        End If

        If f_oErrorObject.HyperTextHelp.Trim <> "" Then
            Me.hyperHelp.Text = f_oErrorObject.HyperTextHelp
        Else
            Me.pnlHelpRef.Visible = False
            ' This shrinks the form by the panel's height less 3, so a 50-pixel panel gives 310 -
            ' 47 = 263.
            Me.Height -= Me.pnlHelpRef.Height - 3
        End If

        'MESSAGE DETAIL
        f_oErrorObject.TechnicalErrorMessage = sTechnicalErrMsg
        Me.PictureEdit1.Visible = bShowFenbenexLogo
        If f_oErrorObject.TechnicalErrorMessage.Trim <> "" Then
            ' A technical message counts as extra detail only when the label shows the friendly
            ' text. Otherwise the label already shows it, and it would not justify the Detail
            ' button.
            If f_oErrorObject.UserFriendlyErrorMessage.Trim <> "" Then
                bHasDetail = True
            End If
            Me.txtErrorDetail.Text &= "Technical message:" & f_oErrorObject.TechnicalErrorMessage & vbNewLine
            Me.txtErrorDetail.Text &= vbNewLine
        End If

        If f_oErrorObject.ExtraInformation.Trim <> "" Then
            bHasDetail = True
            Me.txtErrorDetail.Text &= "Additional information:" & f_oErrorObject.ExtraInformation & vbNewLine
            Me.txtErrorDetail.Text &= vbNewLine
        End If
        If f_oErrorObject.ObjectName.Trim <> "" Then
            bHasDetail = True
            Me.txtErrorDetail.Text &= "Object:" & f_oErrorObject.ObjectName & vbNewLine
            Me.txtErrorDetail.Text &= vbNewLine
        End If
        If f_oErrorObject.Procedure.Trim <> "" Then
            bHasDetail = True
            Me.txtErrorDetail.Text &= "Procedure:" & f_oErrorObject.Procedure & vbNewLine
            Me.txtErrorDetail.Text &= vbNewLine
        End If
        If f_oErrorObject.ReturnErrorCode.Trim <> "" Then
            bHasDetail = True
            Me.txtErrorDetail.Text &= "Error Code:" & f_oErrorObject.ReturnErrorCode.ToString() & vbNewLine
            Me.txtErrorDetail.Text &= vbNewLine
        End If
        If f_oErrorObject.ReturnErrorPoint.Trim <> "" Then
            bHasDetail = True
            Me.txtErrorDetail.Text &= "Error Point:" & f_oErrorObject.ReturnErrorPoint.ToString() & vbNewLine
            Me.txtErrorDetail.Text &= vbNewLine
        End If
        If f_oErrorObject.ItemNumber.ToString.Trim <> "" Then
            bHasDetail = True
            Me.txtErrorDetail.Text &= "Item Number:" & f_oErrorObject.ItemNumber.ToString() & vbNewLine
            Me.txtErrorDetail.Text &= vbNewLine
        End If
        If f_oErrorObject.Location.ToString.Trim <> "" Then
            bHasDetail = True
            Me.txtErrorDetail.Text &= "Location:" & f_oErrorObject.Location.ToString() & vbNewLine
            Me.txtErrorDetail.Text &= vbNewLine
        End If
        If f_oErrorObject.BinNumber.ToString.Trim <> "" Then
            bHasDetail = True
            Me.txtErrorDetail.Text &= "Bin Number:" & f_oErrorObject.BinNumber.ToString() & vbNewLine
            Me.txtErrorDetail.Text &= vbNewLine
        End If
        If f_oErrorObject.SerialLot.ToString.Trim <> "" Then
            bHasDetail = True
            Me.txtErrorDetail.Text &= "Serial/Lot Number:" & f_oErrorObject.SerialLot.ToString() & vbNewLine
            Me.txtErrorDetail.Text &= vbNewLine
        End If
        If f_oErrorObject.OrderNo.ToString.Trim <> "" Then
            bHasDetail = True
            Me.txtErrorDetail.Text &= "Order Number:" & f_oErrorObject.OrderNo.ToString() & vbNewLine
            Me.txtErrorDetail.Text &= vbNewLine
        End If

        If f_oErrorObject.ReturnQuantity.Trim <> "" Then
            bHasDetail = True
            Me.txtErrorDetail.Text &= "Quantity:" & f_oErrorObject.ReturnQuantity.ToString() & vbNewLine
            Me.txtErrorDetail.Text &= vbNewLine
        End If
        ' With nothing beyond the main message, the Detail button is hidden and the form stays
        ' collapsed.
        If Not bHasDetail Then
            Me.cmdDetail.Visible = False
        End If
    End Sub
    Private Function SetColorStyle() As String
        ' The skin name from TrxCommon is kept in a field and applied both to this form and to its
        ' default look-and-feel component.
        Dim sSkinName As String = f_oTrxComm.ReturnApplicationSkinStyle()
        f_sSkinName = sSkinName
        Me.LookAndFeel.SkinName = f_sSkinName
        Me.LookAndFeel.UseDefaultLookAndFeel = False
        Me.DefaultLookAndFeel1.LookAndFeel.SkinName = f_sSkinName
        Return sSkinName
    End Function

    Private Sub cmdDetail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDetail.Click
        ' The expanded height always stays 119 above the collapsed height. Without the help panel,
        ' that gives 429 - h + 3 against 310 - h + 3.
        If Me.pnlHelpRef.Visible Then
            Me.Height = f_iEXPANDED_HEIGHT
        Else
            Me.Height = f_iEXPANDED_HEIGHT - Me.pnlHelpRef.Height + 3
        End If

    End Sub

    Private Sub frmErrorMessage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetColorStyle()
    End Sub

    Private Sub cmdCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCopy.Click
        ' The clipboard gets the trimmed main message, a line break, and then the full detail
        ' text.
        My.Computer.Clipboard.Clear()
        Dim s As String = Me.lblErrorMessage.Text.Trim
        s &= vbNewLine
        s &= Me.txtErrorDetail.Text
        My.Computer.Clipboard.SetText(s)
    End Sub

    Private Sub pnlBottom_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlBottom.Paint

    End Sub
End Class
