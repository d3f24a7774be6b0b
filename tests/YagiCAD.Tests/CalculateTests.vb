''' <summary>
''' Checks the program's calculations on the shared three-element 144 MHz design. It covers the
''' gain, front-to-back and impedance run, the pattern, the frequency and overall sweeps, the gain
''' optimiser, the convergence plot, average gain, the far-field table and the antenna temperature
''' form. Each test rebuilds the design with ThreeElement, so nothing carries over from an earlier
''' test. Dialogs that a call opens are answered through Driving, which returns the message-box
''' texts in the order they appeared. Results are checked against wide ranges rather than exact
''' values.
''' </summary>
Public Class CalculateTests
    ''' <summary>
    ''' Builds the answer for a frequency-range dialog: the first number box gets the start, the
    ''' second the end, then OK is queued. For example, Range(140, 150) gives a 140 to 150 range.
    ''' </summary>
    Private Function Range(ByVal ffrom As Single, ByVal fto As Single) As Action(Of Form)
        Return Sub(f)
                   Find(Of NumTB)(f, 0).Value = ffrom
                   Find(Of NumTB)(f, 1).Value = fto
                   Click(f, "OK")
               End Sub
    End Function

    <Fact>
    Public Sub BasicGivesGainFrontToBackAndImpedance()
        ThreeElement()
        nec2bcalc(MyArray(CurAElidx).AYagi)
        With Yagi
            Assert.InRange(.GAINDB, 6.0F, 10.0F)
            Assert.InRange(.FBRDB, 5.0F, 40.0F)
            Assert.InRange(.REALZ, 5.0F, 60.0F)
            Assert.InRange(.EFF, 90.0F, 100.0F)
        End With
        ' An engine that cannot be started is reported as an error, not a crash.
        Dim engine = Path.Combine(Windows.Forms.Application.StartupPath, "nec2++.exe")
        ' Clearing the execute bit makes starting the engine fail; the Finally block below
        ' restores it so that later tests can run the engine again.
        Process.Start("chmod", "-x " & engine).WaitForExit()
        Try
            Dim said = Driving(Sub() nec2bcalc(MyArray(CurAElidx).AYagi))
            Assert.StartsWith("Exception : ", said(0))
            Assert.StartsWith("Nec Returned Error no. ", said(1))
        Finally
            Process.Start("chmod", "+x " & engine).WaitForExit()
        End Try
    End Sub

    <Fact>
    Public Sub PatternPeaksForward()
        ThreeElement()
        Dim p As Pattern
        ' ReDim to 36 gives 37 slots, indexes 0 to 36, beside NSteps of 36.
        ReDim p.E.PatterndB(36) : p.E.Range.NSteps = 36
        ReDim p.H.PatterndB(36) : p.H.Range.NSteps = 36
        Assert.True(getnec2pattern(Yagi, p))
        Assert.InRange(p.E.MaxGain, 6.0F, 10.0F)
        Assert.InRange(p.E.Beamwidth, 30.0F, 120.0F)
    End Sub

    <Fact>
    Public Sub SweepRunsOverTheRangeAndRefusesAReversedOne()
        ThreeElement()
        Dim s As Sweep
        ReDim s.SweepData(10) : s.Range.NSteps = 10
        ' A forward range of 140 to 150 must run without raising any message box.
        Assert.True(Driving(Function() getnec2sweep(Yagi, s), Range(140, 150)).Count = 0)
        ' With ten steps over 140 to 150, the step is (150 - 140) / 10 = 1.0, compared to 4
        ' decimals.
        Assert.Equal(1.0F, s.Range.SSize, 4)
        Assert.All(s.SweepData, Sub(d) Assert.InRange(d.G, 3.0F, 12.0F))
        Dim refused As Boolean = True
        ' refused is overwritten by the job; the reversed range of 150 to 140 must make
        ' getnec2sweep return False and show exactly one message.
        Dim said = Driving(Sub() refused = Not getnec2sweep(Yagi, s), Range(150, 140))
        Assert.True(refused)
        Assert.Single(said)
    End Sub

    <Fact>
    Public Sub OverallWithGammaMatchIsNearOneAtTheDesignFrequency()
        ThreeElement()
        nec2bcalc(MyArray(CurAElidx).AYagi)
        ' Sets a GAMMA match through the dialog before sweeping, so the overall sweep includes the
        ' match.
        Driving(Sub() Call New matchme With {.Title = "", .Match = "DIRECT"}.ShowDialog(),
                Sub(f)
                    Find(Of ComboBox)(f).SelectedItem = "GAMMA"
                    Find(Of NumTB)(f, 0).Value = 50
                    Find(Of NumTB)(f, 1).Value = 0.006
                    Find(Of NumTB)(f, 2).Value = 0.04
                    Click(f, "OK")
                End Sub)
        Dim s As Sweep
        ReDim s.SweepData(10) : s.Range.NSteps = 10
        ' With 10 steps over 139 to 149, each step is 1 MHz, so SweepData(5) lands on 139 + 5 =
        ' 144, the design frequency, and SweepData(0) lands 5 MHz below it.
        Driving(Function() getnec2overall(Yagi, s), Range(139, 149))
        Assert.InRange(s.SweepData(5).VS, 1.0F, 1.1F)
        Assert.True(s.SweepData(0).VS > s.SweepData(5).VS)
    End Sub

    <Fact>
    Public Sub GainOptimiserDoesNotLoseGain()
        ThreeElement()
        nec2bcalc(MyArray(CurAElidx).AYagi)
        Dim before = Yagi.GAINDB
        Driving(AddressOf GMAX, Sub(f)
                                    Find(Of ComboBox)(f).SelectedIndex = 2
                                    Click(f, "Go")
                                End Sub)
        ' Recalculates so that GAINDB reflects the elements the optimiser left in place.
        nec2bcalc(MyArray(CurAElidx).AYagi)
        Assert.True(Yagi.GAINDB >= before)
        ' The director started at 0.93 in ThreeElement, so the optimiser must have moved it.
        Assert.NotEqual(0.93F, Yagi.Elem(2).ELength)
    End Sub

    <Fact>
    Public Sub ConvergencePlotsTwentySixRuns()
        ThreeElement()
        Dim plot As genplot = Nothing
        ' The answer only captures the plot form; on the next tick Driving finds it already
        ' answered and closes it.
        Driving(AddressOf convtest, Sub(f) plot = f)
        Assert.Contains("Convergence", plot.Heading)
        Assert.InRange(plot.XY1.MaxVertical, 5.0F, 20.0F)
    End Sub

    <Fact>
    Public Sub LosslessAverageGainIsAboveTheLossyOne()
        ThreeElement()
        ' Single demands exactly one message box from each AGT run.
        Dim lossy = Driving(Sub() AGT(False)).Single
        Dim lossless = Driving(Sub() AGT(True)).Single
        ' Takes the number that follows the first '=' in the message.
        Dim g = Function(s As String) CDbl(s.Split("="c)(1))
        Assert.InRange(g(lossy), 0.9, 1.0)
        Assert.True(g(lossless) > g(lossy))
    End Sub

    <Fact>
    Public Sub FarFieldTableHoldsTheWholeSphere()
        ThreeElement()
        Dim f = TempFile("fftab.txt")
        savefftab(f)
        Dim lines = File.ReadAllLines(f)
        ' The table must hold 181 azimuth blocks, and the first is headed at 90 deg.
        Assert.Equal(181, lines.Count(Function(l) l.StartsWith("Azimuth Pattern")))
        Assert.EndsWith("=  90 deg", lines.First(Function(l) l.StartsWith("Azimuth Pattern")))
        ' Skips to the elevation 0 header, then passes it and the next line; the line after that
        ' is the first data row, and its fourth field must lie in the same 6 to 10 band as GAINDB.
        Dim front = lines.SkipWhile(Function(l) Not l.Contains("Elevation angle =   0")).Skip(2).First
        Assert.InRange(Val(front.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)(3)), 6.0, 10.0)
    End Sub

    <Fact>
    Public Sub AntennaTemperatureAgreesForSteps1And2()
        ThreeElement()
        Dim avg = Function(stp As Integer) As String
                      Dim form As New YPTForm
                      form.Show()
                      ' Finds StepSVal's position in the form's NumericUpDown list, so that Find
                      ' with that index returns the same control.
                      Find(Of NumericUpDown)(form, Array.IndexOf(All(Of NumericUpDown)(form).ToArray, All(Of NumericUpDown)(form).First(Function(c) c.Name = "StepSVal"))).Value = stp
                      All(Of Button)(form).First(Function(b) b.Text = "Calculate").PerformClick()
                      Dim text = All(Of TextBox)(form).First(Function(t) t.Name = "ResultBox").Text
                      form.Close()
                      ' Keeps the four characters that follow the average-gain label.
                      Return text.Split({"Pattern Average Gain = "}, StringSplitOptions.None)(1).Substring(0, 4)
                  End Function
        Dim one = avg(1)
        Assert.InRange(Val(one), 0.95, 1.0)
        ' Steps 1 and 2 must print the same four-character value.
        Assert.Equal(one, avg(2))
    End Sub
End Class
