' Computes a Yagi's frequency-sweep and radiation-pattern results by writing a NEC input file,
' running the external engine and scanning its text output, then shows the results in a genplot
' dialog. getnec2overall asks for a frequency range and runs the engine. For each frequency it
' reads impedance, efficiency, gain and front-to-back, passes the impedance through MatchNetwork,
' and derives VSWR and effective gain. getnec2pattern reads the E and H plane cuts, then finds the
' peak and the 3 dB beamwidth. overalldisplay and plotit only draw what those functions stored, so
' they must run afterwards. All the routines share the fixed DIPNECIF.NEC and DIPNECOF.TXT files
' in the startup folder, file number 1, and the globals MyOptions and MyArray(CurAElidx).
Imports System.Math
Imports YagiCAD.Globals

Partial Module Yag6Algos

    ''' <summary>
    ''' The match network of yagin at zs MHz: turns the antenna impedance znecr + j znecj into the
    ''' impedance zyr + j zyj that the line sees.
    ''' </summary>
    Public Sub MatchNetwork(ByVal yagin As Yagi, ByVal zs As Single, ByVal znecr As Single, ByVal znecj As Single, ByRef zyr As Single, ByRef zyj As Single)
        ' xc holds whichever reactance the chosen network needs: a stub, an inductor or a
        ' capacitor.
        Dim xc As Single
        Dim bc As Single
        ' There is no Case Else, so an unrecognised MATCHT leaves zyr and zyj as the caller passed
        ' them; getnec2overall presets them to the antenna impedance, so such types behave like
        ' DIRECT.
        Select Case yagin.MATCHT

            Case "TEE"
                ' Stub reactance is ZO times the tangent of the electrical length in radians,
                ' 2π·MLENGTH·zs/SoL.
                xc = yagin.ZO * Tan(2 * Math.PI * (zs / SoL) * yagin.MLENGTH)
                ' Capacitor reactance 1/(2πfC); with zs in MHz, the 1e6 factor fits MCAP given in
                ' picofarads.
                bc = 1000000 / (2 * Math.PI * zs * yagin.MCAP)
                'series tl and capacitor

                zyr = RealZp(0, 2 * xc, yagin.AP12 * znecr, yagin.AP12 * znecj)
                zyj = ImZp(0, 2 * xc, yagin.AP12 * znecr, yagin.AP12 * znecj)
                ' The stub reactance was doubled above, and two capacitor reactances are
                ' subtracted here, one for each side of the tee.
                zyj -= bc * 2

            Case "FOLDED"
                xc = yagin.ZO * Tan(2 * Math.PI * (zs / SoL) * yagin.MLENGTH)
                bc = 1000000 / (2 * Math.PI * zs * yagin.MCAP)
                'series tl and capacitor

                zyr = RealZp(0, xc, yagin.AP12 * znecr, yagin.AP12 * znecj)
                zyj = ImZp(0, xc, yagin.AP12 * znecr, yagin.AP12 * znecj)
                zyj -= bc
                ' The folded result is the single-side combination scaled by two in both real and
                ' imaginary parts.
                zyr *= 2.0F
                zyj *= 2.0F

            Case "GAMMA"
                xc = yagin.ZO * Tan(2 * Math.PI * (zs / SoL) * yagin.MLENGTH)
                bc = 1000000 / (2 * Math.PI * zs * yagin.MCAP)
                'series tl and capacitor

                zyr = RealZp(0, xc, yagin.AP12 * znecr, yagin.AP12 * znecj)
                zyj = ImZp(0, xc, yagin.AP12 * znecr, yagin.AP12 * znecj)
                zyj -= bc 'adjust for capacitor in series with this

            ' Same as TEE but with no capacitor term, so MCAP is not read.
            Case "TEENOC"
                xc = yagin.ZO * Tan(2 * Math.PI * (zs / SoL) * yagin.MLENGTH)
                'series tl

                zyr = RealZp(0, 2 * xc, yagin.AP12 * znecr, yagin.AP12 * znecj)
                zyj = ImZp(0, 2 * xc, yagin.AP12 * znecr, yagin.AP12 * znecj)

            Case "GAMMANOC"
                xc = yagin.ZO * Tan(2 * Math.PI * (zs / SoL) * yagin.MLENGTH)
                'series tl

                zyr = RealZp(0, xc, yagin.AP12 * znecr, yagin.AP12 * znecj)
                zyj = ImZp(0, xc, yagin.AP12 * znecr, yagin.AP12 * znecj)

            Case "OMEGA"
                xc = yagin.ZO * Tan(2 * Math.PI * (zs / SoL) * yagin.MLENGTH)
                bc = 1000000 / (2 * Math.PI * zs * yagin.MCAP)
                ' bc1 is the second capacitor's reactance. The next step replaces xc with the
                ' parallel combination of +j·xc and −j·bc1, which is xc·(−bc1)/(xc−bc1). For
                ' example, xc 50 and bc1 100 give 100.
                Dim bc1 As Single = 1000000 / (2 * Math.PI * zs * yagin.MCAP2)
                'series tl and capacitors
                xc = -bc1 * xc / (xc - bc1)
                '*******************************************************************************
                'end implementation of new omega structure parallel combination of capacitors
                '*******************************************************************************


                zyr = RealZp(0, xc, yagin.AP12 * znecr, yagin.AP12 * znecj)
                zyj = ImZp(0, xc, yagin.AP12 * znecr, yagin.AP12 * znecj)
                zyj -= bc 'adjust for capacitor in series with this

            ' IND, CAP and HAIRPIN place reactance j·xc in parallel with the raw antenna impedance
            ' without the AP12 scaling. The formulas reduce to real xc²r/(r²+(x+xc)²). With r 50,
            ' x 0 and xc 50 they give 25 + j25.
            Case "IND"
                ' Inductive reactance 2πfL, with MCAP read as the inductance.
                xc = 2 * Math.PI * zs * yagin.MCAP
                zyr = ((xc * znecr * (znecj + xc)) - (znecr * xc * znecj)) / (znecr * znecr + (znecj + xc) * (znecj + xc))
                zyj = ((znecr * znecr * xc) + (xc * znecj * (znecj + xc))) / (znecr * znecr + (znecj + xc) * (znecj + xc))

            Case "CAP"
                ' The sign is negative because this is a capacitive reactance.
                xc = -1000000 / (2 * Math.PI * zs * yagin.MCAP)
                zyr = ((xc * znecr * (znecj + xc)) - (znecr * xc * znecj)) / (znecr * znecr + (znecj + xc) * (znecj + xc))
                zyj = ((znecr * znecr * xc) + (xc * znecj * (znecj + xc))) / (znecr * znecr + (znecj + xc) * (znecj + xc))

            ' The hairpin uses the stub reactance formula in the same parallel combination.
            Case "HAIRPIN"
                'load with L
                xc = yagin.ZO * Tan(2 * Math.PI * (zs / SoL) * yagin.MLENGTH)
                zyr = ((xc * znecr * (znecj + xc)) - (znecr * xc * znecj)) / (znecr * znecr + (znecj + xc) * (znecj + xc))
                zyj = ((znecr * znecr * xc) + (xc * znecj * (znecj + xc))) / (znecr * znecr + (znecj + xc) * (znecj + xc))

            ' No transformation is applied; the line sees the antenna impedance.
            Case "DIRECT"
                'NO MATCHING

                zyr = znecr
                zyj = znecj

        End Select
    End Sub

    ''' <summary>
    ''' Returns True only when every sweep point was parsed. Cancelling the dialog, an engine error
    ''' or a failure to open the output file all return False.
    ''' </summary>
    Public Function getnec2overall(ByVal yagin As Yagi, ByRef mysweep As Sweep) As Boolean
        'Sets up and runs Nec2 if possible and extracts
        'The overall frequency sweep data.

        Dim NECPR As PRange
        Dim retcode As Integer
        Dim swpngsetup As FreqFromTo
        Dim success As Boolean
        Dim znecr As Single, znecj As Single

        Dim zyr As Single, zyj As Single
        Dim zs As Single
        Dim oneline As String
        Dim tstrings() As String
        Dim ResLine As Boolean
        Dim refcoh As Single


        ' The dialog is seeded with the design frequency, and its chosen limits overwrite the
        ' sweep range.
        swpngsetup = New FreqFromTo
        swpngsetup.Fin = yagin.FREQ
        If swpngsetup.ShowDialog <> DialogResult.OK Then getnec2overall = False : Exit Function
        With mysweep.Range
            .FTO = swpngsetup.FTo
            .FFROM = swpngsetup.FFrom
            ' NSteps is kept from the existing range, and the sweep has NSteps+1 points. For
            ' example, 14.0 to 14.35 MHz over 35 steps gives 0.01 MHz.
            .SSize = (.FTO - .FFROM) / .NSteps
        End With
        ' Mode 1 exports the frequency sweep. NECPR is only passed through and is not read here.
        exportnec(IO.Path.Combine(Application.StartupPath, "DIPNECIF.NEC"), yagin, 1, mysweep.Range, NECPR)
        retcode = runnec()
        ' In runnec's result, 1 is reported as a timeout and any other nonzero value as an error
        ' number.
        If retcode <> 0 Then
            If retcode = 1 Then
                MsgBox("Nec Timeout, increase timeout in Options" & vbCrLf & "or decrease model complexity", MsgBoxStyle.Critical)
            Else
                MsgBox("Nec 2 Returned Error no. " & Str(retcode))
            End If
            getnec2overall = False
            Exit Function
        End If


        Dim j As Integer = 0
        ' The file is opened at most three times, with immediate retries. The third failure shows
        ' the error and leaves.
        Do While j < 4
            Try
                ' a try in case Windows defender not finished with the file
                j += 1
                FileOpen(1, IO.Path.Combine(Application.StartupPath, "DIPNECOF.TXT"), OpenMode.Input)
                Exit Do
            Catch ex As Exception
                If j > 2 Then
                    MsgBox(ex.Message, MsgBoxStyle.Critical)
                    FileClose(1)
                    ' getnec2overall was never assigned, so Exit Function returns False.
                    Exit Function
                Else
                    Continue Do
                End If
            End Try
        Loop


        Try

            zs = mysweep.Range.FFROM

            ' Each point's blocks are read forward from where the previous point stopped. The
            ' output must list the frequencies in sweep order, one block set per point.
            For i = 0 To mysweep.Range.NSteps

                With mysweep.SweepData(i)
                    ' MiniNEC3 output uses different section headers and columns from the NEC2
                    ' formats handled in the Else branch.
                    If MyOptions.NecType = NecEngine.MiniNEC3 Then

                        Do While Not EOF(1)
                            oneline = LineInput(1)
                            If oneline.Contains("*    SOURCE DATA     *") Then
                                ResLine = True
                                Exit Do
                            End If
                        Loop

                        If ResLine Then

                            oneline = LineInput(1)
                            oneline = LineInput(1)
                            oneline = LineInput(1)
                            ' Field 2's first character is skipped so that the leading parenthesis
                            ' is dropped before conversion.
                            tstrings = parsestring(oneline)
                            'tstrings(2) is like (12.22+j33.5)
                            'tstrings(2) is like j(34.5)
                            'tstrings(2) is like (12.22-j33.5)
                            'tstrings(4) is like (-12.22)
                            .ZR = D2C(tstrings(2).Substring(1))
                            .ZI = D2C(tstrings(4))
                        End If

                        ' ResLine is cleared so that the next section test reflects only the next
                        ' search.
                        ResLine = False

                        Do While Not EOF(1)
                            oneline = LineInput(1)

                            If oneline.Contains("EFFICIENCY") Then
                                ResLine = True
                                Exit Do
                            End If
                        Loop

                        If ResLine Then
                            tstrings = parsestring(oneline)
                            ' The efficiency is printed with a percent sign, which must be removed
                            ' before it is stored in EF.
                            .EF = D2C(tstrings(2)).Replace("%", "")
                        End If

                        'goto reads of the type of calculation in Nec2 output
                        ResLine = False

                        Do While Not EOF(1)
                            oneline = LineInput(1)


                            If oneline.Contains("PATTERN DATA") Then
                                ResLine = True
                                Exit Do
                            End If
                        Loop

                        If ResLine Then
                            ' pattern data line reading
                            oneline = LineInput(1)
                            oneline = LineInput(1)
                            oneline = LineInput(1)
                            tstrings = parsestring(oneline)
                            ' Column 4 of the first pattern row is taken as the gain, and column 4
                            ' of the following row as the comparison direction.
                            .G = D2C(tstrings(4))
                            oneline = LineInput(1)
                            tstrings = parsestring(oneline)
                            .FB = D2C(tstrings(4))
                            ' FB becomes the difference in dB. For example, G 7.5 and a rear value
                            ' of −12.5 give FB 20.
                            .FB = .G - .FB
                        End If

                    Else

                        Do While Not EOF(1)
                            oneline = LineInput(1)

                            If oneline.Contains("ANTENNA INPUT PARAMETERS") Then
                                'found input parameters line - break out of the while loop
                                ResLine = True
                                Exit Do
                            End If
                        Loop

                        If ResLine Then

                            oneline = LineInput(1) ' read the blank line
                            ' A blank line may or may not precede the headers, so one line is read
                            ' conditionally to handle both layouts.
                            If oneline = "" Then oneline = LineInput(1) 'read the first header line
                            oneline = LineInput(1) ' read the second header line

                            oneline = LineInput(1) ' read dummy data line

                            tstrings = parsestring(oneline)

                            ' NecType 4 prints one extra leading column, shifting resistance and
                            ' reactance to fields 7 and 8.
                            If MyOptions.NecType = 4 Then
                                .ZR = D2C(tstrings(7))
                                .ZI = D2C(tstrings(8))
                            Else
                                .ZR = D2C(tstrings(6))
                                .ZI = D2C(tstrings(7))
                            End If


                        End If

                        ResLine = False

                        Do While Not EOF(1)
                            oneline = LineInput(1)

                            If oneline.Contains("POWER BUDGET") Then
                                ResLine = True
                                Exit Do
                            End If
                        Loop

                        If ResLine Then
                            oneline = LineInput(1)
                            If oneline = "" Then oneline = LineInput(1)
                            oneline = LineInput(1)
                            oneline = LineInput(1)
                            oneline = LineInput(1)
                            ' A line beginning with NET is skipped so that field 2 comes from the
                            ' following efficiency line.
                            If oneline.Trim.Substring(0, 3) = "NET" Then oneline = LineInput(1)
                            tstrings = parsestring(oneline)
                            .EF = D2C(tstrings(2))
                        End If

                        ResLine = False

                        Do While Not EOF(1)
                            oneline = LineInput(1)

                            If oneline.Contains("E(THETA)") Then
                                ResLine = True
                                Exit Do
                            End If
                        Loop

                        If ResLine Then
                            oneline = LineInput(1)
                            oneline = LineInput(1)
                            oneline = LineInput(1)
                            tstrings = parsestring(oneline)
                            .G = D2C(tstrings(4))
                            oneline = LineInput(1)
                            tstrings = parsestring(oneline)
                            .FB = D2C(tstrings(4))
                            .FB = .G - .FB
                        End If

                    End If

                End With

                ' gainopt 0 reports gain in dBd, so the dBi offset is removed before the mismatch
                ' and efficiency losses are added.
                If MyOptions.gainopt = 0 Then mysweep.SweepData(i).G -= dBi2dBd

                znecr = mysweep.SweepData(i).ZR
                znecj = mysweep.SweepData(i).ZI

                ' These are preset so that a MATCHT with no Case keeps the unmatched impedance.
                zyr = znecr
                zyj = znecj

                MatchNetwork(yagin, zs, znecr, znecj, zyr, zyj)

                ' The reflection coefficient is measured against yagin.ZREQ, the impedance the
                ' line is expected to present.
                refcoh = MyRefCoCalc(zyr, zyj, yagin.ZREQ)
                ' VSWR is (1+ρ)/(1−ρ). For example, ρ 0.2 gives 1.5.
                mysweep.SweepData(i).VS = (1 + refcoh) / (1 - refcoh)

                ' Effective gain adds the mismatch loss 10·log10(1−ρ²) and the efficiency loss
                ' 10·log10(EF/100). With ρ 0.2 and EF 90, that is about −0.18 dB and −0.46 dB.
                mysweep.SweepData(i).G = mysweep.SweepData(i).G + 10 * Log10(1 - (refcoh * refcoh)) + 10 * Log10((mysweep.SweepData(i).EF / 100))

                ' zs tracks the frequency passed to MatchNetwork, starting at FFROM.
                zs += mysweep.Range.SSize
            Next
            success = True

            FileClose(1)
        Catch e As Exception
            MsgBox(e.Message)
            success = False
            ' FileClose with no arguments closes every file opened by FileOpen, whichever step
            ' failed.
            FileClose()
        End Try

        getnec2overall = success
    End Function

    Public Function DIVI(ByRef x1 As Single, ByRef y1 As Single, ByRef x2 As Single, ByRef y2 As Single) As Single

        ' Imaginary part of (x1+jy1)/(x2+jy2), found by multiplying by the conjugate. For
        ' (1+j)/(1−j) it gives 1.
        Return ((y1 * x2) - (x1 * y2)) / (x2 * x2 + y2 * y2)

    End Function

    Public Function DIVR(ByRef x1 As Single, ByRef y1 As Single, ByRef x2 As Single, ByRef y2 As Single) As Single

        ' Real part of the same complex quotient. For (1+j)/(1−j) it gives 0.
        Return ((x1 * x2) + (y1 * y2)) / (x2 * x2 + y2 * y2)

    End Function

    Public Sub overalldisplay(ByVal sweepin As Sweep)

        Dim mydisplay As genplot
        mydisplay = New genplot
        ' Column 0 holds frequency, column 1 gain and column 6 VSWR; columns 2 to 5 remain zero.
        Dim points(sweepin.Range.NSteps, 6) As Single

        With mydisplay
            .XY1.MaxHoriz = sweepin.Range.FTO
            .XY2.MaxHoriz = sweepin.Range.FTO
            .XY1.MinHoriz = sweepin.Range.FFROM
            .XY2.MinHoriz = sweepin.Range.FFROM
            .XY1.MajorDivHoriz = 10
            .XY2.MajorDivHoriz = 10
            .XY1.MinorDivHoriz = 4
            .XY2.MinorDivHoriz = 1
            ' Gain axis limits come from RUp10 and RDn10 of the extreme gains. The VSWR axis runs
            ' from 1 to RUp1 of the largest VSWR.
            .XY1.MaxVertical = RUp10(getmaxG(sweepin.SweepData, sweepin.Range.NSteps))
            .XY2.MaxVertical = RUp1(getmaxVS(sweepin.SweepData, sweepin.Range.NSteps))
            .XY1.MinVertical = RDn10(getminG(sweepin.SweepData, sweepin.Range.NSteps))
            .XY2.MinVertical = 1
            .XY1.MajorDivVertical = 5
            .XY2.MajorDivVertical = 10
            .XY1.MinorDivVertical = 2
            .XY2.MinorDivVertical = 1
            ' The label follows the same gainopt test that decided whether dBd was applied during
            ' the sweep.
            If MyOptions.gainopt = 0 Then
                .XY1.Text = "Eff. Gain (dBd)"
            Else
                .XY1.Text = "Eff. Gain (dBi)"
            End If
            .XY2.Text = "VSWR"
        End With


        Dim gphs(sweepin.Range.NSteps) As PointF
        For i = 0 To sweepin.Range.NSteps
            gphs(i).Y = sweepin.SweepData(i).G
            ' The x value is recomputed from FFROM and the step index, matching the frequency used
            ' when each point was calculated.
            gphs(i).X = sweepin.Range.FFROM + i * sweepin.Range.SSize
            points(i, 0) = gphs(i).X
            points(i, 1) = gphs(i).Y
        Next

        mydisplay.XY1.LoadPoints(gphs)

        For i = 0 To sweepin.Range.NSteps
            gphs(i).Y = sweepin.SweepData(i).VS
            gphs(i).X = sweepin.Range.FFROM + i * sweepin.Range.SSize
            points(i, 6) = gphs(i).Y
        Next

        mydisplay.XY2.LoadPoints(gphs)
        ' PlotType 1 selects the two rectangular XY plots; plotit uses 2 for the polar plots.
        mydisplay.PlotType = 1

        mydisplay.setsweep(points)

        ' The title comes from the currently selected element in MyArray, not from sweepin.
        mydisplay.Heading = MyArray(CurAElidx).AYagi.Title & " Overall Frequency Response"

        mydisplay.ShowDialog()

    End Sub
    Public Function getnec2pattern(ByVal yagin As Yagi, ByRef patn As Pattern) As Boolean

        Dim NECPR As FRange
        Dim retcode As Integer
        Dim success As Boolean

        Dim oneline As String
        Dim tstrings() As String
        Dim found As Boolean
        ' Each plane spans 180 degrees in NSteps steps. For example, 180 steps give 1 degree each.
        patn.E.Range.SSize = 180 / patn.E.Range.NSteps
        ' The peak search starts from 0, so if every value is at or below 0 dB, MaxGain stays 0
        ' and MGPoint stays 0.
        patn.E.MaxGain = 0
        patn.E.MGPoint = 0
        patn.E.Freq = yagin.FREQ

        patn.H.Range.SSize = 180 / patn.H.Range.NSteps

        patn.H.MaxGain = 0
        patn.H.MGPoint = 0

        patn.H.Freq = yagin.FREQ

        ' Mode 2 exports a pattern run using the E range; NECPR is only passed through.
        exportnec(Application.StartupPath & "\DIPNECIF.NEC", yagin, 2, NECPR, patn.E.Range)

        retcode = runnec()
        If retcode <> 0 Then
            If retcode = 1 Then
                MsgBox("Nec Timeout, increase timeout in Options" & vbCrLf & "or decrease model complexity", MsgBoxStyle.Critical)
            Else
                MsgBox("Nec 2 Returned Error no. " & Str(retcode))
            End If
            getnec2pattern = False
            Exit Function
        End If

        Dim j As Integer = 0
        Do While j < 4
            Try
                ' a try in case Windows defender not finished with the file
                j += 1
                FileOpen(1, IO.Path.Combine(Application.StartupPath, "DIPNECOF.TXT"), OpenMode.Input)
                Exit Do
            Catch ex As Exception
                If j > 2 Then
                    MsgBox(ex.Message, MsgBoxStyle.Critical)
                    FileClose(1)
                    Exit Function
                Else
                    Continue Do
                End If
            End Try
        Loop

        Try

            'goto reads of the type of calculation in Nec2 output
            found = False
            'following is a mess just gets pattern data in E or XY and H or YZ plane
            ' the unique header in differing versions of nec
            ' is identified with the || 

            Do While Not EOF(1)
                oneline = LineInput(1)

                ' Either header form marks a pattern table, which covers both NEC2-style and
                ' MiniNEC3 output.
                If oneline.Contains("E(THETA)") Or oneline.Contains("*    PATTERN DATA    *") Then
                    found = True
                    Exit Do
                End If
            Loop
            ' The first table found is stored as the E plane, reading NSteps+1 rows after two
            ' header lines.
            If found Then ' the pattern is E plane always
                oneline = LineInput(1)
                oneline = LineInput(1)
                For i = 0 To patn.E.Range.NSteps
                    oneline = LineInput(1) 'E Plane is horizontal XY plane angle axis increasing anticlockwise in all versions
                    tstrings = parsestring(oneline)

                    ' The strict greater-than keeps the first index when several points share the
                    ' peak.
                    patn.E.PatterndB(i) = D2C(tstrings(4))
                    'find the strongest pattern point
                    If patn.E.PatterndB(i) > patn.E.MaxGain Then
                        patn.E.MaxGain = patn.E.PatterndB(i)
                        patn.E.MGPoint = i
                    End If
                Next

            End If
            ' H borrows E's peak value and index, so the H beamwidth is measured from E's peak
            ' position.
            patn.H.MaxGain = patn.E.MaxGain 'same
            patn.H.MGPoint = patn.E.MGPoint 'same

            found = False

            Do While Not EOF(1)
                oneline = LineInput(1)

                If oneline.Contains("E(THETA)") Or oneline.Contains("*    PATTERN DATA    *") Then
                    found = True
                    Exit Do
                End If
            Loop

            ' The second table found is stored as the H plane.
            If found Then ' the second pattern is the H plane
                oneline = LineInput(1)
                oneline = LineInput(1)
                For i = 0 To patn.H.Range.NSteps
                    oneline = LineInput(1)
                    tstrings = parsestring(oneline)

                    patn.H.PatterndB(i) = D2C(tstrings(4))

                Next

            End If

            ' success is set before the beamwidth work, but an exception there still reaches the
            ' Catch and returns False.
            success = True
            FileClose(1)
            'now compute beamwidth
            patn.E.Beamwidth = 0
            patn.H.Beamwidth = 0
            ' With the peak in the lower half, the search walks upward; otherwise it walks
            ' downward, so it always moves toward the longer side.
            If patn.E.MGPoint < (patn.E.Range.NSteps / 2) Then 'find lower ends
                For i = patn.E.MGPoint To patn.E.Range.NSteps
                    If (Math.Abs(patn.E.MaxGain - patn.E.PatterndB(i))) > 3 Then
                        ' This is the angular distance to the first point more than 3 dB from the
                        ' peak. For example, peak index 20, a first drop at index 52 and SSize 1
                        ' give 32. If no point differs by that much, the beamwidth stays 0.
                        patn.E.Beamwidth = (i - patn.E.MGPoint) * patn.E.Range.SSize
                        Exit For
                    End If
                Next
                For i = patn.H.MGPoint To patn.H.Range.NSteps
                    If (Math.Abs(patn.H.MaxGain - patn.H.PatterndB(i))) > 3 Then
                        patn.H.Beamwidth = (i - patn.H.MGPoint) * patn.H.Range.SSize

                        Exit For
                    End If
                Next
            Else
                For i = patn.E.MGPoint To 0 Step -1
                    If (Math.Abs(patn.E.MaxGain - patn.E.PatterndB(i))) > 3 Then
                        patn.E.Beamwidth = (patn.E.MGPoint - i) * patn.E.Range.SSize
                        Exit For
                    End If
                Next
                For i = patn.H.MGPoint To 0 Step -1
                    If (Math.Abs(patn.H.MaxGain - patn.H.PatterndB(i))) > 3 Then
                        patn.H.Beamwidth = (patn.H.MGPoint - i) * patn.H.Range.SSize
                        Exit For
                    End If
                Next

            End If
            'multiply beamwidths by 2
            patn.E.Beamwidth = patn.E.Beamwidth * 2
            ' Doubling turns the one-sided half width into a full width, taking the lobe to be
            ' symmetric about the peak.
            patn.H.Beamwidth = patn.H.Beamwidth * 2

            DoSideLobe(patn.E)
            DoSideLobe(patn.H)


        Catch e As Exception
            MsgBox(e.Message)
            success = False
            FileClose()
        End Try


        getnec2pattern = success
    End Function

    Public Sub plotit(ByVal patn As Pattern)


        Dim mydisplay As genplot
        mydisplay = New genplot

        ' Column 0 holds the angle, column 1 E plane dB and column 2 H plane dB.
        Dim points(patn.E.Range.NSteps, 2) As Single

        mydisplay.PPlot1.MajorDivRadial = 6

        mydisplay.PPlot1.MajorDivTheta = 12

        mydisplay.PPlot2.MajorDivRadial = 6

        mydisplay.PPlot2.MajorDivTheta = 12


        mydisplay.PPlot1.Maxgain = patn.E.MaxGain
        mydisplay.PPlot1.MGPoint = patn.E.MGPoint
        mydisplay.PPlot1.Text = "E"
        mydisplay.PPlot2.Maxgain = patn.H.MaxGain
        mydisplay.PPlot2.MGPoint = patn.H.MGPoint
        mydisplay.PPlot2.Text = "H"

        ' gphs and points are sized from E's step count, so H must not have more steps than E.
        Dim gphs(patn.E.Range.NSteps) As PointF

        For i = 0 To patn.E.Range.NSteps
            ' For the polar plots, X carries the dB value and Y the angle in degrees.
            gphs(i).Y = i * patn.E.Range.SSize
            gphs(i).X = patn.E.PatterndB(i)
            points(i, 1) = gphs(i).X
            points(i, 0) = gphs(i).Y
        Next

        mydisplay.PPlot1.LoadPoints(gphs)


        For i = 0 To patn.H.Range.NSteps
            gphs(i).Y = i * patn.H.Range.SSize
            gphs(i).X = patn.H.PatterndB(i)
            points(i, 2) = gphs(i).X

        Next

        mydisplay.PPlot2.LoadPoints(gphs)
        mydisplay.PlotType = 2
        mydisplay.setsweep(points)

        mydisplay.Heading = MyArray(CurAElidx).AYagi.Title & " Pattern"
        ' The beamwidths, peak, step size and frequency shown in the dialog come from the E plane.
        mydisplay.BeamE = patn.E.Beamwidth
        mydisplay.BeamH = patn.H.Beamwidth
        mydisplay.MaxGain = patn.E.MaxGain
        mydisplay.MGPoint = patn.E.MGPoint
        mydisplay.SSize = patn.E.Range.SSize
        mydisplay.Freq = patn.E.Freq
        mydisplay.ShowDialog()

    End Sub

End Module
