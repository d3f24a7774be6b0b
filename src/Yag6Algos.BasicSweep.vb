' Runs an external NEC engine on a Yagi model and reads the results back from its text report. A
' single-frequency run writes the results into the Yagi's own fields, while a frequency sweep
' fills an array of per-step records that is then plotted. Both readers follow the same sequence:
' write DIPNECIF.NEC with exportnec, call runnec, open DIPNECOF.TXT as file number 1 with a short
' retry, then scan the report for fixed section headings whose layout depends on
' MyOptions.NecType. The report is read strictly forwards, so each heading search starts where the
' previous one stopped. The remaining helpers convert lengths between metres and the display unit
' in MyOptions.Dims, suggest sweep limits from band edges, and round axis limits to multiples of
' ten for the sweep graphs.
Imports System.IO

Partial Module Yag6Algos

    ''' <summary>
    ''' Single-frequency analysis. Gain, front-to-back and impedance are zeroed first, so a failed
    ''' run leaves zeros rather than the previous numbers. EFF is not cleared, so it keeps its old
    ''' value when no efficiency row is found.
    ''' </summary>
    Public Sub nec2bcalc(ByRef Yagin As Yagi)
        Dim fr As New FRange
        Dim pr As New PRange
        Dim x As Integer
        Dim instring As String = ""
        Dim foundit As Boolean = False
        Dim tstrings() As String
        Dim tryno As Integer

        Yagin.GAINDB = 0
        Yagin.FBRDB = 0
        Yagin.REALZ = 0
        Yagin.IMAGZ = 0
        Yagin.LastEltype = ""
        ' The mode argument is 0 here and 1 in getnec2sweep, which also passes its filled sweep
        ' range; here freshly created FRange and PRange objects are passed.
        exportnec(Path.Combine(Application.StartupPath, "DIPNECIF.NEC"), Yagin, 0, fr, pr)
        x = runnec()
        ' runnec returns 0 on success. A return of 1 is reported as a timeout and any other value
        ' as an engine error number, and in both failure cases the Yagi keeps its zeroed results.
        If x <> 0 Then
            If x = 1 Then MsgBox("Nec Timeout, increase timeout in Options" & vbCrLf &
                             "or decrease model complexity", MsgBoxStyle.Critical)
            If x <> 1 Then MsgBox("Nec Returned Error no. " & Str(x))
            Exit Sub
        End If
        ' Opening is retried with no delay between attempts. The third failure (tryno = 3) shows
        ' the error and abandons the parse, so at most three attempts are made even though the
        ' loop condition would allow four.
        Do While tryno < 4
            Try
                tryno = tryno + 1
                FileOpen(1, Path.Combine(Application.StartupPath, "DIPNECOF.TXT"), OpenMode.Input)
            Catch ex As Exception
                If tryno > 2 Then
                    MsgBox(ex.Message, MsgBoxStyle.Critical)
                    FileClose(1)
                    Exit Sub
                End If
                Continue Do
            End Try
            Exit Do
        Loop
        Try
            ' MiniNEC3 output is parsed by the block directly below, and every other engine type
            ' jumps to necx. The MiniNEC block then jumps past the NEC block to necex, so only one
            ' layout is read per run.
            If MyOptions.NecType <> NecEngine.MiniNEC3 Then GoTo necx
            'Find Source Impedance if applicable
            Do Until EOF(1)
                instring = LineInput(1)
                ' The heading text, including its inner spaces, must match the report exactly. The
                ' third line after it holds the feed impedance: its third token has its leading
                ' character dropped before conversion, and its fifth token is the reactance.
                If instring.Contains("*    SOURCE DATA     *") Then
                    foundit = True
                    Exit Do
                End If
            Loop
            If foundit Then
                instring = LineInput(1)
                instring = LineInput(1)
                instring = LineInput(1)
                tstrings = parsestring(instring)
                Yagin.REALZ = D2C(tstrings(2).Substring(1))
                Yagin.IMAGZ = D2C(tstrings(4))
            End If
            foundit = False
            'Find Radiation efficiency
            Do Until EOF(1)
                instring = LineInput(1)
                ' The efficiency figure sits on the same line as its label, so no lines are
                ' skipped; the percent sign is removed from the converted text.
                If instring.Contains("EFFICIENCY") Then
                    foundit = True
                    Exit Do
                End If
            Loop
            If foundit Then
                tstrings = parsestring(instring)
                Yagin.EFF = D2C(tstrings(2)).Replace("%", "")
            End If
            'GAIN and Feedpoint impedance after E3 Row
            foundit = False
            Do Until EOF(1)
                instring = LineInput(1)
                If instring.Contains("PATTERN DATA") Then
                    foundit = True
                    Exit Do
                End If
            Loop
            ' Three lines below the heading is the first pattern row, whose fifth token becomes
            ' the gain. The fifth token of the next row is subtracted from it, so 7.5 and -12.5
            ' give a front-to-back of 20 dB.
            If foundit Then
                instring = LineInput(1)
                instring = LineInput(1)
                instring = LineInput(1)
                tstrings = parsestring(instring)
                Yagin.GAINDB = D2C(tstrings(4))
                instring = LineInput(1)
                tstrings = parsestring(instring)
                Yagin.FBRDB = D2C(tstrings(4))
                Yagin.FBRDB = Yagin.GAINDB - Yagin.FBRDB
            End If
            GoTo necex
necx:       'if NEC2 goto here and parse input

            ' foundit is still False at this point, because no search has run before the jump.
            Do Until EOF(1)
                instring = LineInput(1)
                If instring.Contains("ANTENNA INPUT PARAMETERS") Then
                    foundit = True
                    Exit Do
                End If
            Loop
            ' One optional blank line after the heading is tolerated, then two more lines are
            ' skipped to reach the data row. NecType 4 reads resistance and reactance from tokens
            ' 7 and 8, and the other engines read them from tokens 6 and 7.
            If foundit Then
                instring = LineInput(1)
                If instring = "" Then instring = LineInput(1)
                instring = LineInput(1)
                instring = LineInput(1)
                tstrings = parsestring(instring)
                If MyOptions.NecType = 4 Then
                    Yagin.REALZ = D2C(tstrings(7))
                    Yagin.IMAGZ = D2C(tstrings(8))
                Else
                    Yagin.REALZ = D2C(tstrings(6))
                    Yagin.IMAGZ = D2C(tstrings(7))
                End If
            End If
            'Find Radiation efficiency
            foundit = False
            Do Until EOF(1)
                instring = LineInput(1)
                If instring.Contains("POWER BUDGET") Then
                    foundit = True
                    Exit Do
                End If
            Loop
            ' The same optional blank line is tolerated, then three more lines are skipped. If the
            ' row reached starts with NET, the following row supplies the efficiency in its third
            ' token. A trimmed row shorter than three characters makes Substring throw, which the
            ' Catch below reports.
            If foundit Then
                instring = LineInput(1)
                If instring = "" Then instring = LineInput(1)
                instring = LineInput(1)
                instring = LineInput(1)
                instring = LineInput(1)
                If instring.Trim.Substring(0, 3) = "NET" Then instring = LineInput(1)
                tstrings = parsestring(instring)
                Yagin.EFF = D2C(tstrings(2))

            End If
            'GAIN and Feedpoint impedance after E3 Row
            foundit = False
            Do Until EOF(1)
                instring = LineInput(1)
                If instring.Contains("E(THETA)") Then
                    foundit = True
                    Exit Do
                End If
            Loop
            ' Same row layout as the MiniNEC pattern block: three lines down comes the gain row,
            ' and the next row gives the value subtracted for front-to-back.
            If foundit Then
                instring = LineInput(1)
                instring = LineInput(1)
                instring = LineInput(1)
                tstrings = parsestring(instring)
                Yagin.GAINDB = D2C(tstrings(4))
                instring = LineInput(1)
                tstrings = parsestring(instring)
                Yagin.FBRDB = D2C(tstrings(4))
                Yagin.FBRDB = Yagin.GAINDB - Yagin.FBRDB
            End If
necex:
            FileClose(1)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
            FileClose(1)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the unit label for MyOptions.Dims codes 0 to 3, with a leading space so it can be
    ''' appended to a number. Unknown codes fall back to metres, as they do in int2ext and ext2int.
    ''' </summary>
    Public Function extunits() As String
        Select Case MyOptions.Dims
            Case 0
                extunits = " Metres"
            Case 1
                extunits = " Inches"
            Case 2
                extunits = " Wavelengths"
            Case 3
                extunits = " millimetres"
            Case Else
                extunits = " Metres"
        End Select
    End Function
    ''' <summary>
    ''' Converts a length from metres to the display unit. Inches divide by 0.0254, so 1 m gives
    ''' about 39.37. Wavelengths multiply by the selected array element's FREQ over 299.79, so 1 m
    ''' at FREQ 149.895 gives 0.5. Millimetres multiply by 1000, and unknown codes return the value
    ''' unchanged.
    ''' </summary>
    Public Function int2ext(ByVal valin As Single) As Single
        int2ext = valin
        Select Case MyOptions.Dims
            Case 0
                int2ext = valin
            Case 1
                int2ext = valin / 0.0254
            Case 2
                int2ext = valin * MyArray(CurAElidx).AYagi.FREQ / 299.79
            Case 3
                int2ext = valin * 1000
            Case Else
                int2ext = valin
        End Select
    End Function
    ''' <summary>
    ''' Inverse of int2ext. For example, 0.5 wavelengths at FREQ 149.895 gives 299.79 * 0.5 /
    ''' 149.895 = 1 m. Both functions read MyArray(CurAElidx), so a value converted out and back in
    ''' only round-trips if the selected element and its frequency are unchanged between the two
    ''' calls.
    ''' </summary>
    Public Function ext2int(ByVal valin As Single) As Single
        ext2int = valin
        Select Case MyOptions.Dims
            Case 0
                ext2int = valin
            Case 1
                ext2int = valin * 0.0254
            Case 2
                ext2int = 299.79 * valin / MyArray(CurAElidx).AYagi.FREQ
            Case 3
                ext2int = valin / 1000
            Case Else
                ext2int = valin
        End Select
    End Function
    ''' <summary>
    ''' Asks for a sweep range around the Yagi's frequency, runs the engine over it and fills one
    ''' SweepData record per step. Returns False on cancel, engine error, open failure or exception,
    ''' and True once the loop over every step finishes. Range.NSteps must already be set, and
    ''' SweepData needs at least NSteps + 1 entries.
    ''' </summary>
    Public Function getnec2sweep(ByVal yagin As Yagi, ByRef mysweep As Sweep) As Boolean
        Dim pr As PRange
        Dim x As Integer
        Dim swpngsetup As New FreqFromTo
        Dim x2 As Integer
        Dim instring As String = ""
        Dim foundit As Boolean = False
        Dim tstrings() As String
        Dim tryno As Integer
        Dim doneok As Boolean

        swpngsetup.Fin = yagin.FREQ
        If swpngsetup.ShowDialog <> DialogResult.OK Then getnec2sweep = False : Exit Function
        With mysweep.Range
            .FTO = swpngsetup.FTo
            .FFROM = swpngsetup.FFrom
            ' NSteps intervals span the range, giving NSteps + 1 points including both ends; for
            ' example, 14.0 to 14.35 with NSteps 10 gives a step of 0.035.
            .SSize = (.FTO - .FFROM) / .NSteps
        End With
        exportnec(Path.Combine(Application.StartupPath, "DIPNECIF.NEC"), yagin, 1, mysweep.Range, pr)
        x = runnec()
        If x <> 0 Then
            If x = 1 Then MsgBox("Nec Timeout, increase timeout in Options" & vbCrLf &
                             "or decrease model complexity", MsgBoxStyle.Critical) Else MsgBox("Nec 2 Returned Error no. " & Str(x))
            getnec2sweep = False
            Exit Function
        End If
        ' Same retry as in nec2bcalc. A third failure leaves the function before its result is
        ' assigned, so the Boolean default of False is returned.
        Do While tryno < 4
            Try
                tryno = tryno + 1
                FileOpen(1, Path.Combine(Application.StartupPath, "DIPNECOF.TXT"), OpenMode.Input)
            Catch ex As Exception
                If tryno > 2 Then
                    MsgBox(ex.Message, MsgBoxStyle.Critical)
                    FileClose(1)
                    Exit Function
                End If
                Continue Do
            End Try
            Exit Do
        Loop

        Try
            ' Each pass continues reading where the previous one stopped, so step x2 takes the
            ' x2-th result block in the report. Records therefore line up with frequency FFROM +
            ' x2 * SSize only if the engine writes the frequencies in ascending order.
            For x2 = 0 To mysweep.Range.NSteps
                With mysweep.SweepData(x2)
                    'Start parsing off file
                    If MyOptions.NecType <> NecEngine.MiniNEC3 Then GoTo necx
                    'Find Source Impedance if applicable
                    Do Until EOF(1)
                        instring = LineInput(1)
                        ' Same MiniNEC3 layout as in nec2bcalc, stored into ZR, ZI, EF, G and FB
                        ' of the current step.
                        If instring.Contains("*    SOURCE DATA     *") Then
                            foundit = True
                            Exit Do
                        End If
                    Loop
                    If foundit Then
                        instring = LineInput(1)
                        instring = LineInput(1)
                        instring = LineInput(1)
                        tstrings = parsestring(instring)
                        .ZR = D2C(tstrings(2).Substring(1))
                        .ZI = D2C(tstrings(4))
                    End If
                    foundit = False
                    'Find Radiation efficiency
                    Do Until EOF(1)
                        instring = LineInput(1)
                        If instring.Contains("EFFICIENCY") Then
                            foundit = True
                            Exit Do
                        End If
                    Loop
                    If foundit Then
                        tstrings = parsestring(instring)
                        .EF = D2C(tstrings(2)).Replace("%", "")
                    End If
                    'GAIN and Feedpoint impedance after E3 Row
                    foundit = False
                    Do Until EOF(1)
                        instring = LineInput(1)
                        If instring.Contains("PATTERN DATA") Then
                            foundit = True
                            Exit Do
                        End If
                    Loop
                    If foundit Then
                        instring = LineInput(1)
                        instring = LineInput(1)
                        instring = LineInput(1)
                        tstrings = parsestring(instring)
                        .G = D2C(tstrings(4))
                        instring = LineInput(1)
                        tstrings = parsestring(instring)
                        .FB = D2C(tstrings(4))
                        .FB = .G - .FB
                    End If
                    GoTo necex
necx:               'if NEC2 goto here and parse input

                    Do Until EOF(1)
                        instring = LineInput(1)
                        ' Same NEC layout and NecType 4 column choice as in nec2bcalc.
                        If instring.Contains("ANTENNA INPUT PARAMETERS") Then
                            foundit = True
                            Exit Do
                        End If
                    Loop
                    If foundit Then
                        instring = LineInput(1)
                        If instring = "" Then instring = LineInput(1)
                        instring = LineInput(1)
                        instring = LineInput(1)
                        tstrings = parsestring(instring)
                        If MyOptions.NecType = 4 Then
                            .ZR = D2C(tstrings(7))
                            .ZI = D2C(tstrings(8))
                        Else
                            .ZR = D2C(tstrings(6))
                            .ZI = D2C(tstrings(7))
                        End If
                    End If
                    'Find Radiation efficiency
                    foundit = False
                    Do Until EOF(1)
                        instring = LineInput(1)
                        If instring.Contains("POWER BUDGET") Then
                            foundit = True
                            Exit Do
                        End If
                    Loop
                    If foundit Then
                        instring = LineInput(1)
                        If instring = "" Then instring = LineInput(1)
                        instring = LineInput(1)
                        instring = LineInput(1)
                        instring = LineInput(1)
                        If instring.Trim.Substring(0, 3) = "NET" Then instring = LineInput(1)
                        tstrings = parsestring(instring)
                        .EF = D2C(tstrings(2))

                    End If
                    'GAIN and Feedpoint impedance after E3 Row
                    foundit = False
                    Do Until EOF(1)
                        instring = LineInput(1)
                        If instring.Contains("E(THETA)") Then
                            foundit = True
                            Exit Do
                        End If
                    Loop
                    If foundit Then
                        instring = LineInput(1)
                        instring = LineInput(1)
                        instring = LineInput(1)
                        tstrings = parsestring(instring)
                        .G = D2C(tstrings(4))
                        instring = LineInput(1)
                        tstrings = parsestring(instring)
                        .FB = D2C(tstrings(4))
                        .FB = .G - .FB
                    End If
necex:
                    ' With gainopt 0, each gain point is shifted from dBi to dBd by subtracting
                    ' dBi2dBd, and sweepdisplay labels the axis to match. FB was computed before
                    ' this shift as a difference of two gains, so it is unaffected.
                    If MyOptions.gainopt = 0 Then
                        .G = .G - dBi2dBd
                    End If
                End With
            Next
            doneok = True
            FileClose(1)
        Catch ex As Exception
            MsgBox(ex.Message)
            doneok = False
            ' FileClose with no argument closes every open file, not only number 1.
            FileClose()
        End Try

        getnec2sweep = doneok
    End Function
    ''' <summary>
    ''' Returns the lower edge of the first band in bandedges that strictly contains fin, reading
    ''' row 0 as the lower edge and row 1 as the upper edge, with one column per band. When no band
    ''' contains fin it returns 95 percent of fin. A frequency exactly on an edge counts as outside,
    ''' so 14.0 with a band of 14.0 to 14.35 gives 13.3.
    ''' </summary>
    Public Function GetFreqFrom(ByVal fin As Single) As String
        Dim x As Integer
        GetFreqFrom = ""
        For x = 0 To UBound(bandedges, 2)
            If fin > bandedges(0, x) And fin < bandedges(1, x) Then
                GetFreqFrom = bandedges(0, x).ToString("#####.###")
                Exit For
            End If
        Next
        If GetFreqFrom = "" Then GetFreqFrom = (fin * 0.95).ToString("#####.###")
    End Function
    ''' <summary>
    ''' Counterpart of GetFreqFrom, returning the upper edge or 105 percent of fin. Both scan bands
    ''' in the same order, so they choose the same band when bands overlap.
    ''' </summary>
    Public Function GetFreqTo(ByVal fin As Single) As String
        Dim x As Integer
        GetFreqTo = ""
        For x = 0 To UBound(bandedges, 2)
            If fin > bandedges(0, x) And fin < bandedges(1, x) Then
                GetFreqTo = bandedges(1, x).ToString("#####.###")
                Exit For
            End If
        Next
        If GetFreqTo = "" Then GetFreqTo = (fin * 1.05).ToString("#####.###")
    End Function
    ''' <summary>
    ''' Shows a finished sweep on one genplot dialog with four graphs: XY1 gain, XY2 front-to-back,
    ''' XY3 resistance and XY4 reactance. All four share the sweep's frequency span horizontally
    ''' with five major and two minor divisions, and their vertical limits are the helper minima and
    ''' maxima rounded outward to multiples of ten.
    ''' </summary>
    Public Sub sweepdisplay(ByVal sweepin As Sweep)
        Dim mygraph As New genplot
        ' xp is the table given to setsweep, one row per point: column 0 is frequency, 1 gain, 2
        ' front-to-back, 3 resistance and 4 reactance, while columns 5 and 6 stay zero.
        Dim xp(sweepin.Range.NSteps, 6) As Single
        Dim dp(sweepin.Range.NSteps) As PointF
        Dim x As Integer

        mygraph.XY1.MaxHoriz = sweepin.Range.FTO
        mygraph.XY2.MaxHoriz = sweepin.Range.FTO
        mygraph.XY4.MaxHoriz = sweepin.Range.FTO
        mygraph.XY3.MaxHoriz = sweepin.Range.FTO
        mygraph.XY1.MinHoriz = sweepin.Range.FFROM
        mygraph.XY2.MinHoriz = sweepin.Range.FFROM
        mygraph.XY4.MinHoriz = sweepin.Range.FFROM
        mygraph.XY3.MinHoriz = sweepin.Range.FFROM
        mygraph.XY1.MajorDivHoriz = 5
        mygraph.XY2.MajorDivHoriz = 5
        mygraph.XY4.MajorDivHoriz = 5
        mygraph.XY3.MajorDivHoriz = 5
        mygraph.XY1.MinorDivHoriz = 2
        mygraph.XY2.MinorDivHoriz = 2
        mygraph.XY4.MinorDivHoriz = 2
        mygraph.XY3.MinorDivHoriz = 2

        ' For example, gains from 5.2 to 8.7 give a vertical axis from 0 to 10, since RUp10 takes
        ' 8.7 to 10 and RDn10 takes 5.2 to 0.
        mygraph.XY1.MaxVertical = RUp10(getmaxG(sweepin.SweepData, sweepin.Range.NSteps))
        mygraph.XY2.MaxVertical = RUp10(getmaxFB(sweepin.SweepData, sweepin.Range.NSteps))
        mygraph.XY4.MaxVertical = RUp10(getmaxZI(sweepin.SweepData, sweepin.Range.NSteps))
        mygraph.XY3.MaxVertical = RUp10(getmaxZR(sweepin.SweepData, sweepin.Range.NSteps))
        mygraph.XY1.MinVertical = RDn10(getminG(sweepin.SweepData, sweepin.Range.NSteps))
        mygraph.XY2.MinVertical = RDn10(getminFB(sweepin.SweepData, sweepin.Range.NSteps))
        mygraph.XY4.MinVertical = RDn10(getminZI(sweepin.SweepData, sweepin.Range.NSteps))
        mygraph.XY3.MinVertical = RDn10(getminZR(sweepin.SweepData, sweepin.Range.NSteps))

        mygraph.XY1.MajorDivVertical = 5
        mygraph.XY2.MajorDivVertical = 5
        mygraph.XY4.MajorDivVertical = 5
        mygraph.XY3.MajorDivVertical = 5
        mygraph.XY1.MinorDivVertical = 2
        mygraph.XY2.MinorDivVertical = 2
        mygraph.XY4.MinorDivVertical = 2
        mygraph.XY3.MinorDivVertical = 2
        If MyOptions.gainopt = 0 Then
            mygraph.XY1.Text = "Gain (dBd)"
        Else
            mygraph.XY1.Text = "Gain (dBi)"
        End If

        mygraph.XY2.Text = "F/B (dB)"
        mygraph.XY4.Text = "Zi (OHM)"
        mygraph.XY3.Text = "Zr (OHM)"
        'Gain
        For x = 0 To sweepin.Range.NSteps
            ' dp is refilled for each graph, and X is recomputed as FFROM + x * SSize each time,
            ' so the last point (x = NSteps) lands on FTO.
            dp(x).Y = sweepin.SweepData(x).G
            dp(x).X = sweepin.Range.FFROM + x * sweepin.Range.SSize
            xp(x, 0) = dp(x).X
            xp(x, 1) = dp(x).Y
        Next
        mygraph.XY1.LoadPoints(dp)

        'Fb
        For x = 0 To sweepin.Range.NSteps
            dp(x).Y = sweepin.SweepData(x).FB
            dp(x).X = sweepin.Range.FFROM + x * sweepin.Range.SSize
            xp(x, 2) = dp(x).Y
        Next
        mygraph.XY2.LoadPoints(dp)

        'Zr
        For x = 0 To sweepin.Range.NSteps
            dp(x).Y = sweepin.SweepData(x).ZR
            dp(x).X = sweepin.Range.FFROM + x * sweepin.Range.SSize
            xp(x, 3) = dp(x).Y
        Next
        mygraph.XY3.LoadPoints(dp)

        'Zi
        For x = 0 To sweepin.Range.NSteps
            dp(x).Y = sweepin.SweepData(x).ZI
            dp(x).X = sweepin.Range.FFROM + x * sweepin.Range.SSize
            xp(x, 4) = dp(x).Y
        Next
        mygraph.XY4.LoadPoints(dp)

        mygraph.PlotType = 0

        mygraph.setsweep(xp)
        mygraph.Heading = MyArray(CurAElidx).AYagi.Title & " Swept Frequency Response"
        mygraph.ShowDialog()
    End Sub
    ''' <summary>
    ''' Scans indices 0 to nsteps. Because the start value is 0, the result is never below 0.
    ''' </summary>
    Private Function getmaxG(ByVal swp() As SStruct, ByVal nsteps As Integer) As Single
        Dim x As Integer
        getmaxG = 0
        For x = 0 To nsteps
            If swp(x).G > getmaxG Then getmaxG = swp(x).G
        Next
    End Function
    ''' <summary>
    ''' Starts at 1000, so the result is never above 1000; a sweep whose gains all exceed 1000 would
    ''' get a bottom limit of 1000.
    ''' </summary>
    Private Function getminG(ByVal swp() As SStruct, ByVal nsteps As Integer) As Single
        Dim x As Integer
        getminG = 1000
        For x = 0 To nsteps
            If swp(x).G < getminG Then getminG = swp(x).G
        Next
    End Function

    ''' <summary>
    ''' The FB, ZR, ZI and VS pairs below follow the same pattern: each maximum starts at 0 and each
    ''' minimum at 1000, scanning indices 0 to nsteps inclusive.
    ''' </summary>
    Private Function getmaxFB(ByVal swp() As SStruct, ByVal nsteps As Integer) As Single
        Dim x As Integer
        getmaxFB = 0
        For x = 0 To nsteps
            If swp(x).FB > getmaxFB Then getmaxFB = swp(x).FB
        Next
    End Function
    Private Function getminFB(ByVal swp() As SStruct, ByVal nsteps As Integer) As Single
        Dim x As Integer
        getminFB = 1000
        For x = 0 To nsteps
            If swp(x).FB < getminFB Then getminFB = swp(x).FB
        Next
    End Function
    Private Function getmaxZR(ByVal swp() As SStruct, ByVal nsteps As Integer) As Single
        Dim x As Integer
        getmaxZR = 0
        For x = 0 To nsteps
            If swp(x).ZR > getmaxZR Then getmaxZR = swp(x).ZR
        Next
    End Function
    Private Function getminZR(ByVal swp() As SStruct, ByVal nsteps As Integer) As Single
        Dim x As Integer
        getminZR = 1000
        For x = 0 To nsteps
            If swp(x).ZR < getminZR Then getminZR = swp(x).ZR
        Next
    End Function

    ''' <summary>
    ''' Because the maximum starts at 0, an all-negative reactance sweep, for example -40 to -5
    ''' ohms, gets a top limit of 0.
    ''' </summary>
    Private Function getmaxZI(ByVal swp() As SStruct, ByVal nsteps As Integer) As Single
        Dim x As Integer
        getmaxZI = 0
        For x = 0 To nsteps
            If swp(x).ZI > getmaxZI Then getmaxZI = swp(x).ZI
        Next
    End Function
    Private Function getminZI(ByVal swp() As SStruct, ByVal nsteps As Integer) As Single
        Dim x As Integer
        getminZI = 1000
        For x = 0 To nsteps
            If swp(x).ZI < getminZI Then getminZI = swp(x).ZI
        Next
    End Function

    Private Function getmaxVS(ByVal swp() As SStruct, ByVal nsteps As Integer) As Single
        Dim x As Integer
        getmaxVS = 0
        For x = 0 To nsteps
            If swp(x).VS > getmaxVS Then getmaxVS = swp(x).VS
        Next
    End Function
    Private Function getminVS(ByVal swp() As SStruct, ByVal nsteps As Integer) As Single
        Dim x As Integer
        getminVS = 1000
        For x = 0 To nsteps
            If swp(x).VS < getminVS Then getminVS = swp(x).VS
        Next
    End Function
    ''' <summary>
    ''' Rounds up to a multiple of ten. numin + 0.49 is rounded by CInt, then the result is stepped
    ''' up until it divides by 10. For example, 23.2 gives 24 then 30, -13.7 gives -13 then -10, and
    ''' 30 stays 30.
    ''' </summary>
    Public Function RUp10(ByVal numin As Single) As Single
        RUp10 = CInt(numin + 0.49)
        ' Mod keeps the sign of the dividend, so -13 Mod 10 is -3 and the loop still stops at -10.
        Do Until RUp10 Mod 10 = 0
            RUp10 = RUp10 + 1
        Loop
    End Function
    ''' <summary>
    ''' Nearly a ceiling to a whole number: 2.3 gives 3 and 2.0 gives 2, but a fraction of 0.01 or
    ''' less, as in 2.005, rounds down to 2.
    ''' </summary>
    Public Function RUp1(ByVal numin As Single) As Single
        RUp1 = CInt(numin + 0.49)
    End Function
    ''' <summary>
    ''' Mirror of RUp10 that steps down instead: 23.2 gives 23 then 20, and -13.7 gives -14 then
    ''' -20.
    ''' </summary>
    Public Function RDn10(ByVal numin As Single) As Single
        RDn10 = CInt(numin - 0.49)
        Do Until RDn10 Mod 10 = 0
            RDn10 = RDn10 - 1
        Loop
    End Function

End Module
