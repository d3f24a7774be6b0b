Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.YagiCAD.Yagicad6
        End Sub
    End Class
End Namespace
