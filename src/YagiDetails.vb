' SHELL: stands until the issue that asks for YagiDetails replaces it.
Public Class YagiDetails
    Inherits Form
End Class
