''' <summary>
''' Help: a short read-only text of what each menu does.
''' </summary>
Public Class Helpform
    Inherits Form

    ''' <summary>
    ''' The form is a single docked, read-only TextBox whose text is fixed here, so it has no event
    ''' handlers.
    ''' </summary>
    Public Sub New()
        Text = "YagiCAD Help"
        ClientSize = New Size(620, 460)
        ' Lines are joined with vbCrLf because a multiline TextBox breaks lines there. Indented
        ' lines continue the menu entry above them, and word wrap folds long lines since only
        ' vertical scrolling is set.
        Controls.Add(New TextBox With {.Dock = DockStyle.Fill, .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Vertical, .Text = String.Join(vbCrLf, {
            "YagiCAD designs Yagi antennas and models them with a NEC-2 engine.",
            "",
            "File: New starts a one-element design; Open and Save/Save As read and write .YC6 designs;",
            "  Export writes a NEC deck, a 4NEC2 symbolic deck, an ASCII wire list, a far-field table",
            "  computed by the engine, or an EZNEC description (Limited); Print prints the design sheet.",
            "Edit: add an element before or after the selected row, delete an element (not the driven one),",
            "  CopyText puts the design sheet on the clipboard. Edit the grid, title, source, comments and",
            "  frequency directly; click the dimensions label to change the units.",
            "Calculate: Basic (gain, F/B, input impedance, efficiency), Pattern (E and H plane plots),",
            "  Sweep and Overall (frequency sweeps, Overall with the match network and VSWR), Auto Optimise",
            "  for gain, front to back, side lobes or overall (genetic optimiser), and Resonate.",
            "Toolbox: Match (matching network), Scale (new frequency), Effective diameter of rectangular,",
            "  L-shaped or folded elements, Boom correction, View Yagi (3D wires), Model Tests (convergence,",
            "  average gain), Antenna Temperature, Detail Notes, NEC-TIE and Options.",
            "Help: this text, Element Library (the element types and their NEC cards) and About."})})
    End Sub
End Class
