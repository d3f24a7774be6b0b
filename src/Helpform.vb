' SHELL: stands until the issue that asks for Helpform replaces it.
Public Class Helpform
    Inherits Form
End Class
