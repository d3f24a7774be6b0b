' Builds a tab-separated text report of the current Yagi design, MyArray(CurAElidx).AYagi, and
' runs three interactive tuning routines on that same design. Printcopy only reads the design;
' BOOM, RESONATE and GMAX change it and then call Yagicad6.unsaved(True). RESONATE and GMAX share
' one search pattern. They step a length or position by stepsize (a thousandth of a wavelength, at
' least 0.001) and rerun nec2bcalc after each change. They walk one way until the merit value
' drops, then walk the other way, and finally set the value at the vertex of a parabola through
' the last three equally spaced samples. A step counter checked against maxitr aborts either
' search and restores the starting value.
#Region "Imports"

Option Strict Off
Option Explicit On
Imports System.IO
Imports Microsoft.VisualBasic
Imports System
Imports System.Math
Imports System.Windows.Forms
#End Region

Partial Module Yag6Algos


    ''' <summary>
    ''' Assembles the whole report in s and then replaces the clipboard contents with it. Title,
    ''' Comments and LASTSAV fields equal to "NONE" are treated as unset and left out.
    ''' </summary>
    Public Sub Printcopy()

        Dim i As Integer

        Dim s As String = ""

        ' The clipboard is cleared before the report is built, so an exception further down leaves
        ' it empty rather than holding older text.
        My.Computer.Clipboard.Clear()

        With MyArray(CurAElidx).AYagi
            ' Only the major and minor parts of the application version go into the header line.
            s = My.Application.Info.Title & " " & My.Application.Info.Version.Major.ToString & "." & My.Application.Info.Version.Minor.ToString


            s = s & "   " & My.Application.Info.Copyright()
            s = s & vbCrLf & vbCrLf

            If .LASTSAV <> "NONE" Then
                s = s & "     File: " & .MYFILENAME & "       Last Saved: " & .LASTSAV & vbCrLf
            End If
            If .Title <> "NONE" Then
                s = s & "     Title: " & .Title & "     Source: " & .Source & vbCrLf
            End If
            If .Comments <> "NONE" Then
                s = s & "     Comments: " & .Comments & vbCrLf
            End If

            s = s & "     Copied " & DateString & "    " & TimeString & vbCrLf
            s = s & vbCrLf
            s = s & vbCrLf

            ' Columns are tab-separated, so pasting into a spreadsheet gives one column per field.
            ' Element numbers are printed 1-based although Elem is indexed from 0.
            s = s & "Elem." & vbTab & "Len" & vbTab & "Posn." & vbTab & "Diam." & vbTab & "Type" & vbTab & "Material" & vbTab & "Segs." & vbCrLf
            For i = 0 To .Noel - 1
                ' With a conductive boom, the Len column shows each stored length plus BCF times
                ' the boom diameter in display units. For example, BCF 0.3 and a displayed boom of
                ' 20 add 6 to every printed length, while the stored lengths stay unchanged.
                If .BOOMDIAM <> 0 Then
                    ' "#0.###" rounds to at most three decimals, so 1.23456 prints as 1.235. The
                    ' position format "#0.0##" always keeps at least one decimal, so 2 prints as
                    ' 2.0.
                    s = s & Format(i + 1, "#0") & vbTab & Format(.BCF * int2ext(.BOOMDIAM) + int2ext((.Elem(i).ELength)), "#0.###") & vbTab & Format(int2ext((.Elem(i).EPosn)), "#0.0##") & vbTab & Format(int2ext((.Elem(i).EDiam)), "#0.###")
                    s = s & vbTab & ETypeTypes(.Elem(i).EType) & vbTab & EMaterialTypes(.Elem(i).EMaterial) & vbTab & Format((.Elem(i).ESegs), "#0") & vbCrLf
                Else
                    s = s & Format(i + 1, "#0") & vbTab & Format(int2ext((.Elem(i).ELength)), "#0.###") & vbTab & Format(int2ext((.Elem(i).EPosn)), "#0.0##") & vbTab & Format(int2ext((.Elem(i).EDiam)), "#0.###")
                    s = s & vbTab & ETypeTypes(.Elem(i).EType) & vbTab & EMaterialTypes(.Elem(i).EMaterial) & vbTab & Format((.Elem(i).ESegs), "#0") & vbCrLf

                End If
            Next
            s = s & vbCrLf

            ' IF DISPLAY UNITS SET THEN PRINT ...
            Select Case MyOptions.Dims
                ' Dims chooses which unit note is printed. Any value other than 1 to 3 gets the
                ' same meters note as 0.
                Case 0
                    s = s & "     Note all dimensions in meters, with spaces measured from the first element " & vbCrLf
                Case 1
                    s = s & "     Note all dimensions in inches, with spaces measured from the first element " & vbCrLf
                Case 2
                    s = s & "     Note all dimensions in wavelengths, with spaces measured from the first element " & vbCrLf
                Case 3
                    s = s & "     Note all dimensions in millimetres, with spaces measured from the first element " & vbCrLf
                Case Else
                    s = s & "     Note all dimensions in meters, with spaces measured from the first element " & vbCrLf
            End Select


            ' The boom and correction-factor note appears only when a boom diameter is set. Only
            ' the custom choice (2) also prints the factor itself, rounded to two decimals.
            If .BOOMDIAM <> 0 Then
                Select Case MyOptions.boomopt
                    Case 0
                        s = s & "     Boom Diam   " & Format(int2ext(.BOOMDIAM), "0.0##") & "  Element lengths displayed using NBS correction factor" & vbCrLf

                    Case 1
                        s = s & "     Boom Diam   " & Format(int2ext(.BOOMDIAM), "0.0##") & "  Element lengths displayed using GE3SEK/DL6WU correction factor" & vbCrLf

                    Case 2
                        s = s & "     Boom Diam   " & Format(int2ext(.BOOMDIAM), "0.0##") & "  Element lengths displayed using Custom Correction factor" & vbCrLf
                        s = s & "     Correction Factor  =  " & Format(.BCF, "0.##") & vbCrLf

                    Case Else
                        s = s & "     Boom Diam   " & Format(int2ext(.BOOMDIAM), "0.0##") & "  Element lengths displayed using GE3SEK/DL6WU correction factor" & vbCrLf
                End Select
            End If

            s = s & vbCrLf

            s = s & "     Frequency = " & Format(.FREQ, "###0.0#") & "( MHz)" & vbCrLf
            s = s & vbCrLf

            ' A GAINDB of exactly 0 is taken to mean there are no calculated results, so
            ' impedance, gain, front-to-back and efficiency are all omitted.
            If .GAINDB <> 0 Then
                s = s & "     Input Impedance = " & Format(.REALZ, "###0.0#") & " J " & Format(.IMAGZ, "####0.0#") & " Ohms" & vbCrLf
                ' gainopt 0 reports gain in dBd by subtracting dBi2dBd from the stored dBi figure.
                ' Any other value prints the stored figure unchanged.
                If MyOptions.gainopt = 0 Then
                    s = s & "     Forward Gain = " & Format(.GAINDB - dBi2dBd, "#0.0") & " dBd" & vbCrLf
                Else
                    s = s & "     Forward Gain = " & Format(.GAINDB, "#0.0") & " dBi" & vbCrLf
                End If

                s = s & "     Front-to-Back Ratio = " & Format(.FBRDB, "#0.0") & " dB" & vbCrLf
                s = s & vbCrLf

                s = s & vbCrLf
                s = s & "     Calculated Eff: " & Format(.EFF, "##0.0") & " %" & vbCrLf
                s = s & vbCrLf

                s = s & vbCrLf
            End If

            ' SHOW MATCH PARAMETERS IF CAN...
            Select Case .MATCHT
                ' MATCHT chooses the match block. Any value not listed here adds no match section,
                ' and ZREQ is appended exactly as stored, with no formatting.
                Case "TEE"
                    s = s & "      TEE Match Parameters   " & vbCrLf
                    s = s & "      Arm Diameter  " & Format(.MDIAM, "0.0###") & "   Spacing  " & Format(.MSPACE, "0.0###") & vbCrLf
                    s = s & "      Arm Length  " & Format(.MLENGTH, "#0.0##") & "   Required Cap (pF) " & Format(.MCAP, "####0.0") & vbCrLf
                    s = s & "      Matching Impedance  " & .ZREQ & vbCrLf

                Case "GAMMA"
                    s = s & "     Gamma Match Parameters   " & vbCrLf

                    s = s & "     Arm Diameter  " & Format(.MDIAM, "0.0###") & "   Spacing  " & Format(.MSPACE, "0.0###") & vbCrLf
                    s = s & "     Arm Length  " & Format(.MLENGTH, "#0.0##") & "   Required Cap (pF) " & Format(.MCAP, "####0.0") & vbCrLf
                    s = s & "     Matching Impedance  " & .ZREQ & vbCrLf

                Case "TEENOC"
                    s = s & "      TEE Match Parameters  (No C)  " & vbCrLf
                    s = s & "      Arm Diameter " & Format(.MDIAM, "0.0###") & "   Spacing  " & Format(.MSPACE, "0.0###") & vbCrLf
                    s = s & "      Arm Length  " & Format(.MLENGTH, "#0.0##") & vbCrLf
                    s = s & "      Matching Impedance  " & .ZREQ & vbCrLf

                Case "GAMMANOC"
                    s = s & "     Gamma Match Parameters (No C)  " & vbCrLf
                    s = s & "     Arm Diameter " & Format(.MDIAM, "0.0###") & "   Spacing   " & Format(.MSPACE, "0.0###") & vbCrLf
                    s = s & "     Arm Length  " & Format(.MLENGTH, "#0.0##") & vbCrLf
                    s = s & "     Matching Impedance  " & .ZREQ & vbCrLf

                Case "OMEGA"
                    s = s & "     Omega Match Parameters   " & vbCrLf
                    s = s & "     Arm Diameter " & Format(.MDIAM, "0.0###") & "   Spacing  " & Format(.MSPACE, "0.0###") & vbCrLf
                    s = s & "     Arm Length " & Format(.MLENGTH, "#0.0##") & "   Required Cap C1(pF) " & Format(.MCAP, "####0.0") & vbCrLf
                    s = s & "     Required Cap C2(pF) " & Format(.MCAP2, "####0.0") & "  Matching Impedance  " & .ZREQ & vbCrLf

                Case "IND"
                    s = s & "     L Match Parameters   " & vbCrLf
                    ' For the inductive match, MCAP holds an inductance in uH rather than a
                    ' capacitance, and it is printed with up to four decimals.
                    s = s & "     Required Inductance (uH) " & Format(.MCAP, "####0.0###") & vbCrLf
                    s = s & "     Matching Impedance  " & .ZREQ & vbCrLf

                Case "CAP"
                    s = s & "     C Match Parameters   " & vbCrLf
                    s = s & "     Required Capacitance (pF) " & Format(.MCAP, "####0.0###") & vbCrLf
                    s = s & "     Matching Impedance  " & .ZREQ & vbCrLf

                Case "FOLDED"
                    s = s & "     Folded Dipole Match Parameters   " & vbCrLf
                    s = s & "     Arm Diameter " & Format(.MDIAM, "0.0###") & "   Spacing  " & Format(.MSPACE, "0.0###") & vbCrLf
                    s = s & "     Required Cap  (pF) " & Format(.MCAP, "####0.0") & vbCrLf
                    s = s & "     Matching Impedance  " & .ZREQ & vbCrLf

                Case "HAIRPIN"
                    s = s & "     Hairpin Match Parameters   " & vbCrLf
                    s = s & "     Hairpin Rod Diameter " & Format(.MDIAM, "0.0###") & "ROD SPACING (M) " & Format(.MSPACE, "0.0###") & vbCrLf
                    s = s & "     Hairpin Length " & Format(.MLENGTH, "#0.0##") & vbCrLf
                    s = s & "     Matching Impedance  " & .ZREQ & vbCrLf

            End Select

        End With
        ' The text is placed on the clipboard only after the full report has been assembled.
        My.Computer.Clipboard.SetText(s)

    End Sub

    '=================================================================================
    Public Sub RESONATE(ByRef resval As Single)
        'DOES SINGLE RESONATE USING BISECTOR LOOP
        Dim diri As Integer
        ' midsolstart and midsolend start at -1, which marks that the lower or upper neighbour
        ' sample has not yet been found. DELFORCE holds the best merit seen so far.
        Dim stepsize, midsolstart, midsolend, DELFORCE As Single
        ' This doesnt know about Parasitic elements - ONLY CHANGES DRIVEN
        Dim LoopCount As Integer
        ' mintemp keeps the starting length, not a minimum; every abort path writes it back.
        ' diritemp tracks the length with the best merit.
        Dim mintemp, diritemp As Single
        LoopCount = 0
        Yagicad6.Cursor = Cursors.WaitCursor
        ' Only this one element is lengthened or shortened; every other element keeps its size
        ' during the search.
        diri = finddrv(MyArray(CurAElidx).AYagi) ' RESONATE ONLY LENGTH OF FIRST DRIVEN ELEMENT
        ' For example, FREQ 144 gives a stepsize of 0.2997925 / 144 = 0.00208. Above about 299.8
        ' MHz the quotient falls below 0.001 and is raised to 0.001, so at 432 MHz the step is
        ' 0.001 rather than 0.00069.
        stepsize = 0.2997925 / MyArray(CurAElidx).AYagi.FREQ
        If stepsize < 0.001 Then stepsize = 0.001
        midsolend = -1
        midsolstart = -1

        ' The design is calculated once first, so that IMAGZ matches the current length before the
        ' starting merit is taken from it.
        nec2bcalc(MyArray(CurAElidx).AYagi)
        diritemp = MyArray(CurAElidx).AYagi.Elem(diri).ELength
        mintemp = diritemp
        ' The merit is 10000 minus the distance of IMAGZ from resval, so a higher value is better
        ' and exact resonance scores 10000. For example, IMAGZ 12 with resval 0 gives 9988.
        DELFORCE = 10000 - Abs(MyArray(CurAElidx).AYagi.IMAGZ - resval)

        ' The first loop shortens the element one step at a time while the merit keeps rising. The
        ' first drop stores that merit as the sample one step below diritemp.
        Do While midsolstart = -1
            MyArray(CurAElidx).AYagi.Elem(diri).ELength = MyArray(CurAElidx).AYagi.Elem(diri).ELength - stepsize
            LoopCount += 1
            ' LoopCount is shared by both loops, so the 200-step limit covers the whole search. On
            ' reaching it, the starting length is put back and recalculated.
            If LoopCount > maxitr Then
                MsgBox("Maximum iterations exceeded without convergence", MsgBoxStyle.Critical, "YagiCAD")
                MyArray(CurAElidx).AYagi.Elem(diri).ELength = mintemp
                nec2bcalc(MyArray(CurAElidx).AYagi)
                Yagicad6.Cursor = Cursors.Default
                Exit Sub
            End If
            nec2bcalc(MyArray(CurAElidx).AYagi)

            ' Only a strict drop ends the walk. An equal merit counts as progress, so the walk
            ' continues and the best length moves along.
            If (10000 - Abs(MyArray(CurAElidx).AYagi.IMAGZ - resval)) < DELFORCE Then
                midsolstart = 10000 - Abs(MyArray(CurAElidx).AYagi.IMAGZ - resval)
            Else
                diritemp = MyArray(CurAElidx).AYagi.Elem(diri).ELength
                DELFORCE = 10000 - Abs(MyArray(CurAElidx).AYagi.IMAGZ - resval)

            End If
        Loop


        ' The second loop steps up from diritemp. Each gain shifts the window: the old best merit
        ' becomes the lower sample, and diritemp moves up one step. On exit the three samples sit
        ' at diritemp - stepsize, diritemp and diritemp + stepsize.
        Do While midsolend = -1
            MyArray(CurAElidx).AYagi.Elem(diri).ELength = diritemp + stepsize
            LoopCount += 1
            If LoopCount > maxitr Then
                MsgBox("Maximum iterations exceeded without convergence", MsgBoxStyle.Critical, "YagiCAD")
                MyArray(CurAElidx).AYagi.Elem(diri).ELength = mintemp
                nec2bcalc(MyArray(CurAElidx).AYagi)
                Yagicad6.Cursor = Cursors.Default
                Exit Sub
            End If
            nec2bcalc(MyArray(CurAElidx).AYagi)

            If (10000 - Abs(MyArray(CurAElidx).AYagi.IMAGZ - resval)) < DELFORCE Then
                midsolend = 10000 - Abs(MyArray(CurAElidx).AYagi.IMAGZ - resval)
            Else
                midsolstart = DELFORCE
                diritemp = MyArray(CurAElidx).AYagi.Elem(diri).ELength
                DELFORCE = 10000 - Abs(MyArray(CurAElidx).AYagi.IMAGZ - resval)
            End If

        Loop
        ' min = M + D(S - E)/(2*S - 4*DELF + 2*E)
        MyArray(CurAElidx).AYagi.Elem(diri).ELength = diritemp + stepsize * (midsolstart - midsolend) / (2 * midsolstart - 4 * DELFORCE + 2 * midsolend)

        ' The vertex step before this call works as follows. With samples 9990, 9995 and 9992 and
        ' a step of 0.002, the offset is 0.002*(9990-9992)/(19980-39980+19984) = 0.00025, which
        ' moves the length toward the better upper neighbour. This call then refreshes the results
        ' for the new length.
        nec2bcalc(MyArray(CurAElidx).AYagi)

        Yagicad6.Cursor = Cursors.Default
        ' Flags the design as changed only when the search finishes normally. The abort paths exit
        ' before reaching this line.
        Yagicad6.unsaved(True)

    End Sub

    '=================================================================================

    '=================================================================================
    Public Function getfp(ByRef sPrompt As String, ByRef sHeading As String, ByRef MyDefault As Single) As Single
        ' GENERIC GET SINGLE FLOATING POINT VALUE FUNCTION  - 
        ' prompt etc set by caller
        ' RETURNS VALUE OR -9999 IN CALLER UNITS
        Dim InputString As String
        Dim myvallar As Single


        ' The default value is shown with "###0.0###", so 12.5 appears as 12.5 and 0.25 as 0.25.
        InputString = InputBox(sPrompt, sHeading, MyDefault.ToString("###0.0###"), -1, -1)

        ' Cancel makes InputBox return an empty string, which IsNumeric rejects. Cancel and any
        ' non-numeric entry therefore both yield -9999.
        If IsNumeric(InputString) Then
            ' CSng parses the text using the current culture's decimal separator.
            myvallar = CSng(InputString)
        Else
            myvallar = -9999
        End If
        getfp = myvallar
    End Function
    '=================================================================================
    Public Sub BOOM()
        Dim myvallar, boomwl As Single
        Dim InputString As String

        With MyArray(CurAElidx).AYagi

            ' With no boom set, the prompt is pre-filled with a suggestion based on the last
            ' element's position. A last element at 3.0 gives 3.0/200 + 0.015 = 0.03 in stored
            ' units.
            If .BOOMDIAM = 0 Then .BOOMDIAM = CSng(.Elem(.Noel - 1).EPosn / 200 + 0.015)
            ' The value is shown in display units through int2ext, and whatever is typed is
            ' converted back to stored units with ext2int.
            InputString = InputBox("BOOM DIAM. (0 = No Boom/Non Conductive) : ", "Add/Remove Conductive Boom", Format(int2ext(.BOOMDIAM), "#0.####"), -1, -1)
            If IsNumeric(InputString) Then
                myvallar = CSng(InputString)
                .BOOMDIAM = ext2int(myvallar)
            Else
                ' A non-numeric entry or Cancel sets the diameter to 0, which removes the boom
                ' instead of keeping the previous value.
                .BOOMDIAM = 0
            End If
            ' boomwl scales the diameter by FREQ / SoL; both BCF formulas below take it as their
            ' input.
            boomwl = CSng(.BOOMDIAM * .FREQ / SoL)


            If .BOOMDIAM <> 0 Then
                Select Case MyOptions.boomopt
                    Case 1
                        ' For example, boomwl 0.01 gives 12.5975*0.01 - 114.5*0.0001 = 0.1145.
                        .BCF = 12.5975 * boomwl - 114.5 * boomwl * boomwl
                        MsgBox("Boom Diam. now " + (int2ext(.BOOMDIAM)).ToString + extunits() + vbCrLf + "BCF type is GE3SEK, value = " & .BCF.ToString & vbCrLf & "Set BCF type etc. in Tools/Options")
                    Case 2
                        ' The custom choice copies the factor from the options and does not depend
                        ' on the boom diameter.
                        .BCF = MyOptions.CustBCF
                        MsgBox("Boom Diam. now " + (int2ext(.BOOMDIAM)).ToString + extunits() + vbCrLf + "BCF type is Custom, value = " & .BCF.ToString & vbCrLf & "Set BCF type etc. in Tools/Options")
                    Case Else
                        ' For example, boomwl 0.01 gives 11.9088*0.01 + 0.1686 = 0.2877. Option 0
                        ' and any unlisted value both use this formula.
                        .BCF = 11.9088 * boomwl + 0.1686
                        MsgBox("Boom Diam. now " + (int2ext(.BOOMDIAM)).ToString + extunits() + vbCrLf + "BCF type is NBS, value = " & .BCF.ToString & vbCrLf & "Set BCF type etc. in Tools/Options")

                End Select

            Else
                ' With no boom, BCF is zeroed so that nothing is added to the lengths printed by
                ' Printcopy.
                .BCF = 0
                MsgBox("Boom Set to non conductive/ Not Present, BCF Ignored")
            End If


        End With
        Yagicad6.unsaved(True)
    End Sub
    '=================================================================================
    Public Sub GMAX()
        ' For current element (L or S)  either changes either length or spacing of the curren element
        ' to find gain peak value - steps by a thousandth of a wavelength (at least 1mm) then runs fine search around max 
        ' length/spacing of element using second order polynomial fit and equation
        ' Lmin = L + s(A - B)/(2A - 4c + 2B) - does final check for better result and restores the
        ' original value if the gain got worse.
        Dim iterations As Integer  ' run limiter 
        Dim dIni, dFin As Single
        Dim mintemp, stepsize, midsolstart, midsolend, DELFORCE As Single
        Dim dlgResult As System.Windows.Forms.DialogResult
        Dim ELnum As Integer    ' element no. to be optimised 
        Dim Etype As String    ' element type = length or spacing 

        ' The AutoOpt dialog supplies which element to optimise and whether to vary its length (L)
        ' or its spacing (S). DiagType 0 is set before the dialog is shown.
        Dim GainAutoman As New AutoOpt
        With GainAutoman
            .MyTitle = "Gain Optimisation"
            .DiagType = 0
            dlgResult = GainAutoman.ShowDialog()
            ' Cancel leaves the sub before the cursor changes or anything is calculated, so the
            ' design stays untouched.
            If dlgResult = System.Windows.Forms.DialogResult.Cancel Then Exit Sub
            ' If Etype is neither L nor S, neither branch runs. dIni and dFin then remain 0, and
            ' the final message reports 0 for both.
            Etype = .Etype  '  either L or S
            ELnum = .ELnum  ' item to be optimised 
        End With

        iterations = 0

        Yagicad6.Cursor = Cursors.WaitCursor

        With MyArray(CurAElidx).AYagi
            '*****************************************************************
            If Etype = "L" Then
                ' BISECTION LENGTH


                stepsize = 0.2997925 / MyArray(CurAElidx).AYagi.FREQ
                If stepsize < 0.001 Then stepsize = 0.001
                midsolend = -1
                midsolstart = -1

                nec2bcalc(MyArray(CurAElidx).AYagi)
                ' mintemp keeps the starting length so it can be restored. dFin holds the best
                ' length during the search and is later reused to hold the final gain.
                mintemp = .Elem(ELnum).ELength
                dFin = .Elem(ELnum).ELength
                ' dIni is the gain before any change. It is compared with the final gain to decide
                ' whether the result is kept.
                dIni = .GAINDB

                DELFORCE = .GAINDB

                Do While midsolstart = -1
                    .Elem(ELnum).ELength = .Elem(ELnum).ELength - stepsize
                    iterations += 1
                    ' iterations counts steps across both loops. On passing 200, the starting
                    ' length is restored and recalculated.
                    If iterations > maxitr Then
                        MsgBox("Maximum iterations exceeded without convergence", MsgBoxStyle.Critical, "YagiCAD")
                        .Elem(ELnum).ELength = mintemp
                        nec2bcalc(MyArray(CurAElidx).AYagi)
                        Yagicad6.Cursor = Cursors.Default
                        Exit Sub
                    End If
                    nec2bcalc(MyArray(CurAElidx).AYagi)

                    ' Gain is maximised directly, with no merit transform. Only a strict drop ends
                    ' the walk, while an equal gain moves the best length along.
                    If .GAINDB < DELFORCE Then
                        midsolstart = .GAINDB
                    Else
                        dFin = .Elem(ELnum).ELength
                        DELFORCE = .GAINDB
                    End If
                Loop

                Do While midsolend = -1
                    ' Each upward try starts from the best length so far, so the samples stay one
                    ' step apart around dFin.
                    .Elem(ELnum).ELength = dFin + stepsize
                    iterations += 1
                    If iterations > maxitr Then
                        MsgBox("Maximum iterations exceeded without convergence", MsgBoxStyle.Critical, "YagiCAD")
                        .Elem(ELnum).ELength = mintemp
                        nec2bcalc(MyArray(CurAElidx).AYagi)
                        Yagicad6.Cursor = Cursors.Default
                        Exit Sub
                    End If
                    nec2bcalc(MyArray(CurAElidx).AYagi)

                    If .GAINDB < DELFORCE Then
                        midsolend = .GAINDB
                    Else
                        midsolstart = DELFORCE
                        dFin = .Elem(ELnum).ELength
                        DELFORCE = .GAINDB
                    End If
                Loop

                ' min = M + D(S - E)/(2*S - 4*DELF + 2*E)
                .Elem(ELnum).ELength = dFin + stepsize * (midsolstart - midsolend) / (2 * midsolstart - 4 * DELFORCE + 2 * midsolend)


                ' After the vertex step above, the design is recalculated and dFin now holds the
                ' resulting gain rather than a length.
                nec2bcalc(MyArray(CurAElidx).AYagi)
                dFin = .GAINDB
                ' If the fitted length gives less gain than at the start, the original length is
                ' restored and recalculated, so the reported gain never ends below dIni.
                If dIni > dFin Then
                    ' SOMETHING VERY BAD HAPPENENED - PUT THINGS BACK.
                    .Elem(ELnum).ELength = mintemp
                    nec2bcalc(MyArray(CurAElidx).AYagi)
                    dFin = .GAINDB
                End If
                '*****************************************************************
            ElseIf Etype = "S" Then
                'BISECTION SPACING
                stepsize = 0.2997925 / MyArray(CurAElidx).AYagi.FREQ
                If stepsize < 0.001 Then stepsize = 0.001
                midsolend = -1
                midsolstart = -1

                nec2bcalc(MyArray(CurAElidx).AYagi)
                ' The spacing branch follows the length branch step for step, moving EPosn instead
                ' of ELength.
                mintemp = .Elem(ELnum).EPosn
                dFin = .Elem(ELnum).EPosn
                dIni = .GAINDB

                DELFORCE = .GAINDB

                Do While midsolstart = -1
                    ' Moving the position by whole steps can carry the element past a neighbour's
                    ' position during the search.
                    .Elem(ELnum).EPosn = .Elem(ELnum).EPosn - stepsize
                    iterations += 1
                    If iterations > maxitr Then
                        MsgBox("Maximum iterations exceeded without convergence", MsgBoxStyle.Critical, "YagiCAD")
                        .Elem(ELnum).EPosn = mintemp
                        nec2bcalc(MyArray(CurAElidx).AYagi)
                        Yagicad6.Cursor = Cursors.Default
                        Exit Sub
                    End If
                    nec2bcalc(MyArray(CurAElidx).AYagi)

                    If .GAINDB < DELFORCE Then
                        midsolstart = .GAINDB
                    Else
                        dFin = .Elem(ELnum).EPosn
                        DELFORCE = .GAINDB
                    End If
                Loop

                Do While midsolend = -1
                    .Elem(ELnum).EPosn = dFin + stepsize
                    iterations += 1
                    If iterations > maxitr Then
                        MsgBox("Maximum iterations exceeded without convergence", MsgBoxStyle.Critical, "YagiCAD")
                        .Elem(ELnum).EPosn = mintemp
                        nec2bcalc(MyArray(CurAElidx).AYagi)
                        Yagicad6.Cursor = Cursors.Default
                        Exit Sub
                    End If
                    nec2bcalc(MyArray(CurAElidx).AYagi)

                    If .GAINDB < DELFORCE Then
                        midsolend = .GAINDB
                    Else
                        midsolstart = DELFORCE
                        dFin = .Elem(ELnum).EPosn
                        DELFORCE = .GAINDB
                    End If
                Loop

                ' min = M + D(S - E)/(2*S - 4*DELF + 2*E)
                .Elem(ELnum).EPosn = dFin + stepsize * (midsolstart - midsolend) / (2 * midsolstart - 4 * DELFORCE + 2 * midsolend)


                nec2bcalc(MyArray(CurAElidx).AYagi)
                dFin = .GAINDB
                If dIni > dFin Then
                    ' SOMETHING VERY BAD HAPPENENED - PUT THINGS BACK.
                    .Elem(ELnum).EPosn = mintemp
                    nec2bcalc(MyArray(CurAElidx).AYagi)
                    dFin = .GAINDB
                Else
                    ' The element list is re-sorted only when a new position is kept. Restored
                    ' positions and any length change leave the order as it was.
                    BubbleSortElems(MyArray(CurAElidx).AYagi)
                End If
            End If

            '*****************************************************************
        End With
        ' Str puts a leading space before non-negative numbers, and the gains are printed
        ' unrounded.
        MsgBox(" Initial value was " + Str(dIni) + " dB now " + Str(dFin) + " dB ", MsgBoxStyle.OkOnly, "YagiCAD")

        Yagicad6.Cursor = Cursors.Default

        ' The design is flagged as changed even when the original value was restored.
        Yagicad6.unsaved(True)
    End Sub

End Module
