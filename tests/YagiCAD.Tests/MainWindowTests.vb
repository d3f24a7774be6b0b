''' <summary>
''' Drives the main window Yagicad6 on the three-element design. Edits go through its grid, menus
''' and buttons, and changes are read back from the design in MyArray. Opened shows the window,
''' builds the design, clears the dirty flag and fills the grid. Closed clears the flag again, so
''' that Close does not prompt. EndEdit writes a grid cell and calls the window's end-edit handler
''' by reflection, as a finished edit would. The export, clipboard and view tests check that the
''' design is written out correctly.
''' </summary>
Public Class MainWindowTests
    Private Function Opened() As Yagicad6
        Dim w As New Yagicad6
        w.Show()
        ThreeElement()
        w.markdirty(False)
        ' Fills the grid from the design built just before it.
        w.LoadItemsDirect()
        Return w
    End Function

    Private Sub Closed(ByVal w As Yagicad6)
        w.markdirty(False)
        w.Close()
    End Sub

    Private Sub EndEdit(ByVal w As Yagicad6, ByVal col As Integer, ByVal row As Integer, ByVal value As Object)
        w.ElementsView.Item(col, row).Value = value
        ' The handler is non-public, so reflection is the only way to call it; without the call
        ' the cell value would never reach the design.
        GetType(Yagicad6).GetMethod("ElementsView_CellEndEdit", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
            Invoke(w, {w.ElementsView, New DataGridViewCellEventArgs(col, row)})
    End Sub

    <Fact>
    Public Sub AddAfterTheLastSpacesItOnAndDeleteKeepsTheDriven()
        Dim w = Opened()
        w.ElementsView.CurrentCell = w.ElementsView.Item(1, 2)
        w.addelemafter.PerformClick()
        Assert.Equal(4, Yagi.Noel)
        ' Row 2 is the director at 0.85, so the new element goes past it at 0.85 plus the spacing
        ' for element 3 at 144 MHz.
        Assert.Equal(0.85F + getDL6WUspace(3, 144), Yagi.Elem(3).EPosn, 4)
        Assert.Equal(0, Yagi.Elem(3).Edrv)
        w.ElementsView.CurrentCell = w.ElementsView.Item(1, 0)
        w.addelem.PerformClick()
        Assert.Equal(5, Yagi.Noel)
        ' Inserting before row 0 pushes the driven element from index 1 to index 2.
        Assert.Equal(2, finddrv(Yagi))
        w.ElementsView.CurrentCell = w.ElementsView.Item(1, 2)
        ' Row 2 is now the driven element; deleting it is refused with one message and the count
        ' stays at 5.
        Assert.Single(Driving(Sub() w.delelem.PerformClick()))
        Assert.Equal(5, Yagi.Noel)
        w.ElementsView.CurrentCell = w.ElementsView.Item(1, 0)
        w.delelem.PerformClick()
        Assert.Equal(4, Yagi.Noel)
        ' Deleting row 0 moves the driven element back to index 1.
        Assert.Equal(1, finddrv(Yagi))
        Closed(w)
    End Sub

    <Fact>
    Public Sub GridEditsChangeTheDesign()
        Dim w = Opened()
        Dim said = Driving(Sub()
        EndEdit(w, 1, 2, 0.2)
        ' Moving the director from 0.85 to 0.2 reorders the elements to 0, 0.2, 0.42, so the
        ' driven element ends up at index 2.
        Assert.Equal({0, 0.2F, 0.42F}, Yagi.Elem.Take(3).Select(Function(e) e.EPosn).ToArray)
        Assert.Equal(2, finddrv(Yagi))
        EndEdit(w, 2, 0, 1.05)
        Assert.Equal(1.05F, Yagi.Elem(0).ELength)
        EndEdit(w, 4, 0, 0.012)
        Assert.Equal(0.012F, Yagi.Elem(0).EDiam)
        EndEdit(w, 5, 0, "Copper")
        Assert.Equal(1, Yagi.Elem(0).EMaterial)
        EndEdit(w, 6, 2, ETypeTypes(3))
        Assert.Equal(3, Yagi.Elem(2).EType)
        ' Choosing type 3 resets the length to DefLVal(3) * SoL / 144 and sets P1 from POptVal.
        Assert.Equal(CSng(DefLVal(3) * SoL / 144), Yagi.Elem(2).ELength, 5)
        Assert.Equal(CSng(POptVal(3, 1) * SoL / 144), Yagi.Elem(2).P1, 5)
        EndEdit(w, 6, 2, ETypeTypes(1))
        Assert.Equal(0, Yagi.Elem(2).EType)
        EndEdit(w, 7, 0, "11")
        Assert.Equal(11, Yagi.Elem(0).ESegs)
        ' Changing segments must keep TotNumSegs equal to the recount.
        Assert.Equal(NumSegs(), Yagi.TotNumSegs)
                           End Sub)
        Assert.Empty(said)
        w.titletext.Text = New String("x"c, 50)
        ' A 50-character title is cut to 39.
        Assert.Equal(39, Yagi.Title.Length)
        Closed(w)
    End Sub

    <Fact>
    Public Sub DimensionsLabelCyclesTheUnits()
        Dim w = Opened()
        MyOptions.Dims = 3
        ' From the last setting, 3, a click wraps round to 0, metres.
        GetType(Yagicad6).GetMethod("DimsLab_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(w, {w, EventArgs.Empty})
        Assert.Equal(0, MyOptions.Dims)
        Assert.Equal("All Dimensions in Metres", w.DimsLab.Text)
        Closed(w)
    End Sub

    <Fact>
    Public Sub ExportsWriteTheirFiles()
        ThreeElement(3)
        Dim nec = TempFile("export.nec"), n4 = TempFile("export4.nec"), asc = TempFile("export.asc")
        myexport4nec2(n4, Yagi)
        Dim sy = File.ReadAllLines(n4)
        ' The SY line names driven parameter 0 of library cell 3 after its quote mark.
        Assert.Contains(sy, Function(l) l.StartsWith("SY DRVP1 = ") And l.EndsWith("' " & CurElemLibrary.ElementCell(3).Param(0).Name))
        Assert.Equal(6, sy.Count(Function(l) l.StartsWith("GW")))
        Assert.Contains(sy, Function(l) l.StartsWith("EX" & vbTab & "0" & vbTab & "0010"))
        myexportasc(asc, Yagi)
        Dim a = File.ReadAllLines(asc)
        Assert.Equal(6, a.Count(Function(l) Not l.StartsWith(";") And Not l.StartsWith("Driven")))
        ' The ASC file ends by naming wire 001 as driven, after six wire lines.
        Assert.Equal("Driven is wire no. 001", a.Last)
    End Sub

    <Fact>
    Public Sub CopyTextPutsTheDesignSheetOnTheClipboard()
        ThreeElement()
        Printcopy()
        Dim text = Clipboard.GetText()
        Assert.Contains("Three element", text)
        Assert.Contains(ETypeTypes(0), text)
    End Sub

    <Fact>
    Public Sub ViewYagiShowsEveryWireWithTheDrivenOne()
        Dim w = Opened()
        MyArray(CurAElidx).AYagi.Elem(1).EType = 3
        Dim plot As My3DPlot = Nothing
        Driving(Sub() w.ViewMenu.PerformClick(), Sub(f) plot = f)
        ' A type 3 driven element gives 6 wires in all, with wire 1 driven.
        Assert.Equal(6, plot.NumWires)
        Assert.Equal(1, plot.DrvNum)
        Closed(w)
    End Sub

    <Fact>
    Public Sub ExitAndNewAskFirstWhenUnsaved()
        Dim w = Opened()
        w.markdirty(True)
        ' Answering No to the unsaved prompt keeps the window open.
        Assert.Single(Driving(AddressOf w.Close, reply:="No"))
        Assert.True(w.Visible)
        ' Cancel at the unsaved prompt leaves the three-element design in place.
        Assert.Single(Driving(Sub() w.Newmenu.PerformClick(), reply:="Cancel"))
        Assert.Equal(3, Yagi.Noel)
        Closed(w)
    End Sub

    <Fact>
    Public Sub NewStartsAOneElementDesign()
        Dim w = Opened()
        w.Newmenu.PerformClick()
        Assert.Equal(1, Yagi.Noel)
        Assert.Equal("NONE", Yagi.Title)
        Closed(w)
    End Sub
End Class
