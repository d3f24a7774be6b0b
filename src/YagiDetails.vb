''' <summary>
''' Toolbox > Detail Notes: the design's notes, Details(0 .. NumDetails - 1), one line each.
''' </summary>
Public Class YagiDetails
    Inherits Form

    Private Notes As New TextBox With {.Multiline = True, .ScrollBars = ScrollBars.Both, .AcceptsReturn = True, .Location = New Point(10, 10), .Size = New Size(560, 300)}
    Private WithEvents OKBut As New Button With {.Text = "OK", .Location = New Point(390, 320)}

    Public Sub New()
        Text = "Detail Notes"
        FormBorderStyle = FormBorderStyle.FixedDialog
        ClientSize = New Size(580, 355)
        Dim CancelBut As New Button With {.Text = "Cancel", .Location = New Point(480, 320), .DialogResult = DialogResult.Cancel}
        Controls.AddRange(New Control() {Notes, OKBut, CancelBut})
        CancelButton = CancelBut
        With MyArray(CurAElidx).AYagi
            ' Take shows only the NumDetails notes in use, so the spare slot after them never
            ' appears as an extra blank line.
            Notes.Lines = .Details.Take(.NumDetails).ToArray
        End With
    End Sub

    Private Sub OKBut_Click(sender As Object, e As EventArgs) Handles OKBut.Click
        With MyArray(CurAElidx).AYagi
            ' Every line becomes a note, blank ones included; an empty box gives NumDetails 0 and
            ' a Details array holding one spare slot.
            .NumDetails = Notes.Lines.Length
            ' Details keeps one spare slot, as LoadFile and copyYagi leave it.
            ReDim .Details(.NumDetails)
            Array.Copy(Notes.Lines, .Details, .NumDetails)
        End With
        ' The design is flagged unsaved on every OK, even when the text is unchanged.
        Yagicad6.unsaved(True)
        DialogResult = DialogResult.OK
    End Sub
End Class
