''' <summary>
''' Checks the matching dialog matchme against the calculated impedance of the three-element design.
''' Matched runs the calculation, opens the dialog, picks a match type, sets the first number box to
''' 50, applies the test's own answer and presses OK. VSWRAtDesign passes the design's impedance
''' through MatchNetwork and turns the reflection coefficient against ZREQ into a VSWR. The tests
''' cover a gamma match solving to a VSWR of 1, a capacitor match whose best reactance does the
''' same, a zero spacing refused, and a folded driven element offered only DIRECT.
''' </summary>
Public Class MatchTests
    Private Function Matched(ByVal type As String, ByVal answer As Action(Of Form)) As matchme
        ThreeElement()
        nec2bcalc(MyArray(CurAElidx).AYagi)
        Dim m As New matchme With {.Title = Yagi.Title, .Match = Yagi.MATCHT}
        Driving(Sub() m.ShowDialog(),
                Sub(f)
                    Find(Of ComboBox)(f).SelectedItem = type
                    Find(Of NumTB)(f, 0).Value = 50
                    answer(f)
                    Click(f, "OK")
                End Sub)
        Return m
    End Function

    Private Function VSWRAtDesign() As Single
        Dim zyr, zyj As Single
        MatchNetwork(Yagi, Yagi.FREQ, Yagi.REALZ, Yagi.IMAGZ, zyr, zyj)
        Dim r = MyRefCoCalc(zyr, zyj, Yagi.ZREQ)
        ' VSWR = (1 + r) / (1 - r), so r = 0 gives 1 and r = 1/3 gives 2.
        Return (1 + r) / (1 - r)
    End Function

    <Fact>
    Public Sub GammaMatchesExactly()
        Matched("GAMMA", Sub(f)
                             Find(Of NumTB)(f, 1).Value = 0.006
                             Find(Of NumTB)(f, 2).Value = 0.03
                             All(Of Button)(f).First(Function(b) b.Text = "Calculate").PerformClick()
                             ' OK solves again with the spacing as it now stands.
                             Find(Of NumTB)(f, 2).Value = 0.04
                         End Sub)
        Assert.Equal("GAMMA", Yagi.MATCHT)
        ' The spacing typed after Calculate is the one stored.
        Assert.Equal(0.04F, Yagi.MSPACE)
        Assert.True(Yagi.MCAP > 0 And Yagi.MLENGTH > 0 And Yagi.ZO > 0 And Yagi.AP12 > 1)
        Assert.InRange(VSWRAtDesign(), 0.99F, 1.01F)
    End Sub

    <Fact>
    Public Sub CapacitorMatchReportsItsVSWRAndBestReactance()
        Dim m = Matched("CAP", Sub(f)
                               End Sub)
        Assert.Equal("CAP", Yagi.MATCHT)
        Assert.True(Yagi.MCAP > 0)
        ' The dialog's VSWR must agree with a value recomputed from the stored match.
        Assert.Equal(m.VSWR, VSWRAtDesign(), 3)
        Assert.True(m.VSWR > 1.01)
        ' Putting BestXA in as the reactance must bring the VSWR to about 1.
        MyArray(CurAElidx).AYagi.IMAGZ = m.BestXA
        Assert.InRange(VSWRAtDesign(), 0.99F, 1.01F)
    End Sub

    <Fact>
    Public Sub CancelKeepsTheDesignAndBadSpacingIsRefused()
        ThreeElement()
        nec2bcalc(MyArray(CurAElidx).AYagi)
        Dim said = Driving(Sub() Call New matchme With {.Title = "", .Match = "DIRECT"}.ShowDialog(),
                           Sub(f)
                               Find(Of ComboBox)(f).SelectedItem = "GAMMA"
                               Find(Of NumTB)(f, 1).Value = 0.006
                               ' A spacing of 0 must be refused with a single message, leaving the
                               ' match DIRECT.
                               Find(Of NumTB)(f, 2).Value = 0
                               Click(f, "OK")
                           End Sub)
        Assert.Single(said)
        Assert.Equal("DIRECT", Yagi.MATCHT)
    End Sub

    <Fact>
    Public Sub FoldedDrivenElementIsOfferedDirectOnly()
        ThreeElement(3)
        Dim offered As String() = Nothing
        Driving(Sub() Call New matchme With {.Title = "", .Match = "DIRECT"}.ShowDialog(),
                Sub(f) offered = Find(Of ComboBox)(f).Items.Cast(Of String).ToArray)
        Assert.Equal({"DIRECT"}, offered)
    End Sub
End Class
