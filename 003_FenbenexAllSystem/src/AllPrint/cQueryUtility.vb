Imports System.Text
Imports System.Text.RegularExpressions

Namespace Global.Fenbenex.AllPrint

    ''' <summary>
    ''' Helpers for showing SQL text to the user.
    ''' </summary>
    Public Class cQueryUtility
        Implements IDisposable

        Private Const c_sKEYWORDS As String = "SELECT|FROM|WHERE|AND|OR|NOT|IN|IS|NULL|AS|ON|JOIN|INNER|LEFT|RIGHT|OUTER|FULL|CROSS|UNION|ALL|" & _
            "DISTINCT|TOP|ORDER|GROUP|BY|HAVING|INSERT|INTO|VALUES|UPDATE|SET|DELETE|CREATE|ALTER|DROP|TABLE|VIEW|INDEX|EXISTS|" & _
            "CASE|WHEN|THEN|ELSE|END|LIKE|BETWEEN|ASC|DESC|WITH|NOLOCK|DECLARE|BEGIN|COMMIT|ROLLBACK|TRANSACTION|EXEC|LIMIT"
        ' Comments, quoted strings, words: one alternative each, tried left to right.
        Private Shared ReadOnly c_oTokens As New Regex("(--[^\r\n]*|/\*.*?\*/)|('(?:[^']|'')*'?)|(\b(?:" & c_sKEYWORDS & ")\b)", _
                                                       RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        Private disposedValue As Boolean = False

        ''' <summary>
        ''' Returns in sRtnRtf the SQL as rich text: keywords blue and upper-cased, quoted strings dark red,
        ''' comments green, in a fixed-width font. Returns 0, or -1 with sRtnErrMsg set.
        ''' </summary>
        Public Function FormatRichTextSQL(ByVal sSql As String, ByRef sRtnRtf As String, ByRef sRtnErrMsg As String) As Integer
            Try
                Dim sText As String = If(sSql, "")
                Dim oRtf As New StringBuilder
                oRtf.Append("{\rtf1\ansi\deff0{\fonttbl{\f0\fmodern Courier New;}}")
                oRtf.Append("{\colortbl;\red0\green0\blue0;\red0\green0\blue255;\red163\green21\blue21;\red0\green128\blue0;}")
                oRtf.Append("\f0\fs18\cf1 ")
                Dim iPos As Integer = 0
                For Each oMatch As Match In c_oTokens.Matches(sText)
                    oRtf.Append(EscapeRtf(sText.Substring(iPos, oMatch.Index - iPos)))
                    If oMatch.Groups(1).Success Then
                        oRtf.Append("\cf4 " & EscapeRtf(oMatch.Value) & "\cf1 ")
                    ElseIf oMatch.Groups(2).Success Then
                        oRtf.Append("\cf3 " & EscapeRtf(oMatch.Value) & "\cf1 ")
                    Else
                        oRtf.Append("\cf2 " & EscapeRtf(oMatch.Value.ToUpper) & "\cf1 ")
                    End If
                    iPos = oMatch.Index + oMatch.Length
                Next
                oRtf.Append(EscapeRtf(sText.Substring(iPos)))
                oRtf.Append("}")
                sRtnRtf = oRtf.ToString
                Return 0
            Catch ex As Exception
                sRtnErrMsg = "FormatRichTextSQL:" & ex.Message
                Return -1
            End Try
        End Function

        Private Shared Function EscapeRtf(ByVal sText As String) As String
            Dim oOut As New StringBuilder
            For Each c As Char In sText.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf)
                Select Case c
                    Case "\"c, "{"c, "}"c : oOut.Append("\"c).Append(c)
                    Case ChrW(10) : oOut.Append("\par" & vbCrLf)
                    Case ChrW(9) : oOut.Append("\tab ")
                    Case Else
                        If AscW(c) > 127 Then
                            ' RTF takes the code as a signed 16-bit number.
                            oOut.Append("\u" & If(AscW(c) > 32767, AscW(c) - 65536, AscW(c)).ToString & "?")
                        Else
                            oOut.Append(c)
                        End If
                End Select
            Next
            Return oOut.ToString
        End Function

        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            Me.disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
    End Class

End Namespace
