' SHELL: stands until the issue that asks for Scaler replaces it.
Public Class Scaler
    Inherits Form
End Class
