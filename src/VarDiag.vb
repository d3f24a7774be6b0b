''' <summary>
''' OWA Overall > Select Evolvers: per element of the design, which of length, position, P1 and P2
''' the optimiser may change (genetics.CVarProf).
''' </summary>
Public Class VarDiag
    Inherits Form

    ''' <summary>
    ''' Five columns per row: an element label and four check boxes. The first row holds the
    ''' headers.
    ''' </summary>
    Private Rows As New TableLayoutPanel With {.ColumnCount = 5, .AutoSize = True, .Dock = DockStyle.Top}
    Private WithEvents OKBut As New Button With {.Text = "OK", .Dock = DockStyle.Bottom}

    Public Sub New()
        Text = "Select Evolvers"
        AutoScroll = True
        Controls.Add(Rows)
        Controls.Add(OKBut)
        AcceptButton = OKBut
    End Sub

    ''' <summary>
    ''' Rebuilt each time it is shown, since OWAform resizes CVarProf on every load.
    ''' </summary>
    Private Sub VarDiag_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Not Visible Then Exit Sub
        Rows.Controls.Clear()
        For Each h In {"", "Length", "Position", "P1", "P2"}
            Rows.Controls.Add(New Label With {.Text = h, .AutoSize = True})
        Next
        With MyArray(CurAElidx).AYagi
            Dim A As Integer = finddrv(MyArray(CurAElidx).AYagi)
            For k As Integer = 0 To .Noel - 1
                ' Elements before the driven index A are labelled R1, R2 and so on, A itself Drv.,
                ' and those after it D1, D2. For example, A = 2 gives R1 R2 Drv. D1.
                Rows.Controls.Add(New Label With {.Text = If(k < A, "R" + Format(k + 1, "##"), If(k = A, "Drv.", "D" + Format(k - A, "##"))), .AutoSize = True})
                Dim v As ElementVars = genetics.CVarProf(k)
                ' np is the element type's count of optional parameters: the P1 box is enabled
                ' from 1 and the P2 box from 2. Disabled boxes keep their checked state and are
                ' still read back on OK.
                Dim np As Integer = POpts(.Elem(k).EType)
                Rows.Controls.Add(New CheckBox With {.Checked = v.ElenV})
                Rows.Controls.Add(New CheckBox With {.Checked = v.EPosnV})
                Rows.Controls.Add(New CheckBox With {.Checked = v.P1V, .Enabled = np >= 1})
                Rows.Controls.Add(New CheckBox With {.Checked = v.P2V, .Enabled = np >= 2})
            Next
        End With
        ' The window is sized to the grid's preferred size plus the height of the docked OK
        ' button.
        ClientSize = Rows.PreferredSize + New Size(0, OKBut.Height)
    End Sub

    Private Sub OKBut_Click(sender As Object, e As EventArgs) Handles OKBut.Click
        ' OfType returns the boxes in the order they were added and skips the labels. That gives
        ' four per element, so boxes 4k to 4k+3 are element k's length, position, P1 and P2.
        Dim boxes = Rows.Controls.OfType(Of CheckBox).ToArray
        For k As Integer = 0 To boxes.Length \ 4 - 1
            genetics.CVarProf(k).SetEV(boxes(4 * k).Checked, boxes(4 * k + 1).Checked, boxes(4 * k + 2).Checked, boxes(4 * k + 3).Checked)
        Next
        DialogResult = DialogResult.OK
    End Sub
End Class
