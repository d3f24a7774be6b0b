''' <summary>
''' Toolbox > Scale: moves the design to a new frequency, scaling every length by f_old / f_new.
''' MyOptions.ScaleOpt keeps the mode for element diameters: 0 scale with the lengths, 1 stay as
''' built, 2 take the effective diameter SEFDIAM (Toolbox > Effective).
''' </summary>
Public Class Scaler
    Inherits Form

    ''' <summary>
    ''' New presets this to the design frequency, so pressing OK without an edit scales by a factor
    ''' of 1.
    ''' </summary>
    Private NewFreq As New NumTB With {.Location = New Point(160, 40)}
    ''' <summary>
    ''' Each button's index is the ScaleOpt code 0, 1 or 2. The third button's text is filled in New
    ''' once SEFDIAM is known.
    ''' </summary>
    Private Modes() As RadioButton = {
        New RadioButton With {.Text = "Diameters scale with the lengths", .Location = New Point(10, 70), .AutoSize = True},
        New RadioButton With {.Text = "Diameters stay as built", .Location = New Point(10, 95), .AutoSize = True},
        New RadioButton With {.Location = New Point(10, 120), .AutoSize = True}}
    Private WithEvents OKBut As New Button With {.Text = "OK", .Location = New Point(60, 155)}

    Public Sub New()
        Text = "Scale"
        FormBorderStyle = FormBorderStyle.FixedDialog
        ClientSize = New Size(330, 195)
        Controls.Add(New Label With {.Text = "Design frequency " & MyArray(CurAElidx).AYagi.FREQ & " MHz", .Location = New Point(10, 14), .AutoSize = True})
        With MyArray(CurAElidx).AYagi
            NewFreq.Value = .FREQ
            Modes(2).Text = "All elements take the effective diameter " & Format(int2ext(.SEFDIAM), "0.0###") & extunits()
            ' The effective-diameter mode can be chosen only when SEFDIAM is above 0.
            Modes(2).Enabled = .SEFDIAM > 0
        End With
        Controls.Add(New Label With {.Text = "New frequency (MHz)", .Location = New Point(10, 44), .AutoSize = True})
        ' Mod 3 folds the stored code into 0..2. If that mode's button is disabled, mode 0 is
        ' checked instead; for example, ScaleOpt 2 with SEFDIAM 0 checks the first button.
        Modes(If(Modes(MyOptions.ScaleOpt Mod 3).Enabled, MyOptions.ScaleOpt Mod 3, 0)).Checked = True
        Dim CancelBut As New Button With {.Text = "Cancel", .Location = New Point(170, 155), .DialogResult = DialogResult.Cancel}
        Controls.AddRange(Modes)
        Controls.AddRange(New Control() {NewFreq, OKBut, CancelBut})
        AcceptButton = OKBut
        CancelButton = CancelBut
    End Sub

    Private Sub OKBut_Click(sender As Object, e As EventArgs) Handles OKBut.Click
        If NewFreq.Value > 3000 Or NewFreq.Value < 1 Then
            MsgBox("Frequency must be between 1 and 3000 MHz", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        ' One button is always checked, since New checks one and they share a container. FindIndex
        ' therefore gives 0..2, which ScaleTo then reads.
        MyOptions.ScaleOpt = Array.FindIndex(Modes, Function(m) m.Checked)
        ScaleTo(NewFreq.Value)
        DialogResult = DialogResult.OK
    End Sub

    Public Sub ScaleTo(ByVal fnew As Single)
        With MyArray(CurAElidx).AYagi
            ' k is old over new. For example, 14 MHz to 28 MHz gives 0.5, halving every length,
            ' position and P value.
            Dim k As Single = .FREQ / fnew
            For i As Integer = 0 To .Noel - 1
                .Elem(i).ELength *= k
                .Elem(i).EPosn *= k
                .Elem(i).P1 *= k
                .Elem(i).P2 *= k
                ' Mode 1 leaves EDiam as it is. Mode 2 sets SEFDIAM itself, which is not
                ' multiplied by k.
                Select Case MyOptions.ScaleOpt
                    Case 0
                        .Elem(i).EDiam *= k
                    Case 2
                        .Elem(i).EDiam = .SEFDIAM
                End Select
            Next
            ' The boom diameter and the match network fields scale by k whatever the diameter
            ' mode.
            .BOOMDIAM *= k
            .MLENGTH *= k
            .MSPACE *= k
            .MDIAM *= k
            .MCAP *= k
            .MCAP2 *= k
            .FREQ = fnew
        End With
        ' updateBCF runs only after every dimension and FREQ are in their new state.
        updateBCF()
        Yagicad6.markdirty(True)
    End Sub
End Class
