' SHELL: stands until the issue that asks for VarDiag replaces it.
Public Class VarDiag
    Inherits Form
End Class
