''' <summary>
''' Asks for the frequency range of a sweep. Set Fin (MHz) before ShowDialog; on OK read FFrom and
''' FTo (MHz).
''' </summary>
Public Class FreqFromTo
    Inherits Form

    Public Fin As Single
    Public FFrom As Single
    Public FTo As Single

    Private WithEvents FromTB As New NumTB
    Private WithEvents ToTB As New NumTB
    Private WithEvents OKBut As New Button With {.Text = "OK", .Location = New Point(20, 80)}
    Private CancelBut As New Button With {.Text = "Cancel", .Location = New Point(110, 80), .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Text = "Sweep Range"
        FormBorderStyle = FormBorderStyle.FixedDialog
        ClientSize = New Size(210, 120)
        Controls.Add(New Label With {.Text = "From (MHz)", .Location = New Point(10, 14), .AutoSize = True})
        Controls.Add(New Label With {.Text = "To (MHz)", .Location = New Point(10, 44), .AutoSize = True})
        FromTB.Location = New Point(100, 10)
        ToTB.Location = New Point(100, 40)
        Controls.AddRange(New Control() {FromTB, ToTB, OKBut, CancelBut})
        AcceptButton = OKBut
        CancelButton = CancelBut
    End Sub

    Private Sub FreqFromTo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        FromTB.Value = GetFreqFrom(Fin)
        ToTB.Value = GetFreqTo(Fin)
    End Sub

    Private Sub OKBut_Click(sender As Object, e As EventArgs) Handles OKBut.Click
        ' The callers divide the span by the step count, so it must be positive.
        If FromTB.Value <= 0 Or ToTB.Value <= FromTB.Value Then
            MsgBox("The range must run upwards from a frequency above 0", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        FFrom = FromTB.Value
        FTo = ToTB.Value
        DialogResult = DialogResult.OK
    End Sub
End Class
