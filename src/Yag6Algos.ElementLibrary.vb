Partial Module Yag6Algos

    ''' <summary>
    ''' The plain straight element, kept as type 0 when the library file can't be read.
    ''' </summary>
    Private ReadOnly DefaultCell() As String = {
        "EL Straight 0.47",
        "GW TAG asegs(LENGTH) XCENT+XOFFSET YCENT-LENGTH/2 ZCENT XCENT+XOFFSET YCENT+LENGTH/2 ZCENT DIAM/2",
        "EX 0 TAG (asegs(LENGTH)+1)/2 0 1 0",
        "LD 5 TAG 0 0 ECOND"}

    ''' <summary>
    ''' Loads CurElemLibrary afresh from yagicad6.lib in the program folder. A missing or bad file is
    ''' reported and leaves the straight element alone as type 0.
    ''' </summary>
    Public Sub ELibLoad()
        ' The library is always read from the program folder, whatever the current directory is.
        Dim libfile As String = IO.Path.Combine(Application.StartupPath, "yagicad6.lib")
        Try
            ELibParse(IO.File.ReadAllLines(libfile))
            ' An empty or comment-only file parses without error but defines no cells, so throwing
            ' here sends it to the same fallback as a read or parse failure.
            If CurElemLibrary.NumElementCells = 0 Then Throw New Exception("no elements")
        Catch ex As Exception
            MsgBox("Problem with element library " & libfile & " - " & ex.Message & vbCrLf & "Only the Straight element is available.", MsgBoxStyle.Exclamation)
            ' The fallback goes through the same parser, so the straight element ends up as cell 0
            ' with its symbols built exactly as a file entry would be.
            ELibParse(DefaultCell)
        End Try
    End Sub

    ''' <summary>
    ''' Every card line must follow an EL line, because n starts at -1 and only an EL line sets it;
    ''' ELibLoad catches the resulting index error.
    ''' </summary>
    Public Sub ELibParse(ByVal lines() As String)
        Dim n As Integer = -1
        CurElemLibrary.NumElementCells = 0
        ' Reallocating discards all earlier cells, so each load replaces the library rather than
        ' adding to it.
        CurElemLibrary.ElementCell = New ElementDescription(maxElLib - 1) {}
        For Each libline As String In lines
            Dim f() As String = StripComment(libline).Split(mydelims.ToCharArray, StringSplitOptions.RemoveEmptyEntries)
            If f.Length = 0 Then Continue For
            If f(0).ToUpper = "EL" Then
                ' Cells are numbered in the order their EL lines appear, and later card lines go
                ' to the most recent one.
                n = CurElemLibrary.NumElementCells
                CurElemLibrary.NumElementCells += 1
                With CurElemLibrary.ElementCell(n)
                    .ElementIndex = n
                    .ElementDet.Name = f(1)
                    .ElementDet.DefVal = Val(f(2))
                    ' Optional parameters come as name/value pairs after the name and default. "EL
                    ' Straight 0.47" has 3 fields, giving (3-3)\2 = 0; with 6 fields, (6-3)\2 = 1
                    ' and the sixth field is ignored.
                    .NumOptParams = (f.Length - 3) \ 2
                    ' Each cell gets its own fresh arrays, so cards and symbols are never shared
                    ' between cells.
                    .Param = New PNameDef(maxParams - 1) {}
                    For p As Integer = 0 To .NumOptParams - 1
                        .Param(p).Name = f(3 + 2 * p)
                        .Param(p).DefVal = Val(f(4 + 2 * p))
                    Next
                    .Wires = New GWire(maxGeom - 1) {}
                    .ControlCard = New Card(maxCont - 1) {}
                    .LossCard = New Card(maxLosses - 1) {}
                    .Symbols = New Token(maxSybs - 1) {}
                End With
                ' The EL line only opens the cell and adds no card of its own.
                Continue For
            End If
            With CurElemLibrary.ElementCell(n)
                Select Case f(0).ToUpper
                    Case "GW"
                        ' Each wire field holds the index of a symbol, not a number. Tag and
                        ' segment count are integers and the coordinates and radius are reals, so
                        ' a GW line needs at least ten fields.
                        .Wires(.NumWires).tag.Tokid = AddSymbol(CurElemLibrary.ElementCell(n), f(1), TokenType.vsint)
                        .Wires(.NumWires).Segs.Tokid = AddSymbol(CurElemLibrary.ElementCell(n), f(2), TokenType.vsint)
                        .Wires(.NumWires).X1.Tokid = AddSymbol(CurElemLibrary.ElementCell(n), f(3), TokenType.vsreal)
                        .Wires(.NumWires).Y1.Tokid = AddSymbol(CurElemLibrary.ElementCell(n), f(4), TokenType.vsreal)
                        .Wires(.NumWires).Z1.Tokid = AddSymbol(CurElemLibrary.ElementCell(n), f(5), TokenType.vsreal)
                        .Wires(.NumWires).X2.Tokid = AddSymbol(CurElemLibrary.ElementCell(n), f(6), TokenType.vsreal)
                        .Wires(.NumWires).Y2.Tokid = AddSymbol(CurElemLibrary.ElementCell(n), f(7), TokenType.vsreal)
                        .Wires(.NumWires).Z2.Tokid = AddSymbol(CurElemLibrary.ElementCell(n), f(8), TokenType.vsreal)
                        .Wires(.NumWires).Rad.Tokid = AddSymbol(CurElemLibrary.ElementCell(n), f(9), TokenType.vsreal)
                        .NumWires += 1
                    Case "LD"
                        .LossCard(.NumLossCards) = LibCard(CurElemLibrary.ElementCell(n), f)
                        .NumLossCards += 1
                    Case Else
                        .ControlCard(.NumControlCards) = LibCard(CurElemLibrary.ElementCell(n), f)
                        .NumControlCards += 1
                End Select
            End With
        Next
    End Sub

    ''' <summary>
    ''' A card whose field 0 is its mnemonic as a literal; fields 1 to 4 are integers, the rest reals.
    ''' </summary>
    Private Function LibCard(ByRef cell As ElementDescription, ByVal f() As String) As Card
        Dim c As New Card(f.Length)
        ' The mnemonic is registered as a symbol too, so a card is rebuilt entirely from symbol
        ' indices.
        c.Fields(0).TokNum = AddSymbol(cell, f(0), 0)
        For i As Integer = 1 To f.Length - 1
            ' For "LD 5 TAG 0 0 ECOND", fields 5, TAG, 0 and 0 are integers and ECOND is a real.
            c.Fields(i).TokNum = AddSymbol(cell, f(i), If(i <= 4, TokenType.vsint, TokenType.vsreal))
        Next
        Return c
    End Function

    ''' <summary>
    ''' Returns the index of the cell's symbol for this formula and type, adding it when new.
    ''' </summary>
    Private Function AddSymbol(ByRef cell As ElementDescription, ByVal formula As String, ByVal ttype As Integer) As Integer
        ' Symbols are shared only when both text and type match. "TAG" used as an integer in GW
        ' and EX gives one symbol, while "0" as an integer and as a real gives two.
        For i As Integer = 0 To cell.NumSymbols - 1
            If cell.Symbols(i).FuncString = formula And cell.Symbols(i).TokType = ttype Then Return i
        Next
        ' The cell is passed ByRef, so the new symbol and the raised NumSymbols stay in the
        ' library cell.
        cell.Symbols(cell.NumSymbols).FuncString = formula
        cell.Symbols(cell.NumSymbols).TokType = ttype
        cell.Symbols(cell.NumSymbols).LitString = formula
        cell.NumSymbols += 1
        Return cell.NumSymbols - 1
    End Function

End Module
