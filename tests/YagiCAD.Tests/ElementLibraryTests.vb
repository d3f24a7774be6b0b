''' <summary>
''' Checks the element library in two ways: the NEC deck that exportnec writes for a design whose
''' driven element is library type 3, and the library's own table sizes. The deck test reads each
''' card as fields split on spaces, checks the GW, EX and LD cards against the design's numbers,
''' then runs the engine on the deck and looks for the input-parameter section in its output. The
''' library test needs only StartFresh, and it checks that the cell count matches ETypeTypes and
''' POpts for selected cells.
''' </summary>
Public Class ElementLibraryTests
    ''' <summary>
    ''' The deck that exportnec writes: GW cards with the library's tags, segments and coordinates,
    ''' one EX on the driven element's centre segment, one LD per lossy wire, and nec2c runs it.
    ''' </summary>
    <Fact>
    Public Sub ExportedDeckHoldsTheElementsAndRuns()
        ThreeElement(3)
        Dim deck = Path.Combine(Windows.Forms.Application.StartupPath, "DIPNECIF.NEC")
        exportnec(deck, Yagi, 0, New FRange, New PRange)
        Dim cards = File.ReadAllLines(deck).Select(Function(l) l.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)).ToList()
        Dim gw = cards.Where(Function(c) c(0) = "GW").ToList()
        Assert.Equal(6, gw.Count)
        ' reflector (tag 1), folded driven element (tags 10 to 13), director (tag 21)
        Assert.Equal({"1", "10", "11", "12", "13", "21"}, gw.Select(Function(c) c(1)).ToArray())
        ' The driven wire's segment count comes from ASegs for its 0.98 length, and the tag 10
        ' card must carry it.
        Dim segs As Integer = ASegs(0.98)
        Assert.Equal(segs.ToString, gw(1)(2))
        ' The x position is 0.42, and the end at -0.49 is half of the 0.98 length.
        Assert.Equal(0.42, Val(gw(1)(3)), 5)
        Assert.Equal(-0.49, Val(gw(1)(4)), 5)
        ' The tag 11 wire is offset from tag 10 by the element's P1.
        Assert.Equal(Val(gw(1)(5)) + Yagi.Elem(1).P1, Val(gw(2)(5)), 5)
        ' Field 9 of the reflector's card is 0.005, half of the 0.01 diameter.
        Assert.Equal(0.005, Val(gw(0)(9)), 6)
        Dim ex = cards.Single(Function(c) c(0) = "EX")
        ' The feed is on tag 10's centre segment: (segs + 1) \ 2, so 21 segments would give
        ' segment 11.
        Assert.Equal({"0", "10", ((segs + 1) \ 2).ToString}, ex.Skip(1).Take(3).ToArray())
        Dim ld = cards.Where(Function(c) c(0) = "LD").ToList()
        Assert.Equal(6, ld.Count)
        Assert.All(ld, Sub(c) Assert.Equal(37700000.0, Val(c(5))))
        Assert.Equal(0, runnec())
        Assert.Contains("ANTENNA INPUT PARAMETERS", File.ReadAllText(Path.Combine(Windows.Forms.Application.StartupPath, "DIPNECOF.TXT")))
    End Sub

    <Fact>
    Public Sub LibraryCellsFitTheirCallers()
        StartFresh()
        With CurElemLibrary
            ' Requires at least 8 cells, one distinct ETypeTypes name per cell.
            Assert.True(.NumElementCells >= 8)
            Assert.Equal(.NumElementCells, ETypeTypes.Length)
            Assert.Equal(.NumElementCells, ETypeTypes.Distinct().Count())
            Assert.True(.ElementCell(0).NumControlCards > 0 And .ElementCell(0).NumOptParams = 0)
            Assert.Contains(.ElementCell.Take(.NumElementCells), Function(c) c.NumControlCards = 0)
            ' Cells 3, 6 and 7 must each have a POpts value of 1 and one loss card per wire.
            For Each t In {3, 6, 7}
                Assert.Equal(1, POpts(t))
                Assert.Equal(.ElementCell(t).NumWires, .ElementCell(t).NumLossCards)
            Next
        End With
    End Sub
End Class
