' SHELL: stands until the issue that asks for GenOptions replaces it.
Public Class GenOptions
    Inherits Form
End Class
