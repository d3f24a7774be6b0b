''' <summary>
''' Checks the genetic optimiser on the three-element design. Seed loads the saved settings, sets a
''' world of 10 with 4 breeders, and marks every element as variable before any run. One test judges
''' a seeded world, breeds it once and requires that the best fitness does not fall below the
''' seed's. Another saves settings entered in the options dialog and loads them back. The last
''' checks that unticking length variation in VarDiag keeps the reflector's length fixed across
''' PopulateWorld while the director still varies.
''' </summary>
Public Class GeneticTests
    Private Sub Seed()
        ThreeElement()
        genetics.NewGenLoad()
        genetics.WorldSize = 10
        genetics.BreedSize = 4
        ' One variation profile per element, each fully enabled by SetEV(True).
        ReDim genetics.CVarProf(Yagi.Noel - 1)
        For i As Integer = 0 To Yagi.Noel - 1
            genetics.CVarProf(i).SetEV(True)
        Next
        ' Startupflag is True for the first Judgement and is cleared before breeding.
        genetics.Startupflag = True
    End Sub

    <Fact>
    Public Sub OneGenerationKeepsTheBestAtLeastTheSeed()
        Seed()
        ' Four slots each, but only the first is ticked in acr, covering 144 to 148.
        Dim fto() As Single = {148, 0, 0, 0}, ffrm() As Single = {144, 0, 0, 0}, acr() As Boolean = {True, False, False, False}
        genetics.PopulateWorld()
        genetics.Judgement(fto, ffrm, acr, True)
        ' Row 0, column 0 holds the seed's fitness; column 2 is checked as gain.
        Dim seedfit As Single = genetics.YagiFit(0, 0)
        Dim seedgain As Single = genetics.YagiFit(0, 2)
        Assert.InRange(seedgain, 5.0F, 12.0F)
        genetics.Startupflag = False
        genetics.BreedEm()
        Assert.False(genetics.Cancer)
        genetics.Judgement(fto, ffrm, acr, False)
        ' Breeding must not lose the seed's fitness, both overall and in row 0.
        Assert.True(genetics.MaxFitness >= seedfit)
        Assert.True(genetics.YagiFit(0, 0) >= seedfit)
    End Sub

    <Fact>
    Public Sub ConfigSettingsSaveAndLoadBack()
        Seed()
        Driving(Sub() Call New GenOptions().ShowDialog(),
                Sub(f)
                    Find(Of NumericUpDown)(f, 0).Value = 20
                    Find(Of NumericUpDown)(f, 1).Value = 6
                    Find(Of NumTB)(f, 0).Value = 7.5
                    Find(Of NumTB)(f, 3).Value = 12
                    Find(Of ComboBox)(f, 2).SelectedIndex = 0
                    Click(f, "OK")
                End Sub)
        ' The fourth number box's value of 12 is in RefYagiFit(2) as soon as OK returns.
        Assert.Equal(12.0F, genetics.RefYagiFit(2))
        genetics.NewGenSave()
        ' WorldSize is zeroed so that only NewGenLoad can restore the value 20.
        genetics.WorldSize = 0
        genetics.NewGenLoad()
        Assert.Equal(20, genetics.WorldSize)
        Assert.Equal(6, genetics.BreedSize)
        Assert.Equal(7.5F, genetics.RLWeight)
        Assert.Equal(12.0F, genetics.GTarget)
        Assert.Equal(0, genetics.ASLLVal)
        Assert.True(genetics.NormToCurrent)
    End Sub

    <Fact>
    Public Sub UntickedLengthStaysThroughPopulateWorld()
        Seed()
        ' A Vee-Parasitic director: its droop may mutate down to twice its diameter.
        Yagi.Elem(2).EType = 1
        Yagi.Elem(2).P1 = 0.1
        Driving(Sub() Call New VarDiag().ShowDialog(),
                Sub(f)
                    ' The first check box clears ElenV for element 0 only; EPosnV stays set.
                    Find(Of CheckBox)(f, 0).Checked = False
                    Click(f, "OK")
                End Sub)
        Assert.False(genetics.CVarProf(0).ElenV)
        Assert.True(genetics.CVarProf(0).EPosnV)
        genetics.PopulateWorld()
        ' Runs 0 to WorldSize inclusive, so each of the 11 entries must keep the length.
        For i As Integer = 0 To genetics.WorldSize
            Assert.Equal(Yagi.Elem(0).ELength, genetics.YagiWorld(i).Elem(0).ELength)
        Next
        ' Row 0 is left out; at least one other row must change the director's length and droop.
        Assert.Contains(Enumerable.Range(1, genetics.WorldSize), Function(i) genetics.YagiWorld(i).Elem(2).ELength <> Yagi.Elem(2).ELength)
        Assert.Contains(Enumerable.Range(1, genetics.WorldSize), Function(i) genetics.YagiWorld(i).Elem(2).P1 <> Yagi.Elem(2).P1)
    End Sub
End Class
