' SHELL: stands until the issue that asks for ElViewer replaces it.
Public Class ElViewer
    Inherits Form
End Class
