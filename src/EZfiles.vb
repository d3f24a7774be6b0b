' SHELL
Module EZfiles
    Public Sub SaveEZ(ByVal filename As String)
    End Sub
End Module
