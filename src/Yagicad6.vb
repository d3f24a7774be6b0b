' Edits and displays the current antenna design, which is held in MyArray(CurAElidx).AYagi,
' through menus, text boxes and an element grid. Most edits follow the same sequence: change the
' design, call markdirty(True) to zero the stored gain, F/B and impedance results, then call
' LoadItemsDirect to rewrite every control from the design. The shared Loading flag is set while
' controls are written, so change handlers do not feed those writes back into the design. The
' optimiser and analysis menus run a routine on the design, call nec2bcalc, and then redraw.
' Printing builds one text block from the same design fields that the form shows.
Imports System.Globalization
Imports System.IO
Imports System.Threading

Partial Friend Class Yagicad6

    ''' <summary>
    ''' Changed only through unsaved. Open, New and form closing check it before discarding the
    ''' design.
    ''' </summary>
    Private DIRTY As Boolean = False

    ''' <summary>
    ''' Holds the grid's current text editing control. KeyPress reads its text for the decimal
    ''' check, and CellLeave uses it to detach the handler.
    ''' </summary>
    Private txtbox As TextBox = Nothing
    ''' <summary>
    ''' oldtype and newtype are used only by the element type column (6) in CellEndEdit, to tell
    ''' whether the type changed.
    ''' </summary>
    Private oldtype As Int32 = 0
    Private newtype As Int32 = 0

    ''' <summary>
    ''' Assigned to PrintDocument1.DefaultPageSettings on each print, so PrintPage reads paper size
    ''' and margins from it.
    ''' </summary>
    Private PrintPageSettings As New Printing.PageSettings
    Private PrintFont As New Font("Courier New", 12)

    ''' <summary>
    ''' Shows the splash form modally as the About box. Nothing is read back from it.
    ''' </summary>
    Public Sub aboutmenu_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles aboutmenu.Click
        'Load About Box
        Dim myYCSplash As YCSplash

        myYCSplash = New YCSplash()
        myYCSplash.ShowDialog()
    End Sub

    ''' <summary>
    ''' Inserts an element at the selected row's index, using that row's element as the template.
    ''' Loading is held True so grid events raised during the redraw are ignored. With no current
    ''' row, CurrentRow is Nothing, the property access throws, and index 0 is used instead.
    ''' </summary>
    Private Sub addelem_Click(sender As Object, e As EventArgs) Handles addelem.Click
        Dim curloc As Int32
        Dim newelem As Globals.AElement

        Loading = True
        Try
            curloc = ElementsView.CurrentRow.Index
        Catch ex As Exception
            curloc = 0
        End Try
        newelem = MyArray(CurAElidx).AYagi.Elem(curloc)
        ' Cleared so the inserted element never takes over the driven flag (Edrv = 1 marks the
        ' driven element elsewhere in this form).
        newelem.Edrv = 0
        If curloc > -1 Then
            ' Passes the row index itself as the insert position. That position is what separates
            ' this handler from addelemafter, which passes index + 1.
            addelement(newelem, curloc)
            markdirty(True)
            Call LoadItemsDirect()
        End If
        Loading = False
    End Sub

    ''' <summary>
    ''' Same as addelem, except the new element goes one index after the selected row. Loading
    ''' guards the redraw in the same way.
    ''' </summary>
    Private Sub addelemafter_Click(sender As Object, e As EventArgs) Handles addelemafter.Click
        Dim curloc As Int32
        Dim newelem As Globals.AElement
        Loading = True
        Try
            curloc = ElementsView.CurrentRow.Index
        Catch ex As Exception
            curloc = 0
        End Try
        newelem = MyArray(CurAElidx).AYagi.Elem(curloc)
        newelem.Edrv = 0
        ' Only when the selected row is the last one is the new element pushed beyond it. For
        ' example, with Noel = 5 and row 4 selected, 4 + 1 = 5, so the position becomes
        ' Elem(4).EPosn + getDL6WUspace(5, FREQ). Otherwise it keeps the template's position.
        If (curloc + 1) = MyArray(CurAElidx).AYagi.Noel Then
            newelem.EPosn = MyArray(CurAElidx).AYagi.Elem(curloc).EPosn + getDL6WUspace(curloc + 1, MyArray(CurAElidx).AYagi.FREQ)
        End If
        If curloc > -1 Then
            addelement(newelem, curloc + 1)
            markdirty(True)
            Call LoadItemsDirect()
        End If
        Loading = False
    End Sub

    ''' <summary>
    ''' Removes the element at the selected row, or at index 0 when no row is current. Results are
    ''' cleared through markdirty(True) before the redraw.
    ''' </summary>
    Public Sub delelem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles delelem.Click
        Dim curloc As Int32

        Try
            curloc = ElementsView.CurrentRow.Index
        Catch ex As Exception
            curloc = 0
        End Try

        If curloc > -1 Then
            delelement(curloc)
            markdirty(True)
            Call LoadItemsDirect()
        End If
    End Sub

    Public Sub Exitmenu_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Exitmenu.Click
        Close()
    End Sub

    ''' <summary>
    ''' Loads a design from file after confirming that unsaved changes may be lost. Choosing Cancel
    ''' in that prompt leaves everything untouched.
    ''' </summary>
    Public Sub Openmenu_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Openmenu.Click
        Dim myresult As System.Windows.Forms.DialogResult

        If DIRTY Then
            Dim mymsgbox = MsgBox("Data not saved, Do you wish to continue?", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkCancel)
            If mymsgbox = MsgBoxResult.Cancel Then
                Exit Sub
            End If
        End If

        With OpenFileDialog1
            'GO TO CURRENT DIRECTORY
            .InitialDirectory = CurDir()
            'SET INITIAL FILENAME
            .FileName = System.IO.Path.ChangeExtension(MyArray(CurAElidx).AYagi.MYFILENAME, "YC6")
            'GET FILENAME
            myresult = .ShowDialog()
            If myresult = Windows.Forms.DialogResult.OK Then
                LoadFile(.FileName)
                ' markdirty(False) only clears the unsaved mark. It does not zero results, so any
                ' results loaded with the file remain on screen.
                markdirty(False)
                Call LoadItemsDirect()
            Else
                ' Cancelling the dialog blanks the design's file name too, so a later Save is
                ' refused and Save As is required.
                OpenFileDialog1.FileName = ""
                MyArray(CurAElidx).AYagi.MYFILENAME = ""
            End If
        End With
    End Sub

    ''' <summary>
    ''' Asks for a file name, stores it in the design and writes the file. Cancelling blanks the
    ''' stored name, in the same way as the Open handler.
    ''' </summary>
    Public Sub saveasmenu_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles saveasmenu.Click
        Dim myresult As System.Windows.Forms.DialogResult

        With SaveFileDialog1
            'GO TO CURRENT DIRECTORY
            .InitialDirectory = CurDir()
            'SET INITIAL FILENAME
            .FileName = System.IO.Path.ChangeExtension(MyArray(CurAElidx).AYagi.MYFILENAME, "YC6")
            'GET FILENAME
            myresult = .ShowDialog()
            If myresult = Windows.Forms.DialogResult.OK Then
                MyArray(CurAElidx).AYagi.MYFILENAME = .FileName
                SaveFile(MyArray(CurAElidx).AYagi.MYFILENAME)
                markdirty(False)
                Call LoadItemsDirect()
            Else
                .FileName = ""
                MyArray(CurAElidx).AYagi.MYFILENAME = ""
            End If
        End With

    End Sub

    Public Sub savemenu_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles savemenu.Click
        ' Any name of 6 characters or fewer is rejected. For example, "a.YC6" (5 characters) and
        ' the empty name left after a cancelled dialog both end in the Save As message.
        If Len(MyArray(CurAElidx).AYagi.MYFILENAME) > 6 Then
            SaveFile(MyArray(CurAElidx).AYagi.MYFILENAME)
            markdirty(False)
        Else
            MsgBox("Bad file name, use Save As", MsgBoxStyle.Exclamation)
        End If
    End Sub


    ''' <summary>
    ''' Rebuilds the design through initializeme after the same unsaved-changes confirmation used by
    ''' Open. The form is then marked saved and redrawn.
    ''' </summary>
    Public Sub Newmenu_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Newmenu.Click
        If DIRTY Then
            Dim mymsgbox = MsgBox("Data not saved, Do you wish to continue?", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkCancel)
            If mymsgbox = MsgBoxResult.Cancel Then
                Exit Sub
            End If
        End If

        initializeme()
        markdirty(False)
        LoadItemsDirect()

    End Sub


    ''' <summary>
    ''' The options dialog can change things like display units or gain reference. The form is
    ''' redrawn only when the dialog returns OK.
    ''' </summary>
    Public Sub optionmenu_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optionmenu.Click
        'Load options Form
        Dim myYCOpt As YCOptDialog
        Dim result As System.Windows.Forms.DialogResult

        myYCOpt = New YCOptDialog()
        result = myYCOpt.ShowDialog()
        If result = Windows.Forms.DialogResult.OK Then
            LoadItemsDirect()
        End If
    End Sub

    Public Sub basicmenu_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles basicmenu.Click

        ' Runs nec2bcalc on the current design and redraws, so whatever it stores in the design's
        ' result fields is shown.
        nec2bcalc(MyArray(CurAElidx).AYagi)
        LoadItemsDirect()

    End Sub

    Public Sub exportit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles exportit.Click
    End Sub


    ''' <summary>
    ''' Sizes the result buffer before calling getnec2overall. ReDim with upper bound nooverall
    ''' gives nooverall + 1 entries, and NSteps is set to nooverall. Nothing is displayed when the
    ''' call returns False.
    ''' </summary>
    Public Sub overallmenu_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles overallmenu.Click
        Dim tSweepDat As Globals.Sweep

        ReDim tSweepDat.SweepData(MyOptions.nooverall)
        tSweepDat.Range.NSteps = MyOptions.nooverall
        If getnec2overall(MyArray(CurAElidx).AYagi, tSweepDat) Then
            overalldisplay(tSweepDat)
        End If

    End Sub

    ''' <summary>
    ''' Same buffer sizing as overallmenu, using nosweep for getnec2sweep. The display is shown only
    ''' when that call succeeds.
    ''' </summary>
    Public Sub Sweepmenu_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Sweepmenu.Click
        Dim tSweepDat As Globals.Sweep

        ReDim tSweepDat.SweepData(MyOptions.nosweep)
        tSweepDat.Range.NSteps = MyOptions.nosweep
        If getnec2sweep(MyArray(CurAElidx).AYagi, tSweepDat) Then
            sweepdisplay(tSweepDat)
        End If

    End Sub


    Public Sub patternmenu_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles patternmenu.Click
        Dim tPatternDat As Globals.Pattern

        ' The E and H plane arrays are each sized to nopattern + 1 entries, with NSteps set to
        ' nopattern, before getnec2pattern fills them.
        ReDim tPatternDat.E.PatterndB(MyOptions.nopattern)
        tPatternDat.E.Range.NSteps = MyOptions.nopattern
        ReDim tPatternDat.H.PatterndB(MyOptions.nopattern)
        tPatternDat.H.Range.NSteps = MyOptions.nopattern

        If getnec2pattern(MyArray(CurAElidx).AYagi, tPatternDat) Then
            plotit(tPatternDat)
        End If
    End Sub

    Public Sub printmenu_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Printmenu.Click
        ' Printprog shows the print dialog. The page content itself is produced in
        ' PrintDocument1_PrintPage.
        Printprog()
    End Sub

    Public Sub copytextmenu_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles copytextmenu.Click
        Printcopy()
    End Sub


    ''' <summary>
    ''' Each optimiser menu below (boom, gain, stacking, F/B) runs its routine and then nec2bcalc
    ''' before redrawing. The recalculation puts results for the changed design back in place of any
    ''' stale ones.
    ''' </summary>
    Public Sub boommenu_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles boommenu.Click
        BOOM()
        nec2bcalc(MyArray(CurAElidx).AYagi)
        LoadItemsDirect()
    End Sub

    Public Sub gainmenu_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles gainmenu.Click
        GMAX()
        nec2bcalc(MyArray(CurAElidx).AYagi)
        LoadItemsDirect()
    End Sub

    Public Sub resmenu_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles resmenu.Click
        Dim resval As Single = 0
        Dim myprompt As String = "Approx. residual reactance (Ohms) : "
        Dim mytitle As String = "Resonate Driven Element"
        ' Prompts with a default of 0. The returned value -9999 is the one case that skips
        ' resonating and recalculating.
        resval = getfp(myprompt, mytitle, resval)

        If resval <> -9999.0F Then
            RESONATE(resval)
            nec2bcalc(MyArray(CurAElidx).AYagi)
            LoadItemsDirect()
        End If
    End Sub

    Public Sub scalemenu_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles scalemenu.Click
        Dim scaleit As Scaler
        Dim result As DialogResult

        scaleit = New Scaler()
        result = scaleit.ShowDialog()
        ' Redraws only when the scaling dialog returns OK, since the scaler itself changes the
        ' design.
        If result = Windows.Forms.DialogResult.OK Then
            LoadItemsDirect()
        End If
    End Sub

    Public Sub slmenu_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles slmenu.Click
        CMAX()
        nec2bcalc(MyArray(CurAElidx).AYagi)
        LoadItemsDirect()
    End Sub

    Public Sub fbmenu_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles fbmenu.Click
        FBMAX()
        nec2bcalc(MyArray(CurAElidx).AYagi)
        LoadItemsDirect()
    End Sub

    Public Sub foldedeffmenu_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles foldedeffmenu.Click
        ' Unlike the optimiser menus, the folded, L-shaped and rectangular routines are not
        ' followed by nec2bcalc or a redraw here.
        FDEFF()
    End Sub

    Public Sub lshapedmenu_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lshapedmenu.Click
        LSHAPE()
    End Sub

    Public Sub rectangularmenu_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles rectangularmenu.Click
        RECTANGLE()
    End Sub

    Private Sub matchmenu_Click(sender As Object, e As EventArgs) Handles matchmenu.Click
        Dim matchit As matchme

        ' Recalculates first so the match dialog works from current results.
        nec2bcalc(MyArray(CurAElidx).AYagi)
        matchit = New matchme
        matchit.Title = MyArray(CurAElidx).AYagi.Title
        ' When DeType reports a non-zero type for the design's driven element, the match type is
        ' forced to DIRECT. The same rule is applied when the element type is edited in the grid.
        If DeType(MyArray(CurAElidx).AYagi) <> 0 Then
            MyArray(CurAElidx).AYagi.MATCHT = "DIRECT"
        End If
        matchit.Match = MyArray(CurAElidx).AYagi.MATCHT
        matchit.ShowDialog()
        ' Uses unsaved rather than markdirty, so the results just calculated are not zeroed before
        ' the second nec2bcalc.
        unsaved(True)
        nec2bcalc(MyArray(CurAElidx).AYagi)
        LoadItemsDirect()
    End Sub

    Public Sub helpdmenu_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles helpdmenu.Click
        ' Shows the help form modally.
        Dim myhelp As New Helpform()
        Helpform.ShowDialog()
    End Sub

    ''' <summary>
    ''' Shows a 3D wire view of the design. LoadCurArray fills CurWireArray, and each wire's two
    ''' endpoints are converted to Single and added for Wires(0) to Wires(NumWires - 1). setscale
    ''' runs after all wires are added and before the dialog opens.
    ''' </summary>
    Public Sub ViewMenu_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ViewMenu.Click
        Dim Myplotter As New My3DPlot
        Dim tWA As Globals.WireArray
        Dim i As Int32

        LoadCurArray()
        tWA = CurWireArray
        With Myplotter
            .NumWires = tWA.NumWires
            .DrvNum = tWA.Driven
            For i = 0 To .NumWires - 1
                .addwire(CSng(tWA.Wires(i).X1.Value), CSng(tWA.Wires(i).Y1.Value), CSng(tWA.Wires(i).Z1.Value), CSng(tWA.Wires(i).X2.Value), CSng(tWA.Wires(i).Y2.Value), CSng(tWA.Wires(i).Z2.Value))
            Next
            .setscale()
            .ShowDialog()
        End With
    End Sub

    Public Sub owamenu_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles owamenu.Click
        Dim OWAform As OWAform = New OWAform()

        ' The antenna form receives the design frequency as its starting value.
        OWAform.myfreq = MyArray(CurAElidx).AYagi.FREQ
        OWAform.ShowDialog()
    End Sub

    Private Sub ConvergenceToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ConvergenceToolStripMenuItem.Click
        convtest()
    End Sub

    Private Sub AverageGainToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AverageGainToolStripMenuItem.Click
        Dim lossless As Boolean = False
        ' Runs AGT with lossless False. The next handler runs it with True.
        AGT(lossless)
    End Sub

    Private Sub AverageGainLosslessToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AverageGainLosslessToolStripMenuItem.Click

        Dim lossless As Boolean = True
        AGT(lossless)

    End Sub

    ''' <summary>
    ''' Writes a finished grid edit back into the design. The column index picks the field: 1
    ''' position, 2 length, 3 length including boom correction, 4 diameter, 5 material, 6 type, 7
    ''' segments, 8 and 9 the type parameters. Numeric cells go through ext2int, converting from
    ''' display units. Edits made while Loading (the redraw itself) are ignored.
    ''' </summary>
    Private Sub ElementsView_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles ElementsView.CellEndEdit
        If Loading Then
            Exit Sub
        End If
        Select Case e.ColumnIndex
            Case 1
                MyArray(CurAElidx).AYagi.Elem(e.RowIndex).EPosn = ext2int(CSng(ElementsView.Item(e.ColumnIndex, e.RowIndex).Value))
                ' A position change can alter element order, so BubbleSortElems is called on the
                ' whole design before the redraw rebuilds the rows.
                BubbleSortElems(MyArray(CurAElidx).AYagi)
            Case 2
                MyArray(CurAElidx).AYagi.Elem(e.RowIndex).ELength = ext2int(CSng(ElementsView.Item(e.ColumnIndex, e.RowIndex).Value))
            Case 3
                ' Column 3 shows length plus BCF × BOOMDIAM (see doelems), so the correction is
                ' subtracted to store the bare length. For example, ext2int(entry) = 1.010 with
                ' BCF × BOOMDIAM = 0.010 stores 1.000.
                MyArray(CurAElidx).AYagi.Elem(e.RowIndex).ELength = ext2int(CSng(ElementsView.Item(e.ColumnIndex, e.RowIndex).Value)) - (MyArray(CurAElidx).AYagi.BCF * MyArray(CurAElidx).AYagi.BOOMDIAM)
            Case 4
                MyArray(CurAElidx).AYagi.Elem(e.RowIndex).EDiam = ext2int(CSng(ElementsView.Item(e.ColumnIndex, e.RowIndex).Value))
            Case 5
                ' findindex maps the chosen material name back to its index. The first argument
                ' appears to select the list (1 here, 0 for element types).
                MyArray(CurAElidx).AYagi.Elem(e.RowIndex).EMaterial = findindex(1, (ElementsView.Item(e.ColumnIndex, e.RowIndex).Value.ToString))
            Case 6
                oldtype = MyArray(CurAElidx).AYagi.Elem(e.RowIndex).EType
                newtype = findindex(0, (ElementsView.Item(e.ColumnIndex, e.RowIndex).Value.ToString))
                ' A driven element (Edrv = 1) cannot take a type whose library cell has zero
                ' control cards; it falls back to type 0.
                If CurElemLibrary.ElementCell(newtype).NumControlCards = 0 And MyArray(CurAElidx).AYagi.Elem(e.RowIndex).Edrv = 1 Then
                    newtype = 0
                End If
                If oldtype <> newtype Then
                    ' Only a real type change resets the length, to DefLVal(newtype) × SoL / FREQ.
                    ' The default therefore scales inversely with frequency: doubling FREQ halves
                    ' it.
                    MyArray(CurAElidx).AYagi.Elem(e.RowIndex).ELength = CSng(DefLVal(newtype) * SoL / MyArray(CurAElidx).AYagi.FREQ)
                    ' POpts gives how many type parameters the new type uses. P1, and P2 when it
                    ' uses 2, are reset to library defaults scaled by SoL / FREQ like the length;
                    ' unused parameters are zeroed.
                    Select Case POpts(newtype)
                        Case 1
                            MyArray(CurAElidx).AYagi.Elem(e.RowIndex).P1 = CSng(POptVal(newtype, 1) * SoL / MyArray(CurAElidx).AYagi.FREQ)
                            MyArray(CurAElidx).AYagi.Elem(e.RowIndex).P2 = 0
                        Case 2
                            MyArray(CurAElidx).AYagi.Elem(e.RowIndex).P1 = CSng(POptVal(newtype, 1) * SoL / MyArray(CurAElidx).AYagi.FREQ)
                            MyArray(CurAElidx).AYagi.Elem(e.RowIndex).P2 = CSng(POptVal(newtype, 2) * SoL / MyArray(CurAElidx).AYagi.FREQ)
                        Case Else
                            MyArray(CurAElidx).AYagi.Elem(e.RowIndex).P1 = 0
                            MyArray(CurAElidx).AYagi.Elem(e.RowIndex).P2 = 0
                    End Select
                End If
                ' A driven element of any non-zero type forces a DIRECT match, matching the rule
                ' applied in matchmenu.
                If newtype <> 0 And MyArray(CurAElidx).AYagi.Elem(e.RowIndex).Edrv = 1 Then
                    MyArray(CurAElidx).AYagi.MATCHT = "DIRECT"
                End If
                MyArray(CurAElidx).AYagi.Elem(e.RowIndex).EType = newtype
            Case 7
                ' The cell holds the chosen combo string, converted with CInt. The design total is
                ' recomputed immediately so it stays in step.
                MyArray(CurAElidx).AYagi.Elem(e.RowIndex).ESegs = CInt(ElementsView.Item(e.ColumnIndex, e.RowIndex).Value)
                MyArray(CurAElidx).AYagi.TotNumSegs = NumSegs()
            Case 8
                MyArray(CurAElidx).AYagi.Elem(e.RowIndex).P1 = ext2int(CSng(ElementsView.Item(e.ColumnIndex, e.RowIndex).Value))
            Case 9
                MyArray(CurAElidx).AYagi.Elem(e.RowIndex).P2 = ext2int(CSng(ElementsView.Item(e.ColumnIndex, e.RowIndex).Value))
        End Select
        ' Any accepted edit zeroes the stored results and redraws the grid and labels from the
        ' design.
        markdirty(True)
        LoadItemsDirect()
    End Sub

    ''' <summary>
    ''' Runs each time a cell editor appears, attached in Yagicad6_Load. Combo box cells have no
    ''' TextBox editor, so the cast throws and the empty Catch leaves txtbox unchanged with no
    ''' filter attached.
    ''' </summary>
    Private Sub ElementsView_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs)
        Try
            txtbox = CType(e.Control, TextBox)

            If txtbox IsNot Nothing Then
                AddHandler txtbox.KeyPress, AddressOf txtBox_KeyPress
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Key filter for numeric cells. It allows digits, backspace (8), Enter (13) and one culture
    ''' decimal separator; any other key, including a minus sign, is swallowed by setting Handled.
    ''' </summary>
    Private Sub txtBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        'Confine inputs to number selection only so you don't inject invalid numbers
        Dim KeyAscii As Int32
        If Loading Then
            Exit Sub
        End If
        KeyAscii = Asc(e.KeyChar)
        Select Case KeyAscii
            ' Asc takes the separator's first character. A second separator is rejected, so with
            ' "." as separator and "1.5" already typed, another "." is dropped.
            Case Asc(mydecimal)
                If InStr(txtbox.Text, mydecimal) <> 0 Then
                    KeyAscii = 0
                End If
            Case Asc("0") To Asc("9"), 8, 13
            Case Else
                KeyAscii = 0
        End Select
        If KeyAscii = 0 Then
            e.Handled = True
        Else
            e.Handled = False
        End If
    End Sub

    ''' <summary>
    ''' Detaches the key filter when the cell is left, so the next EditingControlShowing does not
    ''' attach it a second time to a reused editor.
    ''' </summary>
    Private Sub ElementsView_CellLeave(sender As Object, e As DataGridViewCellEventArgs)
        If txtbox IsNot Nothing Then
            RemoveHandler txtbox.KeyPress, AddressOf txtBox_KeyPress
        End If
    End Sub

    ''' <summary>
    ''' Stores the frequency box value when focus leaves it, ignoring the event during a redraw.
    ''' </summary>
    Private Sub FreqText_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles freqtext.Leave
        If Loading Then
            Exit Sub
        End If
        ' The value is stored and marked dirty before the range check. A value outside 1 to 3000
        ' stays in the design while the message shows and focus returns to the box.
        MyArray(CurAElidx).AYagi.FREQ = freqtext.Value
        markdirty(True)
        ' Zero or negative values are stored but skip the redraw.
        If freqtext.Value > 0 Then
            If freqtext.Value > 3000 Or freqtext.Value < 1 Then
                MsgBox("Frequency must be between 1 and 3000 MHz", MsgBoxStyle.Exclamation)
                freqtext.Focus()
            End If
            LoadItemsDirect()
        End If

    End Sub

    ''' <summary>
    ''' Copies the comment into the design as typed. unsaved is used rather than markdirty, so text
    ''' edits keep calculated results.
    ''' </summary>
    Private Sub commenttext_TextChanged(sender As Object, e As EventArgs) Handles commenttext.TextChanged
        If Loading Then Exit Sub
        unsaved(True)
        ' Text of 80 or more characters keeps only the first 79. For example, an 80-character
        ' comment is stored as 79 characters, while a 79-character one is stored whole.
        If Len(commenttext.Text) < 80 Then
            MyArray(CurAElidx).AYagi.Comments = commenttext.Text
        Else
            MyArray(CurAElidx).AYagi.Comments = commenttext.Text.Substring(0, 79)
        End If

    End Sub

    ''' <summary>
    ''' Same pattern as the comment box, with a limit of 39 stored characters: 40 or more are cut to
    ''' the first 39.
    ''' </summary>
    Private Sub sourcetext_TextChanged(sender As Object, e As EventArgs) Handles sourcetext.TextChanged
        If Loading Then Exit Sub
        unsaved(True)
        If Len(sourcetext.Text) < 40 Then
            MyArray(CurAElidx).AYagi.Source = sourcetext.Text
        Else
            MyArray(CurAElidx).AYagi.Source = sourcetext.Text.Substring(0, 39)
        End If

    End Sub


    ''' <summary>
    ''' Title uses the same 39-character limit as the source field, and likewise does not clear
    ''' results.
    ''' </summary>
    Private Sub titletext_TextChanged(sender As Object, e As EventArgs) Handles titletext.TextChanged
        If Loading Then Exit Sub
        unsaved(True)
        If Len(titletext.Text) < 40 Then
            MyArray(CurAElidx).AYagi.Title = titletext.Text
        Else
            MyArray(CurAElidx).AYagi.Title = titletext.Text.Substring(0, 39)
        End If

    End Sub


    ''' <summary>
    ''' Closing with unsaved changes asks for confirmation. Answering No sets Cancel and keeps the
    ''' form open.
    ''' </summary>
    Private Sub Yagicad6_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        If DIRTY Then
            If MsgBox("Data not saved, Do you really want to exit?", MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub Yagicad6_Load _
    (ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) _
    Handles MyBase.Load
        Dim vArg As String
        Dim nfi As NumberFormatInfo
        Dim ci As CultureInfo
        '
        'Load main form
        AddHandler ElementsView.EditingControlShowing, AddressOf Me.ElementsView_EditingControlShowing
        AddHandler ElementsView.CellLeave, AddressOf Me.ElementsView_CellLeave
        ' Makes the startup folder current, so the Open and Save As dialogs, which use CurDir,
        ' begin there.
        Directory.SetCurrentDirectory(System.Windows.Forms.Application.StartupPath)
        ' The culture's separators and signs are copied to globals. mydecimal is what the grid key
        ' filter accepts as the decimal point.
        ci = New CultureInfo(Thread.CurrentThread.CurrentCulture.ToString)
        nfi = ci.NumberFormat
        mydecimal = nfi.NumberDecimalSeparator
        myseparator = nfi.NumberGroupSeparator
        myminus = nfi.NegativeSign
        myplus = nfi.PositiveSign
        initializeme()
        Dim myversion As String = ""
        myversion = My.Application.Info.Title + " " + My.Application.Info.Version.Major.ToString + "." + My.Application.Info.Version.Minor.ToString + "." + My.Application.Info.Version.Build.ToString
        myversion = myversion + "   " + My.Application.Info.Copyright
        Me.Text = myversion
        ' Must run before LoadItemsDirect, because doelems reaches grid columns by the names
        ' created here.
        preparegrid()
        markdirty(False)
        LoadItemsDirect()
        ' initializeme runs again after the first redraw, so the command-line file, if any, is
        ' loaded over this state.
        initializeme()
        ' The command-line argument is taken to be one path, quoted or not. Surrounding quotes
        ' are dropped, so "C:\a.YC6" becomes C:\a.YC6. A path that does not exist is ignored.
        vArg = Command()
        If vArg <> "" Then
            vArg = vArg.Trim(""""c)
            If File.Exists(vArg) Then
                MyArray(CurAElidx).AYagi.MYFILENAME = vArg
                LoadFile(MyArray(CurAElidx).AYagi.MYFILENAME)
            End If
        End If
        ' Marks a freshly loaded or new design as saved before the final redraw.
        markdirty(False)
        LoadItemsDirect()
    End Sub
    '
    Private Sub Printprog()
        '
        ' Print
        Try
            ' The stored page settings are reused on every print.
            PrintDocument1.DefaultPageSettings = PrintPageSettings
            PrintDialog1.Document = PrintDocument1
            '
            ' Print the document.
            '
            If PrintDialog1.ShowDialog() = DialogResult.OK Then
                PrintDocument1.Print()
            End If
            '
        Catch ex As Exception
            ' Display unexpected errors.
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    '
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Dim i As Int32
        Dim PageHeight As Int32
        Dim PageWidth As Int32
        Dim LeftMargin As Int32
        Dim fint As Int32
        Dim fs As New Font("Arial", 12)
        Dim fh As New Font("Arial", 10)
        Dim mytext As String = ""
        Dim toprint As String = ""
        Dim mysize As New SizeF
        'DO PAGE TO PRINT
        ' Print the text.
        With e.Graphics
            ' Printable area is paper size minus margins. Drawing starts at the left and top
            ' margins.
            With PrintDocument1.DefaultPageSettings
                PageHeight = .PaperSize.Height - .Margins.Top - .Margins.Bottom
                PageWidth = .PaperSize.Width - .Margins.Left - .Margins.Right
                LeftMargin = .Margins.Left
                fint = .Margins.Top
            End With
            '
            If PrintDocument1.DefaultPageSettings.Landscape Then
                i = PageHeight
                PageHeight = PageWidth
                PageWidth = i
            End If
            fint = fint
            mysize = .MeasureString(Text, fs)
            ' Centres the form caption over the printable width. For example, LeftMargin 100,
            ' PageWidth 650 and text width 200 give x = 100 + 325 - 100 = 325. fint then moves
            ' down by the caption height plus 1.
            .DrawString(Text, fs, Brushes.Black, LeftMargin + PageWidth / 2 - mysize.Width / 2, fint)
            fint = fint + mysize.Height + 1
            ' Procedure to Print Elements as a PAGE
            toprint = ""
            ' HEADER DATA
            With MyArray(CurAElidx).AYagi
                toprint = vbCrLf + vbCrLf
                ' Each header field equal to "NONE" is left out.
                If .LASTSAV <> "NONE" Then toprint = toprint & "     File: " & .MYFILENAME & "       Last Saved: " & .LASTSAV + vbCrLf
                If .Title <> "NONE" Then toprint = toprint & "     Title: " & .Title & "     Source: " & .Source + vbCrLf
                If .Comments <> "NONE" Then toprint = toprint & "     Comments: " & .Comments & vbCrLf
                toprint = toprint & "     Copied " & DateString & "    " & TimeString & vbCrLf
                toprint = toprint + vbCrLf
                toprint = toprint + vbCrLf
                toprint = toprint & "Elem." & Chr(9) & "Len" & Chr(9) & "Posn." & Chr(9) & "Diam." & Chr(9) & "Type" & Chr(9) & "Material" & Chr(9) & "Segs." & vbCrLf
                For i = 0 To .Noel - 1
                    ' For type 0 elements on a non-zero boom, the printed length adds BCF × boom
                    ' diameter, as grid column 3 does. Other types print the bare length.
                    If (.BOOMDIAM <> 0) And (.Elem(i).EType = 0) Then
                        toprint = toprint & Format(i + 1, "#0") & Chr(9) & Format((.BCF * int2ext(.BOOMDIAM)) + int2ext(.Elem(i).ELength), "#0.###") & Chr(9) & Format(int2ext(.Elem(i).EPosn), "#0.0##") & Chr(9) & Format(int2ext(.Elem(i).EDiam), "#0.###")
                        toprint = toprint & Chr(9) & ETypeTypes(.Elem(i).EType) & Chr(9) & EMaterialTypes(.Elem(i).EMaterial) & Chr(9) & Format(.Elem(i).ESegs, "#0") + vbCrLf
                    Else
                        toprint = toprint & Format(i + 1, "#0") & Chr(9) & Format(int2ext(.Elem(i).ELength), "#0.###") & Chr(9) & Format(int2ext(.Elem(i).EPosn), "#0.0##") & Chr(9) & Format(int2ext(.Elem(i).EDiam), "#0.###")
                        toprint = toprint & Chr(9) & ETypeTypes(.Elem(i).EType) & Chr(9) & EMaterialTypes(.Elem(i).EMaterial) & Chr(9) & Format(.Elem(i).ESegs, "#0") + vbCrLf
                    End If
                Next
                toprint = toprint + vbCrLf
                ' The units note mirrors the Dims choice, with any value outside 0 to 3 described
                ' as meters, as on the form label.
                Select Case MyOptions.Dims
                    Case 0
                        toprint = toprint & "     Note all dimensions in meters, with spaces measured from the first element " & vbCrLf
                    Case 1
                        toprint = toprint & "     Note all dimensions in inches, with spaces measured from the first element " & vbCrLf
                    Case 2
                        toprint = toprint & "     Note all dimensions in wavelengths, with spaces measured from the first element " & vbCrLf
                    Case 3
                        toprint = toprint & "     Note all dimensions in millimeters, with spaces measured from the first element " & vbCrLf
                    Case Else
                        toprint = toprint & "     Note all dimensions in meters, with spaces measured from the first element " & vbCrLf
                End Select

                If .BOOMDIAM <> 0 Then
                    Select Case MyOptions.boomopt
                        Case 0
                            toprint = toprint & "     Boom Diam   " + Format(int2ext(.BOOMDIAM), "0.0##") & "  Element lengths displayed using NBS correction factor" & vbCrLf
                        Case 1
                            toprint = toprint + "     Boom Diam   " + Format(int2ext(.BOOMDIAM), "0.0##") & "  Element lengths displayed using GE3SEK/DL6WU correction factor" & vbCrLf
                        Case 2
                            toprint = toprint + "     Boom Diam   " + Format(int2ext(.BOOMDIAM), "0.0##") & "  Element lengths displayed using Custom Correction factor" & vbCrLf
                            toprint = toprint + "     Correction Factor  =  " + Format(.BCF, "0.##") + vbCrLf
                        Case Else
                            toprint = toprint & "     Boom Diam   " + Format(int2ext(.BOOMDIAM), "0.0##") & "  Element lengths displayed using GE3SEK/DL6WU correction factor" & vbCrLf
                    End Select
                End If

                toprint = toprint + vbCrLf
                toprint = toprint & "     Frequency = " & Format(.FREQ, "###0.0#") & "( MHz)" & vbCrLf
                toprint = toprint + vbCrLf
                ' GAINDB is zeroed by markdirty(True), so after any edit the results block is
                ' omitted until a recalculation stores results again.
                If .GAINDB <> 0 Then
                    toprint = toprint & "     Input Impedance = " & Format(.REALZ, "###0.0#") & " J " & Format(.IMAGZ, "####0.0#") & " Ohms" & vbCrLf
                    If MyOptions.gainopt = 0 Then
                        ' gainopt 0 reports gain in dBd by subtracting dBi2dBd from the stored dBi
                        ' value.
                        toprint = toprint & "     Forward Gain = " & Format(.GAINDB - dBi2dBd, "#0.0") & " dBd" & vbCrLf
                    Else
                        toprint = toprint & "     Forward Gain = " & Format(.GAINDB, "#0.0") & " dBi" & vbCrLf
                    End If
                    toprint = toprint & "     Front-to-Back Ratio = " & Format(.FBRDB, "#0.0") & " dB" & vbCrLf
                    toprint = toprint & vbCrLf
                    toprint = toprint & vbCrLf
                    toprint = toprint & "     Calculated Eff: " & Format(.EFF, "##0.0") & " %" & vbCrLf
                    toprint = toprint + vbCrLf
                    toprint = toprint + vbCrLf
                End If

                ' Adds the parameters of the chosen match type. DIRECT and any unlisted type add
                ' nothing.
                Select Case .MATCHT
                    Case "TEE"
                        toprint = toprint & "      TEE Match Parameters   " + vbCrLf
                        toprint = toprint & "      Arm Diameter  " + Format(int2ext(.MDIAM), "0.0###") & "   Spacing  " + Format(int2ext(.MSPACE), "0.0###") & vbCrLf
                        toprint = toprint & "      Arm Length  " + Format(int2ext(.MLENGTH), "#0.0##") & "   Required Cap (pF) " + Format(.MCAP, "####0.0") & vbCrLf
                        toprint = toprint & "      Matching Impedance  " & .ZREQ & vbCrLf
                    Case "GAMMA"
                        toprint = toprint & "     Gamma Match Parameters   " + vbCrLf
                        toprint = toprint & "     Arm Diameter  " + Format(int2ext(.MDIAM), "0.0###") & "   Spacing  " + Format(int2ext(.MSPACE), "0.0###") & vbCrLf
                        toprint = toprint & "     Arm Length  " + Format(int2ext(.MLENGTH), "#0.0##") & "   Required Cap (pF) " + Format(.MCAP, "####0.0") & vbCrLf
                        toprint = toprint & "     Matching Impedance  " & .ZREQ & vbCrLf
                    Case "TEENOC"
                        toprint = toprint & "      TEE Match Parameters  (No C)  " + vbCrLf
                        toprint = toprint & "      Arm Diameter " + Format(int2ext(.MDIAM), "0.0###") & "   Spacing  " + Format(int2ext(.MSPACE), "0.0###") & vbCrLf
                        toprint = toprint & "      Arm Length  " + Format(int2ext(.MLENGTH), "#0.0##") & vbCrLf
                        toprint = toprint & "      Matching Impedance  " & .ZREQ & vbCrLf
                    Case "GAMMANOC"
                        toprint = toprint & "     Gamma Match Parameters (No C)  " + vbCrLf
                        toprint = toprint & "     Arm Diameter " + Format(int2ext(.MDIAM), "0.0###") & "   Spacing   " + Format(int2ext(.MSPACE), "0.0###") & vbCrLf
                        toprint = toprint & "     Arm Length  " + Format(int2ext(.MLENGTH), "#0.0##") & vbCrLf
                        toprint = toprint & "     Matching Impedance  " & .ZREQ & vbCrLf
                    Case "OMEGA"
                        toprint = toprint & "     Omega Match Parameters   " + vbCrLf
                        toprint = toprint & "     Arm Diameter " + Format(int2ext(.MDIAM), "0.0###") & "   Spacing  " + Format(int2ext(.MSPACE), "0.0###") & vbCrLf
                        toprint = toprint & "     Arm Length " + Format(int2ext(.MLENGTH), "#0.0##") & "   Required Cap C1(pF) " + Format(.MCAP, "####0.0") & vbCrLf
                        toprint = toprint & "     Required Cap C2(pF) " + Format(.MCAP2, "####0.0") & "  Matching Impedance  " & .ZREQ & vbCrLf
                    Case "IND"
                        toprint = toprint & "     L Match Parameters   " + vbCrLf
                        toprint = toprint & "     Required Inductance (uH) " + Format(.MCAP, "####0.0###") & vbCrLf
                        toprint = toprint & "     Matching Impedance  " & .ZREQ & vbCrLf
                    Case "CAP"
                        toprint = toprint & "     C Match Parameters   " + vbCrLf
                        toprint = toprint & "     Required Capacitance (pF) " + Format(.MCAP, "####0.0###") & vbCrLf
                        toprint = toprint & "     Matching Impedance  " & .ZREQ & vbCrLf
                    Case "FOLDED"
                        toprint = toprint & "     Folded Dipole Match Parameters   " + vbCrLf
                        toprint = toprint & "     Arm Diameter " + Format(int2ext(.MDIAM), "0.0###") & "   Spacing  " + Format(int2ext(.MSPACE), "0.0###") & vbCrLf
                        toprint = toprint & "     Required Cap  (pF) " + Format(.MCAP, "####0.0") & vbCrLf
                        toprint = toprint & "     Matching Impedance  " & .ZREQ & vbCrLf
                    Case "HAIRPIN"
                        toprint = toprint & "     Hairpin Match Parameters   " + vbCrLf
                        toprint = toprint & "     Hairpin Rod Diameter " + Format(int2ext(.MDIAM), "0.0###") + "ROD SPACING  " + Format(int2ext(.MSPACE), "0.0###") + vbCrLf
                        toprint = toprint & "     Hairpin Length " + Format(int2ext(.MLENGTH), "#0.0##") + vbCrLf
                        toprint = toprint & "     Matching Impedance  " & .ZREQ & vbCrLf
                End Select
            End With
            .DrawString(toprint, fh, Brushes.Black, LeftMargin, fint)
        End With
        ' Both fonts are created per page and disposed here after drawing.
        fs.Dispose() : fh.Dispose()
    End Sub

    ''' <summary>
    ''' Clicking the units label cycles Dims 0, 1, 2, 3 and back to 0, then redraws in the new
    ''' units.
    ''' </summary>
    Private Sub DimsLab_Click(sender As Object, e As EventArgs) Handles DimsLab.Click
        MyOptions.Dims += 1
        If MyOptions.Dims > 3 Then MyOptions.Dims = 0
        LoadItemsDirect()
    End Sub

    ''' <summary>
    ''' Rewrites every control from the design. Loading is held True throughout, so TextChanged,
    ''' CellEndEdit and Leave handlers ignore these writes. Paint also calls it, so the controls are
    ''' rewritten on every repaint.
    ''' </summary>
    Friend Sub LoadItemsDirect()
        Dim dimensions As String
        Dim matchtype As String

        Loading = True
        With MyArray(CurAElidx).AYagi
            filebox.Text = "FILE: " + .MYFILENAME
            lastsavedbox.Text = "LAST SAVED: " + .LASTSAV
            titletext.Text = .Title
            sourcetext.Text = .Source
            commenttext.Text = .Comments
            freqtext.Value = .FREQ
            mhzlab.Text = "MHz"

            Select Case MyOptions.Dims
                Case 0
                    dimensions = "Metres"
                Case 1
                    dimensions = "Inches"
                Case 2
                    dimensions = "Wavelengths"
                Case 3
                    dimensions = "mm s"
                Case Else
                    dimensions = "Metres"
            End Select
            DimsLab.Text = "All Dimensions in " + dimensions

            ' Gain, F/B and impedance show blank when zero, which is the state markdirty(True)
            ' leaves them in. The figure in brackets is MyOptGain, shifted to dBd the same way
            ' when gainopt is 0.
            If .GAINDB <> 0 Then
                If MyOptions.gainopt = 0 Then
                    Gainbox.Text = "Gain: " + Format(.GAINDB - dBi2dBd, "###0.0#") + " dBd " + "(cf " + Format((MyOptGain() - dBi2dBd), "###0.0#") + ")"
                Else
                    Gainbox.Text = "Gain: " + Format(.GAINDB, "###0.0#") + " dBi " + "(cf " + Format(MyOptGain(), "###0.0#") + ")"
                End If
            Else
                Gainbox.Text = ""
            End If

            If .FBRDB <> 0 Then
                fbbox.Text = "F/B: " + Format(.FBRDB, "###0.0#") + " dB"
            Else
                fbbox.Text = ""
            End If

            If .REALZ <> 0 Then
                ' A negative reactance shows as a minus with its magnitude. For example, REALZ 25
                ' and IMAGZ -12.5 display "Z IN: 25.0 - J 12.5 OHMS".
                If Math.Sign(.IMAGZ) = -1 Then
                    zinbox.Text = "Z IN: " + Format(.REALZ, "###0.0#") + " - J " + Format(Math.Abs(.IMAGZ), "###0.##") + " OHMS"
                Else
                    zinbox.Text = "Z IN: " + Format(.REALZ, "###0.0#") + " + J " + Format(.IMAGZ, "###0.##") + " OHMS"
                End If
            Else
                zinbox.Text = ""
            End If
            ' The segment total is recomputed on each redraw. The efficiency label is shown only
            ' when that total is positive.
            .TotNumSegs = NumSegs()
            If .TotNumSegs > 0 Then
                NumSLbl.Text = "Total NEC segs. = " + .TotNumSegs.ToString
                effval.Text = "Eff: " + Format(.EFF, "##0.0") + " %"
            Else
                NumSLbl.Text = ""
                effval.Text = ""
            End If
            NumWLbl.Text = "Total Loads = " + NumLoads(MyArray(CurAElidx).AYagi).ToString

            If .BOOMDIAM <> 0 Then
                ' A boomopt outside 0 to 2 leaves boombox holding its previous text.
                Select Case MyOptions.boomopt
                    Case 0
                        boombox.Text = " Boom diam.  " + Format(int2ext(.BOOMDIAM), "0.0##") & "  BCF using NBS correction factor"
                    Case 1
                        boombox.Text = " Boom diam.  " + Format(int2ext(.BOOMDIAM), "0.0##") & "  BCF using GE3SEK/DL6WU correction factor"
                    Case 2
                        boombox.Text = " Boom diam.  " + Format(int2ext(.BOOMDIAM), "0.0##") & "  BCF using custom correction factor of " + .BCF.ToString
                End Select
            Else
                boombox.Text = ""
            End If
            matchtype = .MATCHT
            '
            Select Case matchtype
                Case "FOLDED"
                    matchbox.Text = " Folded Dipole of arm length " + Format(int2ext(.MLENGTH), "0.0##") + " SPACING " + Format(int2ext(.MSPACE), "0.0##") + "DIAM. " + Format(int2ext(.MDIAM), " 0.0###") + "  C. " + Format(.MCAP, "###0") + "(pF) "
                Case "GAMMA"
                    matchbox.Text = " Gamma Match - ARM LENGTH " + Format(int2ext(.MLENGTH), "0.0##") & "  SPACING " + Format(int2ext(.MSPACE), "0.0##") + " DIAM. " + Format(int2ext(.MDIAM), " 0.0###") + "  C. " + Format(.MCAP, "###0") & "(pF) "
                Case "OMEGA"
                    matchbox.Text = " Omega Match - ARM LENGTH " & Format(int2ext(.MLENGTH), "0.0##") + "  SPACING " + Format(int2ext(.MSPACE), "0.0##") + " DIAM. " + Format(int2ext(.MDIAM), " 0.0###") + "  C1. " + Format(.MCAP, "###0") & "(pF) C2. " + Format(.MCAP2, "###0") + "(pF)"
                Case "TEE"
                    matchbox.Text = " Tee Match - ARM LENGTH " + Format(int2ext(.MLENGTH), "0.0##") + "  SPACING " + Format(int2ext(.MSPACE), "0.0##") + " DIAM. " + Format(int2ext(.MDIAM), " 0.0###") + "  C. " + Format(.MCAP, "###0") & "(pF) "
                Case "DIRECT"
                    matchbox.Text = "Direct Connection of Transmission Line Impedance =  " + Format(.ZREQ, "##0.0") + " Ohms"
                Case "IND"
                    matchbox.Text = " L Match using shunt L of " + Format(.MCAP, "###0.0##") & "(uH)"
                Case "CAP"
                    matchbox.Text = " C Match using shunt C of " + Format(.MCAP, "###0.0##") & "(pF)"
                Case "HAIRPIN"
                    matchbox.Text = " Hairpin Match - Hairpin LENGTH " + Format(int2ext(.MLENGTH), "0.0##") + " SPACING " + Format(int2ext(.MSPACE), "0.0##") + " DIAM. " + Format(int2ext(.MDIAM), " 0.0###")
                Case "GAMMANOC"
                    matchbox.Text = " Gamma (No C)Match - ARM LENGTH " + Format(int2ext(.MLENGTH), "0.0##") + " SPACING " + Format(int2ext(.MSPACE), "0.0##") + " DIAM. " + Format(int2ext(.MDIAM), " 0.0###")
                Case "TEENOC"
                    matchbox.Text = " Tee (No C)Match - ARM LENGTH " + Format(int2ext(.MLENGTH), "0.0##") + "  SPACING " + Format(int2ext(.MSPACE), "0.0##") + " DIAM. " + Format(int2ext(.MDIAM), " 0.0###")
                Case Else
                    matchbox.Text = ""
            End Select
            ' The grid is filled last, still inside the Loading guard.
            doelems()
        End With ' End of Variable assignments
        '

        Loading = False
    End Sub
    '
    Private Sub preparegrid()
        ' Builds the grid once. ColumnCount = 5 creates text columns 0 to 4, and the combo and
        ' text columns added next become 5 to 9. That order must match the column indices used in
        ' CellEndEdit and CellEnter.
        Dim i As Int32
        '
        '     Configure Grid view
        ElementsView.AllowUserToOrderColumns = False
        ElementsView.AllowUserToResizeColumns = False
        ElementsView.AllowUserToResizeRows = False
        ElementsView.AllowDrop = False
        ElementsView.AllowUserToAddRows = False
        ElementsView.AllowUserToDeleteRows = False
        ElementsView.MultiSelect = False

        ElementsView.ColumnCount = 5
        Dim cEMaterial As New DataGridViewComboBoxColumn
        cEMaterial.Name = "EMaterial"
        For i = 0 To UBound(EMaterialTypes)
            cEMaterial.Items.Add(EMaterialTypes(i))
        Next
        ElementsView.Columns.Add(cEMaterial)
        '
        Dim cEType As New DataGridViewComboBoxColumn
        cEType.Name = "EType"
        For i = 0 To UBound(ETypeTypes)
            cEType.Items.Add(ETypeTypes(i))
        Next
        ElementsView.Columns.Add(cEType)

        Dim cESegs As New DataGridViewComboBoxColumn
        cESegs.Name = "ESegs"
        ' Offers odd counts from 5 to 123. The loop ends at 123 because 125 exceeds 124.
        For i = 5 To 124 Step 2
            cESegs.Items.Add(i.ToString)
        Next
        ElementsView.Columns.Add(cESegs)

        Dim FoldedSpace As New DataGridViewTextBoxColumn
        FoldedSpace.Name = "FDSpace"
        ElementsView.Columns.Add(FoldedSpace)

        Dim MultiNo As New DataGridViewTextBoxColumn
        MultiNo.Name = "MultiNo"
        ElementsView.Columns.Add(MultiNo)

        ElementsView.Columns.Item(0).HeaderText = "Elem."
        ElementsView.Columns.Item(0).Name = "Elem"
        ElementsView.Columns.Item(0).ReadOnly = True
        ElementsView.Columns.Item(1).HeaderText = "Position"
        ElementsView.Columns.Item(1).Name = "Eposn"
        ElementsView.Columns.Item(2).HeaderText = "Length"
        ElementsView.Columns.Item(2).Name = "ELength"
        ElementsView.Columns.Item(3).HeaderText = "L +BCF"
        ElementsView.Columns.Item(3).Name = "PBCF"
        ElementsView.Columns.Item(4).HeaderText = "Diam."
        ElementsView.Columns.Item(4).Name = "EDiam"
        ElementsView.Columns.Item(5).HeaderText = "Material"
        ElementsView.Columns.Item(6).HeaderText = "Type"
        ElementsView.Columns.Item(7).HeaderText = "Segs/HW."
        ' Parameter headers start from the shared P1Head/P2Head values. CellEnter rewrites them
        ' per row.
        ElementsView.Columns.Item(8).HeaderText = P1Head
        ElementsView.Columns.Item(9).HeaderText = P2Head

        For i = 0 To ElementsView.ColumnCount - 1
            ElementsView.Columns(i).SortMode = DataGridViewColumnSortMode.NotSortable
        Next
        '
        ElementsView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill

    End Sub
    '
    Sub markdirty(ByVal mydirty As Boolean)
        If mydirty Then
            With MyArray(CurAElidx).AYagi
                .GAINDB = 0
                .FBRDB = 0
                .IMAGZ = 0
                .REALZ = 0
            End With
        End If

        unsaved((mydirty))
        '
    End Sub
    ''' <summary>
    ''' Sets DIRTY and colours the last-saved label red while changes are unsaved, black otherwise.
    ''' </summary>
    Sub unsaved(ByVal mydirty As Boolean)
        DIRTY = mydirty
        If mydirty Then
            lastsavedbox.ForeColor = Color.Red
        Else
            lastsavedbox.ForeColor = Color.Black
        End If
    End Sub

    ''' <summary>
    ''' Fills one grid row per element, converting stored values with int2ext and labelling rows
    ''' relative to the driven element.
    ''' </summary>
    Private Sub doelems()
        '
        ' to show the elements as a grid on the form
        Dim k As Int32
        Dim Ptype As Boolean = False
        Dim Mtype As Boolean = False
        Dim A As Int32
        '
        A = finddrv(MyArray(CurAElidx).AYagi)
        With MyArray(CurAElidx).AYagi
            ElementsView.RowCount = .Noel
            ' The boom-corrected length column appears only when a boom diameter is set.
            If .BOOMDIAM = 0 Then
                ElementsView.Columns("PBCF").Visible = False
            Else
                ElementsView.Columns("PBCF").Visible = True
            End If
            Ptype = False
            Mtype = False
            ' The parameter columns appear when any element's type uses them. FDSpace needs POpts
            ' 1 or 2, and MultiNo needs POpts 2.
            For k = 0 To .Noel - 1    'Procedure to work out which columns to hide
                Select Case POpts(.Elem(k).EType)
                    Case 1
                        Ptype = True
                    Case 2
                        Ptype = True
                        Mtype = True
                End Select
            Next
            ' Visibility is changed only when it differs, avoiding needless layout changes on each
            ' redraw.
            If ElementsView.Columns("FDSpace").Visible <> Ptype Then
                ElementsView.Columns("FDSpace").Visible = Ptype
            End If
            If ElementsView.Columns("MultiNo").Visible <> Mtype Then
                ElementsView.Columns("MultiNo").Visible = Mtype
            End If
            For k = 0 To ElementsView.RowCount - 1
                ' Rows before the driven element are R1, R2 and so on; the driven row is "Drv.";
                ' later rows are D1, D2 and so on. For example, with 5 elements and A = 1 the
                ' labels are R1, Drv., D1, D2, D3.
                Select Case k - A
                    Case Is < 0
                        ElementsView.Rows(k).Cells("Elem").Value = "R" + Format(k + 1, "##")
                    Case 0
                        ElementsView.Rows(k).Cells("Elem").Value = "Drv."
                    Case Is > 0
                        ElementsView.Rows(k).Cells("Elem").Value = "D" + Format(k - A, "##")
                End Select
                ElementsView.Rows(k).Cells("FDSpace").Value = int2ext(.Elem(k).P1)
                ElementsView.Rows(k).Cells("MultiNo").Value = int2ext(.Elem(k).P2)

                ElementsView.Rows(k).Cells("EPosn").Value = int2ext(.Elem(k).EPosn)
                ElementsView.Rows(k).Cells("ELength").Value = int2ext(.Elem(k).ELength)
                If .BOOMDIAM <> 0 Then
                    ElementsView.Rows(k).Cells("PBCF").Value = int2ext(.BCF * .BOOMDIAM + .Elem(k).ELength)
                Else
                    ElementsView.Rows(k).Cells("PBCF").Value = int2ext(.Elem(k).ELength)
                End If

                ElementsView.Rows(k).Cells("EDiam").Value = int2ext(.Elem(k).EDiam)
                ' A type index of ETypeMax or more displays as type 0, and a material index of 11
                ' or more as material 0. The stored element is not changed.
                If .Elem(k).EType < ETypeMax Then
                    ElementsView.Rows(k).Cells("EType").Value = ETypeTypes(.Elem(k).EType)
                Else
                    ElementsView.Rows(k).Cells("EType").Value = ETypeTypes(0)
                End If
                If .Elem(k).EMaterial < 11 Then
                    ElementsView.Rows(k).Cells("EMaterial").Value = EMaterialTypes(.Elem(k).EMaterial)
                Else
                    ElementsView.Rows(k).Cells("EMaterial").Value = EMaterialTypes(0)
                End If
                ' Non-driven counts from 5 to 123 are shown as stored; the driven count must also
                ' be odd. Anything else displays DefESegsOpt, so a driven element with 10 segments
                ' shows the default.
                If (k <> A) And (.Elem(k).ESegs > 4) And (.Elem(k).ESegs < 124) Then
                    ElementsView.Rows(k).Cells("ESegs").Value = .Elem(k).ESegs.ToString
                ElseIf (k = A) And (.Elem(k).ESegs Mod 2 = 1) And (.Elem(k).ESegs > 4) And (.Elem(k).ESegs < 124) Then
                    ElementsView.Rows(k).Cells("ESegs").Value = .Elem(k).ESegs.ToString
                Else
                    ElementsView.Rows(k).Cells("ESegs").Value = MyOptions.DefESegsOpt
                End If
            Next
        End With   ' End of Variable assignments
        '
    End Sub

    Private Sub Yagicad6_Paint(sender As Object, e As PaintEventArgs) Handles MyBase.Paint
        ' Each repaint rewrites all controls from the design.
        Call LoadItemsDirect()
    End Sub

    ''' <summary>
    ''' An empty file name from GetSaveToFile means the dialog was cancelled. Otherwise the design
    ''' is exported with 0 and new, default frequency and pattern ranges.
    ''' </summary>
    Private Sub ExportNec_Click(sender As Object, e As EventArgs) Handles ExportNec2.Click
        Dim filename = GetSaveToFile("*.nec", "Specify File to Create")
        Dim erange As New FRange
        Dim prange As New PRange
        If filename = "" Then Exit Sub

        exportnec(filename, MyArray(CurAElidx).AYagi, 0, erange, prange)

    End Sub

    ''' <summary>
    ''' Same cancel check, then myexport4nec2 writes the design.
    ''' </summary>
    Private Sub Export4Nec2_Click(sender As Object, e As EventArgs) Handles Export4Nec2.Click
        Dim filename As String
        filename = GetSaveToFile("*.nec", "Specify File to Create")
        If filename = "" Then Exit Sub
        Call myexport4nec2(filename, MyArray(CurAElidx).AYagi)
    End Sub

    ''' <summary>
    ''' Same cancel check, then the ASCII export.
    ''' </summary>
    Private Sub ASCIIToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ASCIIToolStripMenuItem.Click
        Dim filename As String
        filename = GetSaveToFile("*.asc", "Specify File to Create")
        If filename = "" Then Exit Sub
        Call myexportasc(filename, MyArray(CurAElidx).AYagi)
    End Sub

    Private Sub AntTemp_Click(sender As Object, e As EventArgs) Handles AntTemp.Click
        Dim FmPTVal As YPTForm

        ' Opens the antenna temperature dialog modally with nothing passed in.
        FmPTVal = New YPTForm()
        FmPTVal.ShowDialog()
    End Sub

    Private Sub FFTablesave_Click(sender As Object, e As EventArgs) Handles FFTablesave.Click

        Dim filename As String

        ' Same cancel check, then savefftab writes the table to the chosen file.
        filename = GetSaveToFile("*.txt", "Specify File to Create")
        If filename = "" Then Exit Sub
        Call savefftab(filename)
    End Sub

    Private Sub nectiemenu_Click(sender As Object, e As EventArgs) Handles nectiemenu.Click
        Dim progname As String

        ' Starts the helper program expected in the application's startup folder. If Shell throws,
        ' for example because the file is missing, the message is shown instead.
        progname = System.IO.Path.Combine(Application.StartupPath, "NEC-TIE.exe")
        Try
            Shell(progname, AppWinStyle.NormalFocus)
        Catch ex As Exception
            MsgBox("Problem with NEC-TIE - " & ex.Message)
        End Try
    End Sub

    Private Sub detailmenu_Click(sender As Object, e As EventArgs) Handles detailmenu.Click
        ' Shows the form's default instance, then disposes it so the next use gets a fresh one.
        YagiDetails.ShowDialog()
        YagiDetails.Dispose()
    End Sub

    Private Sub EzNECToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EzNECToolStripMenuItem.Click
        Dim filename As String

        ' Same cancel check, then EZfiles.SaveEZ writes the chosen file.
        filename = GetSaveToFile("*.EZ", "Specify File to Create")
        If filename = "" Then Exit Sub
        Call EZfiles.SaveEZ(filename)
    End Sub

    ''' <summary>
    ''' Relabels the two parameter columns for the entered row's element type. POpts 1 names only
    ''' the first library parameter, 2 names both, and anything else shows "NA". The shared
    ''' P1Head/P2Head are updated too.
    ''' </summary>
    Private Sub ElementsView_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles ElementsView.CellEnter
        Dim mytype As Int32
        '
        mytype = MyArray(CurAElidx).AYagi.Elem(e.RowIndex).EType
        Select Case POpts(mytype)
            Case 1
                P1Head = CurElemLibrary.ElementCell(mytype).Param(0).Name
                P2Head = "NA"
            Case 2
                P1Head = CurElemLibrary.ElementCell(mytype).Param(0).Name
                P2Head = CurElemLibrary.ElementCell(mytype).Param(1).Name
            Case Else
                P1Head = "NA"
                P2Head = "NA"
        End Select
        ElementsView.Columns(8).HeaderText = P1Head
        ElementsView.Columns(9).HeaderText = P2Head

    End Sub

    Private Sub elibmenu_Click(sender As Object, e As EventArgs) Handles elibmenu.Click
        ' Opens the element library viewer modally.
        ElViewer.ShowDialog()
    End Sub

End Class
