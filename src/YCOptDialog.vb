' SHELL: stands until the issue that asks for YCOptDialog replaces it.
Public Class YCOptDialog
    Inherits Form
End Class
