''' <summary>
''' OWA Overall > Config: shows and sets the genetic optimiser's settings (genetics.vb). OK writes
''' them into genetics' fields; the caller saves them with NewGenSave.
''' </summary>
Public Class GenOptions
    Inherits Form

    ''' <summary>
    ''' The index is the level code kept in genetics' LVal fields: 0 Low, 1 High, 2 Unimportant.
    ''' </summary>
    Private Shared ReadOnly Levels() As String = {"Low", "High", "Unimportant"}
    ''' <summary>
    ''' These initialisers read genetics when the form is constructed, so each new instance shows
    ''' the settings as they stand then.
    ''' </summary>
    Private WorldUD As New NumericUpDown With {.Minimum = 2, .Maximum = 300, .Value = genetics.WorldSize}
    ''' <summary>
    ''' Breed maximum 299 is one below the world maximum 300, in step with the OK check that the
    ''' world must be larger than the breed.
    ''' </summary>
    Private BreedUD As New NumericUpDown With {.Minimum = 1, .Maximum = 299, .Value = genetics.BreedSize}
    Private MutLevelUD As New NumericUpDown With {.Minimum = 0, .Maximum = 100, .Value = genetics.MutLevel}
    Private MutVarUD As New NumericUpDown With {.Minimum = 1, .Maximum = 100, .Value = genetics.MutVar}
    ''' <summary>
    ''' Weights, Targets, LVals and the names array in New share one row order: 0 return loss, 1
    ''' gain, 2 average side lobe, 3 F/B, 4 max side lobe, 5 number of side lobes. OKBut_Click
    ''' writes back by the same indices.
    ''' </summary>
    Private Weights() As NumTB = Array.ConvertAll({genetics.RLWeight, genetics.GainWeight, genetics.SLRWeight, genetics.FBWeight, genetics.MaxSLWeight, genetics.NSLWeight}, Function(v) New NumTB With {.Value = v})
    ''' <summary>
    ''' Only the targets accept a minus sign. The weights, Zo and boom limit boxes do not.
    ''' </summary>
    Private Targets() As NumTB = Array.ConvertAll({genetics.RLTarget, genetics.GTarget, genetics.ASLTarget, genetics.FBTarget, genetics.MSLTarget, genetics.NSLTarget}, Function(v) New NumTB With {.Value = v, .AllowNegative = True})
    Private LVals() As ComboBox = Array.ConvertAll({genetics.RLLVal, genetics.GLVal, genetics.ASLLVal, genetics.FBLVal, genetics.MSLLVal, genetics.NSLLVal}, AddressOf LevelBox)
    Private ZoTB As New NumTB With {.Value = genetics.MyZo}
    Private NormCB As New CheckBox With {.Text = "Judge against the current design (else against the targets)", .Checked = genetics.NormToCurrent, .AutoSize = True}
    ''' <summary>
    ''' The limit is kept in metres and shown in the display unit via int2ext. OK converts it back
    ''' with ext2int.
    ''' </summary>
    Private BoomTB As New NumTB With {.Value = int2ext(genetics.MyBoomLim)}
    ''' <summary>
    ''' BLLVal 0 means enforced. Unticking stores 2, the Unimportant level code.
    ''' </summary>
    Private BoomCB As New CheckBox With {.Text = "Enforce the boom limit", .Checked = genetics.BLLVal = 0, .AutoSize = True}
    Private WithEvents OKBut As New Button With {.Text = "OK"}

    Public Sub New()
        Text = "Genetic Options"
        FormBorderStyle = FormBorderStyle.FixedDialog
        AutoSize = True
        Dim layout As New TableLayoutPanel With {.ColumnCount = 4, .AutoSize = True, .Dock = DockStyle.Fill}
        ' add fills one four-column row: a label in column 0, then the controls, with the last one
        ' spanning 4 minus the count. One control spans 3, two leave the last spanning 2, and
        ' three span 1 each.
        Dim add = Sub(name As String, cs() As Control)
                      layout.Controls.Add(New Label With {.Text = name, .AutoSize = True, .Anchor = AnchorStyles.Left})
                      For Each c In cs
                          layout.Controls.Add(c)
                      Next
                      layout.SetColumnSpan(cs.Last, 4 - cs.Length)
                  End Sub
        add("World size", {WorldUD})
        add("Breed size", {BreedUD})
        add("Mutation level", {MutLevelUD})
        add("Mutation step (% of half wave)", {MutVarUD})
        ' A blank label keeps the three headers above the weight, target and level columns.
        add("", {New Label With {.Text = "Weight"}, New Label With {.Text = "Target"}, New Label With {.Text = "Level"}})
        Dim names() As String = {"Return loss (dB)", "Gain (dBi)", "Average side lobe (dB)", "F/B (dB)", "Max side lobe (dB)", "Number of side lobes"}
        For i As Integer = 0 To 5
            add(names(i), {Weights(i), Targets(i), LVals(i)})
        Next
        add("Zo for return loss (Ohms)", {ZoTB})
        add("", {NormCB})
        add("Boom limit" & extunits(), {BoomTB, BoomCB})
        Dim CancelBut As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
        add("", {OKBut, CancelBut})
        Controls.Add(layout)
        AcceptButton = OKBut
        CancelButton = CancelBut
    End Sub

    ''' <summary>
    ''' Clamps the stored level into 0..2. For example, 5 selects Unimportant and -1 selects Low.
    ''' </summary>
    Private Shared Function LevelBox(ByVal level As Integer) As ComboBox
        Dim cb As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
        cb.Items.AddRange(Levels)
        cb.SelectedIndex = Math.Max(0, Math.Min(level, 2))
        Return cb
    End Function

    Private Sub OKBut_Click(sender As Object, e As EventArgs) Handles OKBut.Click
        ' The last element's position is the boom length the limit is checked against, in internal
        ' metres.
        Dim boom As Single = MyArray(CurAElidx).AYagi.Elem(MyArray(CurAElidx).AYagi.Noel - 1).EPosn
        If WorldUD.Value <= BreedUD.Value Then
            MsgBox("The world must be larger than the breed", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        ' The check is in internal units. With Dims set to inches, an entry of 100 is 2.54 m,
        ' which is rejected if the last element sits at 3 m.
        If ext2int(BoomTB.Value) < boom Then
            MsgBox("Boom Length Limit can not be less than the boom of the current Yagi", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        ' Nothing is written until both checks pass, so a rejected OK leaves genetics untouched.
        genetics.WorldSize = WorldUD.Value
        genetics.BreedSize = BreedUD.Value
        genetics.MutLevel = MutLevelUD.Value
        genetics.MutVar = MutVarUD.Value
        genetics.RLWeight = Weights(0).Value
        genetics.GainWeight = Weights(1).Value
        genetics.SLRWeight = Weights(2).Value
        genetics.FBWeight = Weights(3).Value
        genetics.MaxSLWeight = Weights(4).Value
        genetics.NSLWeight = Weights(5).Value
        genetics.RLTarget = Targets(0).Value
        genetics.GTarget = Targets(1).Value
        genetics.ASLTarget = Targets(2).Value
        genetics.FBTarget = Targets(3).Value
        genetics.MSLTarget = Targets(4).Value
        genetics.NSLTarget = Targets(5).Value
        genetics.RLLVal = LVals(0).SelectedIndex
        genetics.GLVal = LVals(1).SelectedIndex
        genetics.ASLLVal = LVals(2).SelectedIndex
        genetics.FBLVal = LVals(3).SelectedIndex
        genetics.MSLLVal = LVals(4).SelectedIndex
        genetics.NSLLVal = LVals(5).SelectedIndex
        genetics.MyZo = ZoTB.Value
        genetics.NormToCurrent = NormCB.Checked
        genetics.MyBoomLim = ext2int(BoomTB.Value)
        genetics.BLLVal = If(BoomCB.Checked, 0, 2)
        ' As NewGenLoad does: the targets are the reference until a run takes one from the design.
        For i As Integer = 1 To 6
            ' RefYagiFit is filled from slot 1: slots 1 to 6 take the targets in row order 0 to 5.
            genetics.RefYagiFit(i) = Targets(i - 1).Value
        Next
        DialogResult = DialogResult.OK
    End Sub
End Class
