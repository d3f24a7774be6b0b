' Tunes one element's length or boom position to improve either the front/back ratio (FBMAX) or a
' sidelobe figure (CMAX), and also covers NEC output parsing, sidelobe statistics and
' equivalent-diameter calculators for non-round conductors. Both optimisers share one search: step
' the chosen dimension down until the figure worsens, step it up until it worsens, then fit a
' parabola through the best point and its two neighbours. They work on MyArray(CurAElidx).AYagi in
' place and re-evaluate it after every trial step, through nec2bcalc or through GETSLR and
' getnec2pattern. getnec2gen runs the external NEC engine and parses its text output into GData,
' calling DoSideLobe for each frequency. LSHAPE, RECTANGLE and FDEFF prompt for dimensions through
' getfp and store an effective diameter in SEFDIAM.
Imports System.IO
Partial Module Yag6Algos
    '*********************************** Critical Dimension Optimiser *********************************

    Sub FBMAX()
        ' Maximises FBRDB by moving one element's length ("L") or position ("S"), chosen in the
        ' AutoOpt dialog. The change is kept only if FBRDB does not end up lower than at the
        ' start.
        Dim steper, origval As Single, newval As Single
        Dim Ptype As String
        Dim Eldrvn As Integer

        ' Count is shared by the downward and upward walks, so MAXCOUNT limits the total number of
        ' trial evaluations, not each walk separately.
        Const MAXCOUNT As Integer = maxitr

        Dim Count As Integer = 0

        Dim aoform As New AutoOpt
        aoform.MyTitle = "F/B Optimisation"
        ' DiagType 0 selects the dialog layout for front/back work; CMAX passes 1 and reads the
        ' extra EHtype and Stype fields.
        aoform.DiagType = 0

        ' Cancel leaves before the wait cursor is set, so nothing needs undoing.
        If aoform.ShowDialog = DialogResult.Cancel Then Exit Sub

        Ptype = aoform.Etype
        Eldrvn = aoform.ELnum

        Yagicad6.Cursor = Cursors.WaitCursor

        With MyArray(CurAElidx).AYagi
            If Ptype = "L" Then
                ' The step is 0.2997925 divided by FREQ, with a floor of 0.001. For example FREQ
                ' 144 gives about 0.00208, while FREQ 500 gives 0.0006, which is raised to 0.001.
                steper = 0.2997925 / MyArray(CurAElidx).AYagi.FREQ
                If steper < 1 / 1000 Then steper = 1 / 1000

                Dim thesteep As Single, thesmalls As Single
                ' -1 marks "neighbour value not found yet". thesmalls will hold the figure one
                ' step below the best point and thesteep the figure one step above it.
                thesmalls = -1
                thesteep = -1
                Dim OrigLength As Single, lastval As Single
                ' The model is evaluated first so that FBRDB describes the unchanged antenna
                ' before it is taken as the baseline.
                Call nec2bcalc(MyArray(CurAElidx).AYagi)
                OrigLength = .Elem(Eldrvn).ELength
                ' lastval keeps the starting length. It is restored on iteration overflow or when
                ' the final result is worse.
                lastval = OrigLength
                Dim lastFB As Single
                lastFB = .FBRDB
                origval = .FBRDB

                ' Downward walk: each step that does not lower FBRDB becomes the new best point
                ' (OrigLength, lastFB). The first step that lowers it ends the loop and records
                ' that value as the lower neighbour.
                Do Until thesmalls <> -1
                    .Elem(Eldrvn).ELength = .Elem(Eldrvn).ELength - steper
                    Count = Count + 1
                    ' On overflow the original length is restored and the sub exits without the
                    ' summary message and without marking the design unsaved.
                    If Count > MAXCOUNT Then
                        MsgBox("Maximum iterations exceeded without convergence", MsgBoxStyle.Critical, "YagiCAD")
                        .Elem(Eldrvn).ELength = lastval
                        Yagicad6.Cursor = Cursors.Default
                        Exit Sub
                    End If
                    Call nec2bcalc(MyArray(CurAElidx).AYagi)
                    If .FBRDB < lastFB Then
                        thesmalls = .FBRDB
                    Else
                        OrigLength = .Elem(Eldrvn).ELength
                        lastFB = .FBRDB
                    End If
                Loop

                ' Upward walk from the best point: a step that lowers FBRDB becomes the upper
                ' neighbour. A step that does not lower it moves the best point up, and the old
                ' best value becomes the lower neighbour.
                Do Until thesteep <> -1
                    .Elem(Eldrvn).ELength = OrigLength + steper
                    Count = Count + 1
                    If Count > MAXCOUNT Then
                        MsgBox("Maximum iterations exceeded without convergence", MsgBoxStyle.Critical, "YagiCAD")
                        .Elem(Eldrvn).ELength = lastval
                        Yagicad6.Cursor = Cursors.Default
                        Exit Sub
                    End If
                    Call nec2bcalc(MyArray(CurAElidx).AYagi)
                    If .FBRDB < lastFB Then
                        thesteep = .FBRDB
                    Else
                        ' The previous centre is exactly one step below the new centre, so its
                        ' value is the correct lower neighbour for the parabola fit.
                        thesmalls = lastFB
                        OrigLength = .Elem(Eldrvn).ELength
                        lastFB = .FBRDB
                    End If
                Loop

                ' Vertex of the parabola through (-step, thesmalls), (0, lastFB), (+step,
                ' thesteep). For example 10, 12 and 11 give (10-11)/(20-48+22) = 1/6, so the
                ' length moves one sixth of a step up from OrigLength.
                .Elem(Eldrvn).ELength = OrigLength + steper * (thesmalls - thesteep) / (2 * thesmalls - 4 * lastFB + 2 * thesteep)

                ' The interpolated length is evaluated again so that newval is a real result and
                ' not the fitted estimate.
                Call nec2bcalc(MyArray(CurAElidx).AYagi)

                newval = .FBRDB
                ' If the final FBRDB is lower than at the start, the original length is restored
                ' and the model is recalculated, so the reported value matches the kept geometry.
                If origval > newval Then
                    .Elem(Eldrvn).ELength = lastval
                    Call nec2bcalc(MyArray(CurAElidx).AYagi)
                    newval = .FBRDB
                End If
            ElseIf Ptype = "S" Then

                ' Same search as the length branch, applied to EPosn. The only difference is the
                ' BubbleSortElems call when the new position is kept.
                steper = 0.2997925 / MyArray(CurAElidx).AYagi.FREQ
                If steper < 1 / 1000 Then steper = 1 / 1000

                Dim thesteep As Single, thesmalls As Single
                thesmalls = -1
                thesteep = -1
                Dim OrigPosn As Single, lastval As Single
                Call nec2bcalc(MyArray(CurAElidx).AYagi)
                OrigPosn = .Elem(Eldrvn).EPosn
                lastval = OrigPosn
                Dim lastFB As Single
                lastFB = .FBRDB
                origval = .FBRDB

                ' Downward walk on position; the best position and its FBRDB advance while the
                ' value does not fall.
                Do Until thesmalls <> -1
                    .Elem(Eldrvn).EPosn = .Elem(Eldrvn).EPosn - steper
                    Count = Count + 1
                    If Count > MAXCOUNT Then
                        MsgBox("Maximum iterations exceeded without convergence", MsgBoxStyle.Critical, "YagiCAD")
                        .Elem(Eldrvn).EPosn = lastval
                        Yagicad6.Cursor = Cursors.Default
                        Exit Sub
                    End If
                    Call nec2bcalc(MyArray(CurAElidx).AYagi)

                    If .FBRDB < lastFB Then
                        thesmalls = .FBRDB
                    Else
                        OrigPosn = .Elem(Eldrvn).EPosn
                        lastFB = .FBRDB
                    End If
                Loop

                ' Upward walk on position from the best point found so far; the rules match the
                ' length branch.
                Do Until thesteep <> -1
                    .Elem(Eldrvn).EPosn = OrigPosn + steper
                    Count = Count + 1
                    If Count > MAXCOUNT Then
                        MsgBox("Maximum iterations exceeded without convergence", MsgBoxStyle.Critical, "YagiCAD")
                        .Elem(Eldrvn).EPosn = lastval
                        Yagicad6.Cursor = Cursors.Default
                        Exit Sub
                    End If
                    Call nec2bcalc(MyArray(CurAElidx).AYagi)
                    If .FBRDB < lastFB Then
                        thesteep = .FBRDB
                    Else
                        thesmalls = lastFB
                        OrigPosn = .Elem(Eldrvn).EPosn
                        lastFB = .FBRDB
                    End If
                Loop

                ' The same three-point parabola vertex as the length branch, offset from OrigPosn.
                .Elem(Eldrvn).EPosn = OrigPosn + steper * (thesmalls - thesteep) / (2 * thesmalls - 4 * lastFB + 2 * thesteep)

                Call nec2bcalc(MyArray(CurAElidx).AYagi)
                newval = .FBRDB
                If origval > newval Then
                    .Elem(Eldrvn).EPosn = lastval
                    Call nec2bcalc(MyArray(CurAElidx).AYagi)
                    newval = .FBRDB
                Else
                    ' The element sort runs only when the moved position is kept. A restored
                    ' position leaves the order as it was.
                    Call BubbleSortElems(MyArray(CurAElidx).AYagi)
                End If
            End If
        End With

        ' Str gives a leading space for positive numbers, which the message text allows for.
        MsgBox(" Initial value was " & Str(origval) & " dB now " & Str(newval) & " dB ", MsgBoxStyle.OkOnly, "YagiCAD")
        Yagicad6.Cursor = Cursors.Default
        ' Marks the design modified even when the original value was restored.
        Call Yagicad6.unsaved(True)
    End Sub

    Sub CMAX()
        ' Improves a sidelobe figure from GETSLR by moving one element's length or position. Lower
        ' sidelobe values count as better, so the search works on the negated value.
        Dim steper, origval As Single, newval As Single
        Dim Etype, Stype, Ptype As String
        Dim Eldrvn As Integer

        Const MAXCOUNT As Integer = maxitr

        Dim Count As Integer = 0

        Dim aoform As New AutoOpt
        aoform.MyTitle = "Pattern Optimisation"
        aoform.DiagType = 1

        If aoform.ShowDialog = DialogResult.Cancel Then Exit Sub
        Yagicad6.Cursor = Cursors.WaitCursor

        With MyArray(CurAElidx).AYagi

            ' EHtype chooses the E or H plane, Stype chooses peak sidelobe ("L") or average
            ' sidelobe ratio, and Etype chooses length ("L") or position ("S").
            Ptype = aoform.EHtype
            Etype = aoform.Etype
            Stype = aoform.Stype
            Eldrvn = aoform.ELnum

            If Etype = "L" Then

                steper = 0.2997925 / MyArray(CurAElidx).AYagi.FREQ
                If steper < 1 / 1000 Then steper = 1 / 1000

                Dim thesteep As Single, thesmalls As Single
                thesmalls = -1
                thesteep = -1
                Dim OrigLength As Single, lastval As Single
                Dim theval As Single
                ' Negating makes a lower sidelobe figure a higher theval. This lets the same
                ' "continue while not decreasing" walk used for FBRDB minimise sidelobes.
                theval = -1 * GETSLR(Ptype, Stype)
                ' origval holds the raw, un-negated GETSLR value, so it can be compared directly
                ' with newval below.
                origval = -theval
                OrigLength = .Elem(Eldrvn).ELength
                lastval = OrigLength
                Dim lastFB As Single
                lastFB = theval

                Do Until thesmalls <> -1
                    .Elem(Eldrvn).ELength = .Elem(Eldrvn).ELength - steper
                    Count = Count + 1
                    If Count > MAXCOUNT Then
                        MsgBox("Maximum iterations exceeded without convergence", MsgBoxStyle.Critical, "YagiCAD")
                        .Elem(Eldrvn).ELength = lastval
                        Yagicad6.Cursor = Cursors.Default
                        Exit Sub
                    End If
                    ' Each GETSLR call runs a fresh pattern calculation on the changed antenna, so
                    ' no separate nec2bcalc call is needed here.
                    theval = -1 * GETSLR(Ptype, Stype)
                    If theval < lastFB Then
                        thesmalls = theval
                    Else
                        OrigLength = .Elem(Eldrvn).ELength
                        lastFB = theval
                    End If
                Loop

                Do Until thesteep <> -1
                    .Elem(Eldrvn).ELength = OrigLength + steper
                    Count = Count + 1
                    If Count > MAXCOUNT Then
                        MsgBox("Maximum iterations exceeded without convergence", MsgBoxStyle.Critical, "YagiCAD")
                        .Elem(Eldrvn).ELength = lastval
                        Yagicad6.Cursor = Cursors.Default
                        Exit Sub
                    End If
                    theval = -1 * GETSLR(Ptype, Stype)
                    If theval < lastFB Then
                        thesteep = theval
                    Else
                        thesmalls = lastFB
                        OrigLength = .Elem(Eldrvn).ELength
                        lastFB = theval
                    End If
                Loop

                ' Same vertex formula as FBMAX, applied to the negated values. With -12, -10 and
                ' -11 around the centre the shift is (-12+11)/(-24+40-22) = 1/6 step upward.
                .Elem(Eldrvn).ELength = OrigLength + steper * (thesmalls - thesteep) / (2 * thesmalls - 4 * lastFB + 2 * thesteep)

                ' newval is the raw figure, not negated, so a larger newval means higher
                ' sidelobes.
                newval = GETSLR(Ptype, Stype)

                ' Higher sidelobes than at the start means the change is rejected and the original
                ' length is re-evaluated.
                If origval < newval Then
                    .Elem(Eldrvn).ELength = lastval
                    newval = GETSLR(Ptype, Stype)
                End If
            ElseIf Etype = "S" Then

                steper = 0.2997925 / MyArray(CurAElidx).AYagi.FREQ
                If steper < 1 / 1000 Then steper = 1 / 1000

                Dim thesteep As Single, thesmalls As Single
                thesmalls = -1
                thesteep = -1
                Dim OrigPosn As Single, lastval As Single
                Dim theval As Single
                ' Position branch: the baseline is taken from GETSLR before any change, negated
                ' exactly as in the length branch.
                theval = -1 * GETSLR(Ptype, Stype)
                origval = -theval
                OrigPosn = .Elem(Eldrvn).EPosn
                lastval = OrigPosn
                Dim lastFB As Single
                lastFB = theval

                Do Until thesmalls <> -1
                    .Elem(Eldrvn).EPosn = .Elem(Eldrvn).EPosn - steper
                    Count = Count + 1
                    If Count > MAXCOUNT Then
                        MsgBox("Maximum iterations exceeded without convergence", MsgBoxStyle.Critical, "YagiCAD")
                        .Elem(Eldrvn).EPosn = lastval
                        Yagicad6.Cursor = Cursors.Default
                        Exit Sub
                    End If
                    theval = -1 * GETSLR(Ptype, Stype)
                    If theval < lastFB Then
                        thesmalls = theval
                    Else
                        OrigPosn = .Elem(Eldrvn).EPosn
                        lastFB = theval
                    End If
                Loop

                Do Until thesteep <> -1
                    .Elem(Eldrvn).EPosn = OrigPosn + steper
                    Count = Count + 1
                    If Count > MAXCOUNT Then
                        MsgBox("Maximum iterations exceeded without convergence", MsgBoxStyle.Critical, "YagiCAD")
                        .Elem(Eldrvn).EPosn = lastval
                        Yagicad6.Cursor = Cursors.Default
                        Exit Sub
                    End If
                    theval = -1 * GETSLR(Ptype, Stype)
                    If theval < lastFB Then
                        thesteep = theval
                    Else
                        thesmalls = lastFB
                        OrigPosn = .Elem(Eldrvn).EPosn
                        lastFB = theval
                    End If
                Loop

                .Elem(Eldrvn).EPosn = OrigPosn + steper * (thesmalls - thesteep) / (2 * thesmalls - 4 * lastFB + 2 * thesteep)

                newval = GETSLR(Ptype, Stype)
                ' Keeps the new position only if the raw sidelobe figure did not rise; otherwise
                ' restores it and re-measures.
                If origval < newval Then
                    .Elem(Eldrvn).EPosn = lastval
                    newval = GETSLR(Ptype, Stype)
                Else
                    ' Sorting runs only when the moved position is kept, as in FBMAX.
                    Call BubbleSortElems(MyArray(CurAElidx).AYagi)
                End If
            End If
        End With
        MsgBox(" Initial value was " & Str(origval) & " dB  now " & Str(newval) & " dB ", MsgBoxStyle.OkOnly, "YagiCAD")
        Yagicad6.Cursor = Cursors.Default
        Call Yagicad6.unsaved(True)
    End Sub

    ''' <summary>
    ''' Returns one sidelobe figure of the current antenna: PT "E" selects the E plane and any other
    ''' value the H plane; MT "L" selects MaxSL and any other value SLR.
    ''' </summary>
    Function GETSLR(ByRef PT As String, ByRef MT As String) As Single
        Dim MyPat As Pattern
        ' Both planes are sized to MyOptions.nopattern steps before getnec2pattern fills them.
        ReDim MyPat.E.PatterndB(MyOptions.nopattern)
        MyPat.E.Range.NSteps = MyOptions.nopattern
        ReDim MyPat.H.PatterndB(MyOptions.nopattern)
        MyPat.H.Range.NSteps = MyOptions.nopattern

        ' If getnec2pattern returns False, no assignment is made and the function returns 0, the
        ' default for Single.
        If (getnec2pattern(MyArray(CurAElidx).AYagi, MyPat)) Then
            If PT = "E" Then
                If MT = "L" Then
                    GETSLR = MyPat.E.MaxSL
                Else
                    GETSLR = MyPat.E.SLR
                End If
            Else
                If MT = "L" Then
                    GETSLR = MyPat.H.MaxSL
                Else
                    GETSLR = MyPat.H.SLR
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Fills MyMax, MySLR and MyNSL from the E plane of the given yagi. When getnec2pattern fails,
    ''' the three ByRef outputs are left as the caller passed them.
    ''' </summary>
    Sub GETEPat(ByRef yagin As Yagi, ByRef MyMax As Single, ByRef MySLR As Single, ByRef MyNSL As Integer)
        Dim MyPat As Pattern
        ReDim MyPat.E.PatterndB(MyOptions.nopattern)
        MyPat.E.Range.NSteps = MyOptions.nopattern
        ReDim MyPat.H.PatterndB(MyOptions.nopattern)
        MyPat.H.Range.NSteps = MyOptions.nopattern

        If (getnec2pattern(yagin, MyPat)) Then
            MyMax = MyPat.E.MaxSL
            MySLR = MyPat.E.SLR
            MyNSL = MyPat.E.NSL
        End If
    End Sub
    '****************************************************************************************************

    '********************************************* NEC GENERIC ANTENNA MODULE ********************************************


    Function getnec2gen(ByVal yagin As Yagi, ByRef GData() As GenericInfo, ByVal frs As FRange) As Boolean
        ' Exports a copy of the yagi, runs NEC and reads impedance, gain, front/back, beamwidth
        ' and sidelobe data for three frequencies into GData(0) to GData(2). It returns True only
        ' if parsing finished without an exception.
        Dim nret As Integer
        Dim tempstr() As String
        Dim pat1line1 As String
        Dim pat1line2 As String
        Dim mxcount As Integer
        Dim i As Integer, n As Integer
        Dim doneok As Boolean
        Dim Line1 As String = ""
        Dim SourceFound As Boolean

        ' The pattern plane has 61 points (0 to 60) at 180/60 = 3 degrees each, so point 60 lies
        ' 180 degrees from point 0.
        Dim MyPat As Plane
        With MyPat
            ReDim .PatterndB(60)
            .Range.NSteps = 60
            .Range.SSize = 180 / .Range.NSteps
            .MaxGain = 0
            .MGPoint = 0
        End With

        SourceFound = False

        Dim tyagi As New ArrayEl

        ' The NEC file is written from the copy in tyagi, using export mode 3, the frequency range
        ' frs and the 61-point pattern range.
        copyYagi(yagin, tyagi.AYagi)
        exportnec(Application.StartupPath & "\DIPNECIF.NEC", tyagi.AYagi, 3, frs, MyPat.Range)

        ' runnec returns 0 on success, 1 on timeout and another number for an engine error. Any
        ' non-zero value leaves the function returning False.
        nret = runnec()
        If nret <> 0 Then
            If nret = 1 Then
                MsgBox("Nec Timeout, increase timeout in Options" & vbCrLf & "or decrease model complexity", MsgBoxStyle.Critical)
            Else
                MsgBox("Nec 2 Returned Error no. " & Str(nret), MsgBoxStyle.OkOnly)
            End If
            getnec2gen = False
            GoTo doneot
        End If

        Dim BaseFreq As Single = frs.FFROM
        Dim tries As Integer = 0
        ' Opening the output file is tried again on failure. The first two errors are ignored
        ' silently, and the third shows the message and leaves, so at most three opens are really
        ' attempted.
        Do While tries < 4
            Try
                tries = tries + 1
                FileOpen(1, IO.Path.Combine(Application.StartupPath, "DIPNECOF.TXT"), OpenMode.Input)
                Exit Do
            Catch ex As Exception
                If tries > 2 Then
                    MsgBox(ex.Message, MsgBoxStyle.Critical)
                    FileClose(1)
                    GoTo doneot
                End If
            End Try
        Loop

        doneok = False
        Try
            ' The loop expects output for exactly three frequencies in file order, and GData must
            ' have at least three entries.
            For mxcount = 0 To 2
                ' MiniNEC3 output gives the impedance on the third line after the SOURCE DATA
                ' banner. Column 2 has its first character dropped before conversion, and column 4
                ' gives the reactance.
                If MyOptions.NecType = NecEngine.MiniNEC3 Then
                    Do While Not EOF(1)
                        Line1 = LineInput(1)
                        If Line1.Contains("*    SOURCE DATA     *") Then
                            SourceFound = True
                            Exit Do
                        End If
                    Loop
                    If SourceFound = True Then
                        pat1line1 = LineInput(1)
                        pat1line1 = LineInput(1)
                        pat1line1 = LineInput(1)
                        tempstr = parsestring(pat1line1)
                        GData(mxcount).ZR = D2C(tempstr(2).Substring(1))
                        GData(mxcount).ZI = D2C(tempstr(4))
                    End If
                Else
                    Do While Not EOF(1)
                        Line1 = LineInput(1)
                        If Line1.Contains("ANTENNA INPUT PARAMETERS") Then
                            SourceFound = True
                            Exit Do
                        End If
                    Loop
                    If SourceFound = True Then
                        ' NEC-style output may have a blank line after the ANTENNA INPUT
                        ' PARAMETERS header. It is skipped so that the data row is always the
                        ' third line read after the header.
                        Line1 = LineInput(1)
                        If Line1 = "" Then
                            Line1 = LineInput(1)
                        End If
                        Line1 = LineInput(1)
                        Line1 = LineInput(1)
                        tempstr = parsestring(Line1)
                        ' With NecType 4 the resistance and reactance are in columns 7 and 8;
                        ' otherwise they are in columns 6 and 7.
                        If MyOptions.NecType = 4 Then
                            GData(mxcount).ZR = D2C(tempstr(7))
                            GData(mxcount).ZI = D2C(tempstr(8))
                        Else
                            GData(mxcount).ZR = D2C(tempstr(6))
                            GData(mxcount).ZI = D2C(tempstr(7))
                        End If
                    End If
                End If

                ' Frequencies are assigned, not parsed: FFROM 144 with SSize 2 gives 144, 146 and
                ' 148 for the three entries.
                GData(mxcount).Freq = BaseFreq
                BaseFreq += frs.SSize

                SourceFound = False
                ' SourceFound is reused here to flag whether a pattern header was found for this
                ' frequency.
                Do While Not EOF(1)
                    Line1 = LineInput(1)
                    If Line1.Contains("E(THETA)") Or Line1.Contains("*    PATTERN DATA    *") Then
                        SourceFound = True
                        Exit Do
                    End If
                Loop
                If SourceFound = True Then
                    ' Two header lines are skipped; then NSteps+1 rows are read, with column 4 as
                    ' the gain, while the maximum and its index are tracked.
                    pat1line1 = LineInput(1)
                    pat1line2 = LineInput(1)
                    With MyPat
                        For i = 0 To .Range.NSteps
                            pat1line1 = LineInput(1)
                            tempstr = parsestring(pat1line1)
                            .PatterndB(i) = D2C(tempstr(4))
                            If (.PatterndB(i) > .MaxGain) Then
                                .MaxGain = .PatterndB(i)
                                .MGPoint = i
                            End If
                        Next

                    End With
                End If

                ' Gain is taken at point 0, and front/back is point 0 minus point 60, the
                ' direction 180 degrees away.
                GData(mxcount).G = MyPat.PatterndB(0)
                GData(mxcount).FB = MyPat.PatterndB(0) - MyPat.PatterndB(MyPat.Range.NSteps)
                GData(mxcount).MaxGain = MyPat.MaxGain
                GData(mxcount).MGPoint = MyPat.MGPoint

                MyPat.Beamwidth = 0
                ' The -3 dB search runs away from the peak toward the far end of the half-plane. A
                ' peak at point 0 with the first drop over 3 dB at point 12 gives (12-0)*3 = 36
                ' degrees. If no point drops that far, Beamwidth stays 0.
                If (MyPat.MGPoint < (MyPat.Range.NSteps / 2)) Then
                    n = MyPat.MGPoint
                    For i = n To MyPat.Range.NSteps
                        If Math.Abs(MyPat.MaxGain - MyPat.PatterndB(i)) > 3 Then
                            MyPat.Beamwidth = (i - MyPat.MGPoint) * MyPat.Range.SSize
                            Exit For
                        End If
                    Next
                Else
                    For i = MyPat.MGPoint To 0 Step -1
                        If Math.Abs(MyPat.MaxGain - MyPat.PatterndB(i)) > 3 Then
                            MyPat.Beamwidth = (MyPat.MGPoint - i) * MyPat.Range.SSize
                            Exit For
                        End If
                    Next
                End If
                GData(mxcount).Beamwidth = MyPat.Beamwidth
                ' DoSideLobe needs MaxGain, which was set while reading, and returns MaxSL, NSL
                ' and SLR relative to it.
                Call DoSideLobe(MyPat)

                GData(mxcount).MaxSL = MyPat.MaxSL
                GData(mxcount).NSL = MyPat.NSL
                GData(mxcount).SLR = MyPat.SLR

                ' The maximum is reset because the next frequency's search only raises MaxGain
                ' from its current value; PatterndB itself is overwritten row by row.
                MyPat.MaxGain = 0
                MyPat.MGPoint = 0
            Next
            FileClose(1)
            doneok = True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly)
            doneok = False
            FileClose()
        End Try
        getnec2gen = doneok
doneot:
    End Function

    '****************************************************************************************************

    '********************************************* SIDELOBE CALCULATION ****************************************************

    '++++++++++++++++++++++++  GENERIC MODULES ++++++++++++++++++++++++++++++

    Sub DoSideLobe(ByRef patin As Plane)
        ''   The following calculates the data for 'SideLobe' Type Patterns

        '        .NSL (will be an integer)
        '        .MaxSL (Peak Sidelobe level)
        '        .SLR (Sidelobe ratio. The average of the peak sidelobes in dBs)

        Dim i As Integer, newvalue As Single
        ' A sidelobe peak is the last point before the values start falling after a rise. newdir
        ' is True while rising or before the first fall, so point 0 counts as a peak when the
        ' pattern falls straight away.
        Dim newdir As Boolean = True

        newdir = True
        ' -100 is the starting floor for MaxSL, so any detected peak replaces it. If no peak is
        ' found, MaxSL ends as -100 minus MaxGain.
        patin.MaxSL = -100
        patin.SLR = 0
        patin.NSL = 0
        Dim oldvalue As Single = patin.PatterndB(0)
        For i = 0 To patin.Range.NSteps
            newvalue = patin.PatterndB(i)
            ' Equal neighbouring values change nothing, so a flat top counts as one peak and a
            ' flat stretch does not restart the rise.
            If newvalue < oldvalue Then
                If newdir Then
                    newdir = False
                    ' A peak equal to MaxGain is the main lobe and is excluded, so only lower
                    ' peaks count as sidelobes.
                    If oldvalue < patin.MaxGain Then
                        patin.NSL = patin.NSL + 1
                        patin.SLR = patin.SLR + oldvalue
                        If oldvalue > patin.MaxSL Then
                            patin.MaxSL = oldvalue
                        End If
                    End If
                End If
            ElseIf Not newdir Then
                ' The direction flips back to rising only on a strict increase.
                If newvalue <> oldvalue Then
                    newdir = True
                End If
            End If
            oldvalue = newvalue
        Next
        ' Every lobe found so far is counted twice, as if the other side of the pattern were a
        ' mirror image. A lobe still rising at the last point, NSteps, is added once
        ' only below.
        patin.NSL = 2 * patin.NSL
        patin.SLR = 2 * patin.SLR
        If newdir And (newvalue < patin.MaxGain) Then
            patin.NSL = patin.NSL + 1
            patin.SLR = patin.SLR + newvalue
            If newvalue > patin.MaxSL Then
                patin.MaxSL = newvalue
            End If
        End If
        ' Example: MaxGain 10 with peaks 0 and -2 gives NSL 4 and sum -4 after doubling, so SLR =
        ' -1 before the offset. With no peaks, SLR stays 0.
        If patin.NSL <> 0 Then
            patin.SLR = patin.SLR / patin.NSL
        End If
        ' Both results become dB relative to the main beam: in the example, MaxSL = 0-10 = -10 and
        ' SLR = -1-10 = -11.
        patin.MaxSL = patin.MaxSL - patin.MaxGain
        patin.SLR = patin.SLR - patin.MaxGain

    End Sub

    '**************************************************************************************************************

    '*************************************** NON-CIRCULAR CONDUCTOR *******************************************
    Sub LSHAPE()
        ' Asks for the two sides of an L-section conductor and stores 0.4 times their sum as the
        ' effective diameter, for example sides 0.01 and 0.02 give 0.012.
        Dim shortval As Single
        Dim longval As Single

        Dim shortstr As String = "SHORT SIDE  (M) : "
        Dim longstr As String = "L SHAPE EQUIVALENCE "
        Dim Minvalue As Single = 0.001
        ' getfp is given the prompt, the title and a value passed as Minvalue. A result of zero or
        ' less is treated as cancellation.
        shortval = getfp(shortstr, longstr, Minvalue)
        With MyArray(CurAElidx).AYagi
            ' Cancelling resets SEFDIAM to the diameter of the element returned by finddrv instead
            ' of keeping the previous value.
            If shortval <= 0 Then
                .SEFDIAM = .Elem(finddrv(MyArray(CurAElidx).AYagi)).EDiam
                Exit Sub
            End If
            longstr = "LONG SIDE   (M) : "
            shortstr = "L SHAPE EQUIVALENCE "
            Minvalue = 0.001
            longval = getfp(longstr, shortstr, Minvalue)
            If longval <= 0 Then
                .SEFDIAM = .Elem(finddrv(MyArray(CurAElidx).AYagi)).EDiam
                Exit Sub
            End If
            ' After the swap, shortval is never larger than longval.
            If shortval > longval Then
                Dim temp As Single
                temp = shortval
                shortval = longval
                longval = temp
            End If
            .SEFDIAM = 0.4 * (longval + shortval)
            MsgBox("The effective diameter is " & Format(.SEFDIAM, "0.####") & " Metres. " & vbCrLf & "This value will be saved for the 'SCALE' tool ", MsgBoxStyle.OkOnly, "YagiCAD")
        End With
    End Sub

    Sub RECTANGLE()
        ' Asks for the two sides of a rectangular conductor and stores 2*(0.34*short/long +
        ' 1/4)*long, which equals 0.68*short + 0.5*long.
        Dim shortval As Single
        Dim longval As Single

        Dim shortstr As String = "SHORT SIDE  (M) : "
        Dim longstr As String = "RECTANGLE EQUIVALENCE "
        Dim Minvalue As Single = 0.001
        shortval = getfp(shortstr, longstr, Minvalue)
        With MyArray(CurAElidx).AYagi
            If shortval <= 0 Then
                .SEFDIAM = .Elem(finddrv(MyArray(CurAElidx).AYagi)).EDiam
                Exit Sub
            End If
            longstr = "LONG SIDE   (M) : "
            shortstr = "RECTANGLE EQUIVALENCE "
            Minvalue = 0.001
            longval = getfp(longstr, shortstr, Minvalue)
            If longval <= 0 Then
                .SEFDIAM = .Elem(finddrv(MyArray(CurAElidx).AYagi)).EDiam
                Exit Sub
            End If
            If shortval > longval Then
                Dim temp As Single
                temp = shortval
                shortval = longval
                longval = temp
            End If
            ' The sides must be ordered for this formula to hold. For example sides 0.01 and 0.02
            ' give 0.0068 + 0.01 = 0.0168.
            .SEFDIAM = 2 * (0.34 * shortval / longval + 1 / 4) * longval
            MsgBox("The effective diameter is " & Format(.SEFDIAM, "0.####") & " Metres. " & vbCrLf & "This value will be saved for the 'SCALE' tool ", MsgBoxStyle.OkOnly, "YagiCAD")
        End With
    End Sub


    '*******************************************************************************************************************

    '*********************************8 FOLDED DIPOLE TYPE ************************8888

    Sub FDEFF()
        ' Asks for the element diameter, arm diameter and arm spacing of a folded-dipole-style
        ' conductor pair and stores one equivalent diameter in SEFDIAM.
        Dim dia As Single
        Dim Adia As Single
        Dim Sp As Single
        Dim Srad As Single
        Dim Arad As Single
        Dim smult As Single
        Dim amult As Single
        Dim Tempnum As Double

        With MyArray(CurAElidx).AYagi
            Dim shortstr As String = "ELEMENT DIAM  (M) : "
            Dim longstr As String = "FOLDED DIPOLE TYPE EQUIVALENCE "
            ' The prompt's default is the diameter of the element returned by finddrv; cancelling
            ' or entering zero or less resets SEFDIAM to that diameter.
            dia = getfp(shortstr, longstr, .Elem(finddrv(MyArray(CurAElidx).AYagi)).EDiam)
            If dia <= 0 Then
                .SEFDIAM = .Elem(finddrv(MyArray(CurAElidx).AYagi)).EDiam
                Exit Sub
            End If
            ' A zero MDIAM is replaced with the driven diameter and kept in the yagi, even if the
            ' user then cancels.
            If .MDIAM = 0 Then .MDIAM = .Elem(finddrv(MyArray(CurAElidx).AYagi)).EDiam
            longstr = "ARM DIAM.     (M) : "
            shortstr = "FOLDED DIPOLE TYPE EQUIVALENCE "
            Adia = getfp(longstr, shortstr, .MDIAM)
            If Adia <= 0 Then
                .SEFDIAM = .Elem(finddrv(MyArray(CurAElidx).AYagi)).EDiam
                Exit Sub
            End If
            ' A zero MSPACE defaults to twice the driven diameter and is also written back before
            ' the prompt.
            If .MSPACE = 0 Then .MSPACE = 2 * .Elem(finddrv(MyArray(CurAElidx).AYagi)).EDiam
            shortstr = "ARM SPACING   (M) : "
            longstr = "FOLDED DIPOLE TYPE EQUIVALENCE "
            Sp = getfp(shortstr, longstr, .MSPACE)
            If Sp <= 0 Then
                .SEFDIAM = .Elem(finddrv(MyArray(CurAElidx).AYagi)).EDiam
                Exit Sub
            End If
            Srad = dia / 2
            Arad = Adia / 2
            smult = System.Math.PI * dia
            amult = System.Math.PI * Adia
            ' Each conductor is weighted by its circumference (pi times diameter). The log of the
            ' equivalent radius is the weighted mix of ln(r1), ln(r2) and twice ln(spacing),
            ' divided by the squared total circumference.
            Tempnum = smult * smult * Math.Log(Srad) + amult * amult * Math.Log(Arad) + 2 * smult * amult * Math.Log(Sp)
            Tempnum = Tempnum / ((smult + amult) * (smult + amult))
            ' Equal diameters 0.01 with spacing 0.05 give exp((ln 0.005 + ln 0.05)/2), which is
            ' about 0.0158, so SEFDIAM is about 0.0316.
            .SEFDIAM = 2 * System.Math.Exp(Tempnum)
            MsgBox("The effective diameter is " & Format(.SEFDIAM, "0.####") & " Metres. " & vbCrLf & "This value will be saved for the 'SCALE' tool ", MsgBoxStyle.OkOnly, "YagiCAD")
        End With
    End Sub
End Module
