' SHELL: stands until the issue that asks for matchme replaces it.
Public Class matchme
    Inherits Form
    Public Title As String
    Public Match As String
End Class
