''' <summary>
''' File > Export > EZNEC (Limited). EZNEC's own file layout can't be had here, so this writes a
''' plain text model description with its fields: title, frequency, units, ground, one wire a line
''' and the source. Limited: no loads from library control cards, no match network, no boom.
''' </summary>
Module EZfiles
    Public Sub SaveEZ(ByVal filename As String)
        Dim wires As WireArray = CreateWireArray(MyArray(CurAElidx).AYagi)
        If wires.NumSegs > maxseg Then MsgBox("Max Segments exceeded, Maximum allowed = " & maxseg.ToString, MsgBoxStyle.Critical) : Exit Sub
        If wires.NumLoads > 10000 Then MsgBox("Max Loads exceeded, Maximum allowed = " & (10000).ToString, MsgBoxStyle.Critical) : Exit Sub
        If filename = "" Then Exit Sub
        FileOpen(1, filename, OpenMode.Output)
        Printcr(1, "; EZNEC model description (Limited), plain text written by YagiCAD, not EZNEC's own file layout")
        Printcr(1, "Title: " & MyArray(CurAElidx).AYagi.Title)
        Printcr(1, "Frequency: " & C2D(MyArray(CurAElidx).AYagi.FREQ.ToString) & " MHz")
        Printcr(1, "Units: Metres")
        Printcr(1, "Ground: Free Space")
        Printcr(1, "Wires: " & wires.NumWires)
        Printcr(1, "; No. X1 Y1 Z1 X2 Y2 Z2 Diameter Segs Conductivity(S/m, 0 = lossless)")
        For i As Integer = 0 To wires.NumWires - 1
            With wires.Wires(i)
                Printcr(1, (i + 1) & "  " & String.Join("  ", Array.ConvertAll({ .X1.Value, .Y1.Value, .Z1.Value, .X2.Value, .Y2.Value, .Z2.Value, 2 * .Rad.Value},
                    Function(v) C2D(v.ToString("##0.000000")))) & "  " & .Segs.Value & "  " & C2D(.Cond.ToString))
            End With
        Next
        Printcr(1, "Sources: 1")
        Printcr(1, "; Wire  Position(% from end 1)  Amplitude(V)  Phase(deg)")
        Printcr(1, (wires.Driven + 1) & "  50  1  0")
        FileClose(1)
    End Sub
End Module
