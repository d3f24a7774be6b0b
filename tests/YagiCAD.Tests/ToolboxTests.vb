''' <summary>
''' Tests the toolbox dialogs and exports against the shared globals Yagi and MyOptions, which
''' StartFresh or ThreeElement reset first. Driving runs a dialog and fills its controls through the
''' callback, and its result is checked for a single item when input is refused.
''' </summary>
Public Class ToolboxTests
    <Fact>
    Public Sub OptionsSavedByOKLoadBack()
        StartFresh()
        ' The options file sits beside the executable, so Finally deletes it to keep these values
        ' out of later runs.
        Dim optfile = Path.Combine(Windows.Forms.Application.StartupPath, "yagicad6.opt")
        Try
            Driving(Sub() Call New YCOptDialog().ShowDialog(),
                    Sub(f)
                        Find(Of ComboBox)(f, 0).SelectedIndex = 2
                        Find(Of NumTB)(f).Value = 0.75
                        Find(Of ComboBox)(f, 3).SelectedIndex = 1
                        Find(Of NumericUpDown)(f, 0).Value = 33
                        Find(Of CheckBox)(f, 0).Checked = False
                        Find(Of ComboBox)(f, 4).SelectedIndex = 5
                        Find(Of NumericUpDown)(f, 4).Value = 45
                        Click(f, "OK")
                    End Sub)
            Dim wanted As YCOptions = MyOptions
            ' MyOptions is replaced before OptLoad, so the checks pass only if the values came
            ' back from the file.
            MyOptions = New YCOptions
            OptLoad()
            Assert.Equal(wanted, MyOptions)
            Assert.Equal(2, MyOptions.boomopt)
            Assert.Equal(0.75F, MyOptions.CustBCF)
            ' Combo index 5 is expected to store 15, not the index itself.
            Assert.Equal(15, MyOptions.DefESegsOpt)
            Assert.Equal(33, MyOptions.nosweep)
            Assert.Equal(45, MyOptions.SLFloor)
        Finally
            File.Delete(optfile)
        End Try
    End Sub

    <Fact>
    Public Sub ScaleMovesTheDesignToTheNewFrequency()
        ThreeElement()
        MyOptions.ScaleOpt = 0
        Dim before As Yagi = Yagi
        ' Without the clone, before.Elem would share the array that ScaleTo changes.
        before.Elem = CType(Yagi.Elem.Clone, AElement())
        Dim s As New Scaler
        s.ScaleTo(432)
        Assert.Equal(432.0F, Yagi.FREQ)
        For i As Integer = 0 To 2
            ' Going from 144 to 432 is a factor of 3, so a length of 1000 should become 333.33333,
            ' compared to 5 places.
            Assert.Equal(before.Elem(i).ELength / 3, Yagi.Elem(i).ELength, 5)
            Assert.Equal(before.Elem(i).EPosn / 3, Yagi.Elem(i).EPosn, 5)
            Assert.Equal(before.Elem(i).EDiam / 3, Yagi.Elem(i).EDiam, 5)
        Next
    End Sub

    <Fact>
    Public Sub ScaleRefusesAFrequencyOutOfRange()
        ThreeElement()
        Dim said = Driving(Sub() Call New Scaler().ShowDialog(),
                           Sub(f)
                               Find(Of NumTB)(f).Value = 5000
                               Click(f, "OK")
                           End Sub)
        Assert.Single(said)
        ' 5000 is refused with one message, and the frequency stays at 144.
        Assert.Equal(144.0F, Yagi.FREQ)
    End Sub

    <Fact>
    Public Sub EZNECFileListsTheWiresAndFeedsTheDrivenOne()
        ThreeElement(3)
        Dim f = TempFile("design.ez")
        EZfiles.SaveEZ(f)
        Dim lines = File.ReadAllLines(f)
        Dim wires = CreateWireArray(MyArray(CurAElidx).AYagi)
        Assert.Contains("Wires: " & wires.NumWires, lines)
        ' Skips the "Wires:" line and one more line, then takes one row per wire.
        Dim rows = lines.SkipWhile(Function(l) Not l.StartsWith("Wires:")).Skip(2).Take(wires.NumWires).ToArray
        Assert.Equal(Val(wires.Wires(1).Y1.Value.ToString), Val(rows(1).Split({" "c}, StringSplitOptions.RemoveEmptyEntries)(2)), 5)
        ' Wire numbers in the file count from 1 and Driven from 0, so Driven 1 gives "2  50  1
        ' 0".
        Assert.Equal((wires.Driven + 1) & "  50  1  0", lines.Last)
        Assert.Equal(1, wires.Driven)
    End Sub

    <Fact>
    Public Sub DetailNotesSurviveSaveAndOpen()
        ThreeElement()
        Driving(Sub() Call New YagiDetails().ShowDialog(),
                Sub(f)
                    Find(Of TextBox)(f).Lines = {"Boom 2 m", "Elements 10 mm"}
                    Click(f, "OK")
                End Sub)
        Dim fn = TempFile("notes.YC6")
        SaveFile(fn)
        ' The design is cleared so the notes can only come from the file.
        StartFresh()
        LoadFile(fn)
        Assert.Equal(2, Yagi.NumDetails)
        Assert.Equal({"Boom 2 m", "Elements 10 mm"}, Yagi.Details.Take(2).ToArray)
    End Sub
End Class
