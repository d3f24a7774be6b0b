''' <summary>
''' Toolbox > Options: shows and sets every MyOptions field. OK writes yagicad6.opt in the program
''' folder in the order OptLoad reads it and brings the design's BCF up to date.
''' </summary>
Public Class YCOptDialog
    Inherits Form

    ''' <summary>
    ''' Each control is built from MyOptions when the form is created. Pick and Steps clamp stored
    ''' values into range, so an out-of-range option shows as the nearest entry.
    ''' </summary>
    Private BoomCB As ComboBox = Pick({"NBS", "GE3SEK/DL6WU", "Custom"}, MyOptions.boomopt)
    Private CustBCFTB As New NumTB With {.Value = MyOptions.CustBCF}
    Private ScaleCB As ComboBox = Pick({"Diameters scale with lengths", "Diameters stay as built", "Effective diameter"}, MyOptions.ScaleOpt)
    Private GainCB As ComboBox = Pick({"dBd", "dBi"}, MyOptions.gainopt)
    Private DimsCB As ComboBox = Pick({"Metres", "Inches", "Wavelengths", "mm"}, MyOptions.Dims)
    ''' <summary>
    ''' Steps clamps the value into min..max before assigning it, since a NumericUpDown does not
    ''' accept a Value outside its range.
    ''' </summary>
    Private SweepUD As NumericUpDown = Steps(MyOptions.nosweep, 2, 500)
    Private OverallUD As NumericUpDown = Steps(MyOptions.nooverall, 2, 500)
    Private PatternUD As NumericUpDown = Steps(MyOptions.nopattern, 2, 720)
    Private AutoQDCB As New CheckBox With {.Text = "Auto QD", .Checked = MyOptions.AutoQD, .AutoSize = True}
    Private EKCB As New CheckBox With {.Text = "EK card for short segments", .Checked = MyOptions.EKCheck, .AutoSize = True}
    Private TimeoutUD As NumericUpDown = Steps(MyOptions.NecTOOpt, 1000, 10000000)
    ''' <summary>
    ''' Offers the odd counts 5, 7 up to 123, sixty items. A stored count maps to index (n-5)\2; for
    ''' example, 21 gives 8, and an even 22 also gives 8, so it shows 21.
    ''' </summary>
    Private SegsCB As ComboBox = Pick(Enumerable.Range(0, 60).Select(Function(i) (5 + 2 * i).ToString).ToArray, (MyOptions.DefESegsOpt - 5) \ 2)
    Private NecCB As ComboBox = Pick({"nec2++.exe", "NEC42W64CL.EXE", "MiniNEC3W64CL.EXE", "necrun.cmd", "NEC5CL_x13.EXE"}, MyOptions.NecType)
    Private GraphCB As ComboBox = Pick({"Logarithmic", "Linear"}, MyOptions.GraphStyleOpt)
    Private G3dBCB As New CheckBox With {.Text = "Show 3 dB circle", .Checked = MyOptions.Graph3dB, .AutoSize = True}
    Private FloorUD As NumericUpDown = Steps(MyOptions.SLFloor, 1, 200)
    Private WithEvents OKBut As New Button With {.Text = "OK"}

    Public Sub New()
        Text = "Options"
        FormBorderStyle = FormBorderStyle.FixedDialog
        Dim layout As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .AutoSize = True}
        ' Each row pairs label text with its control. An empty text leaves column 0 blank for
        ' check boxes that carry their own text.
        Dim rows As Object(,) = {{"Boom correction", BoomCB}, {"Custom BCF", CustBCFTB}, {"Scale tool", ScaleCB}, {"Gain", GainCB},
            {"Dimensions", DimsCB}, {"Sweep steps", SweepUD}, {"Overall steps", OverallUD}, {"Pattern steps", PatternUD},
            {"", AutoQDCB}, {"", EKCB}, {"NEC time-out (ms)", TimeoutUD}, {"Segments per half wave", SegsCB},
            {"NEC engine", NecCB}, {"Polar plot", GraphCB}, {"", G3dBCB}, {"Plot floor (dB)", FloorUD}}
        For i As Integer = 0 To rows.GetUpperBound(0)
            layout.Controls.Add(New Label With {.Text = rows(i, 0), .AutoSize = True, .Anchor = AnchorStyles.Left})
            layout.Controls.Add(rows(i, 1))
        Next
        Dim CancelBut As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
        layout.Controls.Add(OKBut)
        layout.Controls.Add(CancelBut)
        Controls.Add(layout)
        AutoSize = True
        AcceptButton = OKBut
        CancelButton = CancelBut
    End Sub

    ''' <summary>
    ''' Clamps the index into 0..Length-1. For example, a boomopt of 7 with three items selects
    ''' Custom.
    ''' </summary>
    Private Shared Function Pick(ByVal items() As String, ByVal index As Integer) As ComboBox
        Dim cb As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 200}
        cb.Items.AddRange(items)
        cb.SelectedIndex = Math.Max(0, Math.Min(index, items.Length - 1))
        Return cb
    End Function

    Private Shared Function Steps(ByVal value As Integer, ByVal min As Integer, ByVal max As Integer) As NumericUpDown
        Return New NumericUpDown With {.Minimum = min, .Maximum = max, .Value = Math.Max(min, Math.Min(value, max)), .Width = 200}
    End Function

    Private Sub OKBut_Click(sender As Object, e As EventArgs) Handles OKBut.Click
        With MyOptions
            ' Every combo stores its SelectedIndex except segments, which stores the shown number
            ' through CInt(SelectedItem).
            .boomopt = BoomCB.SelectedIndex
            .CustBCF = CustBCFTB.Value
            .ScaleOpt = ScaleCB.SelectedIndex
            .gainopt = GainCB.SelectedIndex
            .Dims = DimsCB.SelectedIndex
            .nosweep = SweepUD.Value
            .nooverall = OverallUD.Value
            .nopattern = PatternUD.Value
            .AutoQD = AutoQDCB.Checked
            .EKCheck = EKCB.Checked
            .NecTOOpt = TimeoutUD.Value
            .DefESegsOpt = CInt(SegsCB.SelectedItem)
            .NecType = NecCB.SelectedIndex
            .GraphStyleOpt = GraphCB.SelectedIndex
            .Graph3dB = G3dBCB.Checked
            .SLFloor = FloorUD.Value
        End With
        ' The options are saved, then updateBCF runs with the new boomopt and CustBCF already in
        ' MyOptions.
        OptSave()
        updateBCF()
        DialogResult = DialogResult.OK
    End Sub

    ''' <summary>
    ''' Writes the options in OptLoad's order: a header it discards, the fields Input reads, and
    ''' CustBCF on its own line for SInput.
    ''' </summary>
    Public Shared Sub OptSave()
        ' Output mode creates or empties the file, so every save replaces it whole.
        FileOpen(1, IO.Path.Combine(Application.StartupPath, "yagicad6.opt"), OpenMode.Output)
        With MyOptions
            ' WriteLine writes comma-separated fields with the string quoted and Booleans as
            ' #TRUE# or #FALSE#, the form Input reads. The field order must match OptLoad's reads.
            WriteLine(1, "YagiCAD options", .boomopt, .ScaleOpt, .gainopt, .Dims, .nosweep, .nooverall, .nopattern, .AutoQD, .EKCheck,
                      .NecTOOpt, .DefESegsOpt, .NecType, .GraphStyleOpt, .Graph3dB, .SLFloor)
            ' CustBCF goes on its own line after the record, passed through C2D as EZfiles does
            ' for its numbers.
            Printcr(1, C2D(.CustBCF.ToString))
        End With
        FileClose(1)
    End Sub
End Class
