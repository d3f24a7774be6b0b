''' <summary>
''' Help > Element Library: a read-only view of CurElemLibrary, the cells above and the selected
''' cell's wires and cards, each field shown as its formula.
''' </summary>
Public Class ElViewer
    Inherits Form

    ''' <summary>
    ''' CellList holds one summary line per element cell, in the same order as
    ''' CurElemLibrary.ElementCell. Its SelectedIndex therefore doubles as the cell index that
    ''' CellList_SelectedIndexChanged reads.
    ''' </summary>
    Private WithEvents CellList As New ListBox With {.Dock = DockStyle.Top, .Height = 160, .Font = New Font(FontFamily.GenericMonospace, 9)}
    Private Detail As New TextBox With {.Dock = DockStyle.Fill, .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .WordWrap = False, .Font = New Font(FontFamily.GenericMonospace, 9)}

    Public Sub New()
        Text = "Element Library"
        ClientSize = New Size(760, 480)
        ' Detail is added before CellList. With docking, the control added later docks first, so
        ' CellList takes the top 160 pixels and Detail fills only what is left below it.
        Controls.Add(Detail)
        Controls.Add(CellList)
    End Sub

    Private Sub ElViewer_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        CellList.Items.Clear()
        For i As Integer = 0 To CurElemLibrary.NumElementCells - 1
            With CurElemLibrary.ElementCell(i)
                ' Index is right-aligned in two places and the name left-padded to 14, so the L=
                ' columns line up in the monospaced font.
                Dim line As String = String.Format("{0,2} {1,-14} L={2}", i, .ElementDet.Name, .ElementDet.DefVal)
                For p As Integer = 0 To .NumOptParams - 1
                    line &= String.Format("  P{0} {1}={2}", p + 1, .Param(p).Name, .Param(p).DefVal)
                Next
                line &= String.Format("  wires {0}, control cards {1}, loss cards {2}", .NumWires, .NumControlCards, .NumLossCards)
                If .NumControlCards = 0 Then line &= "  (parasitic only)"
                CellList.Items.Add(line)
            End With
        Next
        ' Selecting index 0 raises SelectedIndexChanged, so the first cell's wires and cards show
        ' without a click. An empty library leaves Detail blank.
        If CellList.Items.Count > 0 Then CellList.SelectedIndex = 0
    End Sub

    Private Sub CellList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CellList.SelectedIndexChanged
        ' SelectedIndex is -1 after Items.Clear on a later Shown, or when nothing is selected, and
        ' there is no cell to show then.
        If CellList.SelectedIndex < 0 Then Exit Sub
        Dim s As New Text.StringBuilder
        With CurElemLibrary.ElementCell(CellList.SelectedIndex)
            For w As Integer = 0 To .NumWires - 1
                With .Wires(w)
                    ' Each wire field holds a token whose Tokid indexes the cell's Symbols table.
                    ' The row shows that symbol's formula text in the order tag, segs, both ends
                    ' and radius, not a number.
                    s.AppendLine("GW " & String.Join("  ", Array.ConvertAll({ .tag, .Segs, .X1, .Y1, .Z1, .X2, .Y2, .Z2, .Rad},
                        Function(f) CurElemLibrary.ElementCell(CellList.SelectedIndex).Symbols(f.Tokid).FuncString)))
                End With
            Next
            ' Only the first NumControlCards and NumLossCards entries count, control cards before
            ' loss cards. Each field is shown as a formula through Symbols by TokNum.
            For Each c As Card In .ControlCard.Take(.NumControlCards).Concat(.LossCard.Take(.NumLossCards))
                s.AppendLine(String.Join("  ", c.Fields.Select(Function(f) CurElemLibrary.ElementCell(CellList.SelectedIndex).Symbols(f.TokNum).FuncString)))
            Next
        End With
        Detail.Text = s.ToString
    End Sub
End Class
