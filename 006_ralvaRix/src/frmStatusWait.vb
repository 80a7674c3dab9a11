''' <summary>
''' The wait box of the backup and CD paths and of the self-heal download: lblStatus says what is
''' being waited for.
''' </summary>
Public Class frmStatusWait

End Class
