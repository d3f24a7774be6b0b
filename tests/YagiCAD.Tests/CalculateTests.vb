Public Class CalculateTests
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
    End Sub
End Class
