Imports System
Imports System.Reflection
Imports System.Windows.Forms
Imports System.Diagnostics
Public NotInheritable Class YCSplash

    Private Sub YCSplash_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Set up the dialog text at runtime according to the application's assembly information.  

        'Application title
        If My.Application.Info.Title <> "" Then
            ApplicationTitle.Text = My.Application.Info.Title
        Else
            ' With no Title attribute, this falls back to the assembly name without its extension.
            ApplicationTitle.Text = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If

        ' Format version information using the text set into the Version control at design time as the
        '  formatting string.  This allows for effective localization if desired.

        Version.Text = System.String.Format(Version.Text, My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build)

        ' Copyright info
        Copyright.Text = My.Application.Info.Copyright

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Lets ShowDialog return OK. Close also shuts the form when it is shown modelessly.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' The label holds a bare host name, so a scheme is prefixed. Process.Start then opens it
        ' in the default browser.
        System.Diagnostics.Process.Start("http://" & Me.LinkLabel1.Text)
    End Sub
End Class
