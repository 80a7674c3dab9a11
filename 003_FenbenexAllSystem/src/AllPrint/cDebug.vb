Namespace Global.Fenbenex.AllPrint

    ''' <summary>
    ''' The debug switches of the printing classes: the same DebugOptions.ini switches as DebugFlags.
    ''' </summary>
    Public Class cDebug
        Inherits Fenbenex.AllSystem.DebugFlags
    End Class

End Namespace
