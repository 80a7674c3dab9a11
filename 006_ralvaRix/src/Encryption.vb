Option Strict Off
Option Explicit On 

Imports System.Data.SqlClient

Module Encryption
    ''' <summary>
    ''' Each character becomes the hex of its code times 511, the sum of the key's character codes;
    ''' for example, "A" (65) gives 33215, written 81BF.
    ''' </summary>
    Public Function Encrypt(ByVal sPassword As String) As String

        Dim sKey As String = "Rorak"
        Dim c As Char
        Dim x As Integer
        Dim sEncrypt As String = ""
        Dim i As Integer
        Dim l As Integer

        For i = 1 To Len(sPassword)
            c = Mid(sPassword, i, 1)
            x = 0
            For l = 1 To Len(sKey)
                x = x + Asc(Mid(sKey, l, 1)) * Asc(c)
            Next l
            sEncrypt = sEncrypt & Hex(x)
        Next i
        Encrypt = sEncrypt

    End Function

    Public Function Decrypt(ByVal sPassword As String) As String
        Dim sAns As String = ""


        Dim l As Long

        Try

            sPassword = sPassword & ""
            sPassword = sPassword.Trim()

            For i = 1 To Len(sPassword) Step 4
                ' Each four-digit group is read as hex and divided by 511 to get back the
                ' character code, so this reads input in the four-digit groups Encrypt writes.
                l = "&H" & Mid(sPassword, i, 4)
                l = l / 511
                sAns = sAns & Chr(l)
            Next i
        Catch ex As Exception
            ' Any failure while parsing or converting gives an empty string, not a partial result.
            sAns = ""
        End Try

        Decrypt = sAns

    End Function

End Module
