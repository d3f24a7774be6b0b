''' <summary>
''' Estimates an antenna's noise temperature and G/TA from a NEC-2 radiation pattern. The calculate
''' handler builds a sky/earth temperature grid from the form's settings, exports the current model
''' to DIPNECIF.NEC, and runs NEC. It then reads DIPNECOF.TXT for the power budget block, the
''' pattern table and the average power gain line. Every search moves forward through one open file
''' handle, so these reads must stay in the order the output file uses. Both handlers write a title
''' line to ResultBox, and the results are appended below it.
''' </summary>
Public Class YPTForm
    Dim myname As String = ""

    Private Sub CalcBut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CalcBut.Click
        Dim NecErr% = 0
        Dim Sline$ = ""
        Dim Found As Boolean = False
        Dim FM! = 0
        Dim sarr$()
        Dim AvGain#, MaxG#
        Dim G21# = 0, PTemp# = 0, LTemp# = 0, TotTemp# = 0
        Dim GainP#(180, 360), PhaseP#(180, 360), AvgP#(180, 360)
        Dim Irx%, Iry%
        'Parameters for Pattern Temperature Calculations
        Dim STemp# = 200, ETemp# = 1000
        Dim PatPtsW#(180, 360)
        Dim ElevAng% = 30, Pres%
        Dim StepS%, LossT#, PowerB#, TARatio#
        Dim MyHorizon# = 0, MyRange As PRange, MyFRange As FRange
        Dim Azim%, Elev%, SAzim#

        Cursor = Cursors.WaitCursor
        STemp = Convert.ToDouble(SkyTempVal.Value)
        ETemp = Convert.ToDouble(EarthTempVal.Value)
        ElevAng = Convert.ToInt32(ElevAngVal.Value)
        StepS = Convert.ToInt32(StepSVal.Value)
        SAzim = Deg2Rad(StepS)
        ' The header is rebuilt without the build number, so it replaces both the load-time title
        ' and any earlier results.
        myname = My.Application.Info.Title & " " & My.Application.Info.Version.Major.ToString() & "." & My.Application.Info.Version.Minor.ToString()
        myname = myname & "   " & My.Application.Info.Copyright
        ResultBox.Text = myname & vbCrLf
        ' Each grid point gets a temperature weight: sky above the horizon, earth below, and their
        ' mean within one step of the horizon. With 200 K and 1000 K, a point near the horizon
        ' gets 600 K.
        For Azim = 0 To 180 Step StepS
            For Elev = 0 To 360 Step StepS
                MyHorizon = GetHorizon(Elev, ElevAng)
                If Math.Abs(Azim - MyHorizon) < StepS Then
                    PatPtsW(Azim, Elev) = (ETemp + STemp) / 2
                ElseIf Azim < MyHorizon Then
                    PatPtsW(Azim, Elev) = STemp
                Else
                    PatPtsW(Azim, Elev) = ETemp
                End If
            Next Elev
        Next Azim
        ' Only the step size is set on the range passed to the export, and MyFRange is passed with
        ' its default value.
        With MyRange
            .SSize = StepS
        End With
        Call exportnec(IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "DIPNECIF.NEC"), MyArray(CurAElidx).AYagi, 5, MyFRange, MyRange)
        NecErr = runnec()
        ' Any nonzero code aborts the calculation, and code 1 is reported as a timeout.
        If NecErr Then
            Cursor = Cursors.Default
            If NecErr = 1 Then
                MsgBox("Nec Timeout, increase timeout in Options" & vbCrLf & "or decrease model complexity", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
                Exit Sub
            Else
                MsgBox("Nec 2 Returned Error no. " & Str(NecErr), MsgBoxStyle.OkOnly)
                Exit Sub
            End If
        End If
        Pres = 0
        ' Opening the output is tried up to three times. The third failure shows the error and
        ' leaves the handler.
        Do While Pres < 4
            Try
                Pres += 1
                FileOpen(1, IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "DIPNECOF.TXT"), OpenMode.Input)
                Exit Do
            Catch Ex As Exception
                If Pres > 2 Then
                    MsgBox(Ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
                    FileClose(1)
                    Cursor = Cursors.Default
                    Exit Sub
                Else
                    Continue Do
                End If
            End Try
        Loop
        Try
            Found = False
            Do While Not EOF(1)
                Sline = LineInput(1)
                If Sline.Contains("POWER BUDGET") Then
                    Found = True
                    Exit Do
                End If
            Loop
            ' A blank line right after the marker is skipped once. LossT is first read from field
            ' 2 of the second line, then overwritten from the third line: field 3 when that line
            ' starts with WIRE, otherwise field 2.
            If Found Then 'Find Power and Loss Temps.
                Sline = LineInput(1)
                If Sline = "" Then Sline = LineInput(1)
                sarr = parsestring(Sline)
                PowerB = D2C(sarr(3))
                Sline = LineInput(1)
                sarr = parsestring(Sline)
                LossT = D2C(sarr(2))
                Sline = LineInput(1)
                sarr = parsestring(Sline)
                If sarr(0) = "WIRE" Then
                    LossT = D2C(sarr(3))
                Else
                    LossT = D2C(sarr(2))
                End If
            End If
            Found = False
            Do While Not EOF(1)
                Sline = LineInput(1)
                If Sline.Contains("E(THETA)") Or Sline.Contains("*    PATTERN DATA    *") Then
                    Found = True
                    Exit Do
                End If
            Loop
            ' The three lines after the marker are discarded, and rows are read until a blank
            ' line. Columns 0 and 1 are array indices, and the dB values in columns 2 to 4 become
            ' power ratios, so 3 dB becomes about 2.
            If Found Then
                ' MaxG starts at 0 dB, so it stays 0 when every gain in column 4 is negative.
                MaxG = 0
                Sline = LineInput(1) 'skip a line
                Sline = LineInput(1) 'skip line of headers
                Sline = LineInput(1) 'skip line of units
                Do Until Sline.Trim() = ""
                    sarr = parsestring(Sline)
                    Irx = D2C(sarr(0))
                    Iry = D2C(sarr(1))
                    If D2C(sarr(4)) > MaxG Then MaxG = D2C(sarr(4))
                    GainP(Irx, Iry) = 10 ^ (D2C(sarr(2)) / 10) 'Theta
                    PhaseP(Irx, Iry) = 10 ^ (D2C(sarr(3)) / 10) 'Phi
                    AvgP(Irx, Iry) = 10 ^ (D2C(sarr(4)) / 10) 'Gain
                    Sline = LineInput(1)
                Loop
                ' The counts cover every grid step. With StepS = 5 that is 37 by 73 points,
                ' matching the loops that fill the weights.
                AvGain = NecAvgGain(AvgP, 0, 0, StepS, StepS, 180 \ StepS + 1, 360 \ StepS + 1)
                For Irx = 0 To 180 Step StepS
                    For Iry = 0 To 360 Step StepS
                        AvgP(Irx, Iry) = AvgP(Irx, Iry) * PatPtsW(Irx, Iry)
                    Next Iry
                Next Irx
                ' The temperature-weighted average divided by the plain average gives the pattern
                ' temperature in kelvin.
                PTemp = NecAvgGain(AvgP, 0, 0, StepS, StepS, 180 \ StepS + 1, 360 \ StepS + 1) / AvGain
                ' A pattern average gain below 1 gives a positive loss temperature. For example,
                ' 0.9 gives -290 × (-0.1) = 29 K.
                LTemp = -290 * (AvGain - 1)
                TARatio = PTemp + LTemp
                ' With LTemp = 29 K the divisor is 1.1. For example, 110 K summed gives TotTemp =
                ' 100 K.
                TotTemp = TARatio / ((LTemp / 290) + 1)
                ' G/TA is in dB. For example, MaxG = 12 dB and TotTemp = 100 K give 12 - 20 = -8
                ' dB.
                G21 = MaxG - 10 * Math.Log10(TotTemp)
            End If
            Found = False
            While Not EOF(1)
                Sline = LineInput(1)
                ' The search continues from where the pattern table ended, and the matching line
                ' itself is parsed.
                If Sline.Contains("AVERAGE POWER GAIN") Then 'find directivity data line
                    Found = True
                    Exit While
                End If
            End While
            If Found Then
                sarr = parsestring(Sline) 'parse output results line
                FM = D2C(sarr(3))
                ResultBox.Text = ResultBox.Text & vbCrLf
                ResultBox.Text = ResultBox.Text & "Pattern Average Gain = " & AvGain.ToString("#0.00##") & "   Maximum Gain = " & MaxG.ToString("#0.00 dB") & vbCrLf
                ResultBox.Text = ResultBox.Text & vbCrLf
                ResultBox.Text = ResultBox.Text & "With Sky Temp. = " & STemp.ToString("###0 K") & " and Earth Temp.= " & ETemp.ToString("###0 K") & vbCrLf
                ResultBox.Text = ResultBox.Text & "at Elevation Angle = " & ElevAng.ToString("#0 Deg.") & " and Step Size = " & StepS.ToString("0 Deg.") & vbCrLf
                ResultBox.Text = ResultBox.Text & vbCrLf
                ResultBox.Text = ResultBox.Text & "Pattern Temp = " & PTemp.ToString("###0.0 K") & " and Loss Temperature = " & LTemp.ToString("###0.0 K") & vbCrLf
                ResultBox.Text = ResultBox.Text & "Total Temp. TA = " & TotTemp.ToString("###0.0 K") & "  and  G/TA = " & G21.ToString("##0.0# dB") & vbCrLf
            End If
        Catch Ex As Exception
            MsgBox(Ex.Message, MsgBoxStyle.OkOnly)
            Cursor = Cursors.Default
        End Try
        ' The file is closed whether or not parsing raised an exception.
        FileClose(1)
        Cursor = Cursors.Default
    End Sub

    Private Sub ExitBut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitBut.Click
        Close()
    End Sub

    Private Sub YPTForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The load-time title includes the build number, unlike the one written by the calculate
        ' handler.
        myname = My.Application.Info.Title & " " & My.Application.Info.Version.Major.ToString() & "." & My.Application.Info.Version.Minor.ToString() & "." & My.Application.Info.Version.Build.ToString()
        myname = myname & "   " & My.Application.Info.Copyright
        ResultBox.Text = myname
    End Sub
End Class
