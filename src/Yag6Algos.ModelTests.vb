' Module-level helpers for the current antenna model myarray(CurAElidx).AYagi: a segment-count
' convergence study that is plotted, average-gain and far-field table readers built on NEC-2
' output, a wire geometry text export, and small numeric and formatting helpers. The NEC readers
' follow the same order: exportnec writes DIPNECIF.NEC, runnec runs the solver, then DIPNECOF.TXT
' is opened on file number 1 and scanned for a marker line. File number 1 is shared by every
' reader and writer here, so each closes it before the next opens it. GetEdges sets CurFreq and
' CurSpHW, which ASegs reads when it turns a wire length into a segment count.
Option Strict Off
Option Explicit On
Imports System

Partial Module Yag6Algos
	
    ''' <summary>
    ''' Runs 26 solver passes on a copy of the current model with segment counts of 5, 9, ... 105,
    ''' then plots gain, F/B, Zr and Zi against segment count in a genplot dialog.
    ''' </summary>
    Sub convtest()
        'dipole The object of this sub is to see how the convergence varies with segment count.
        'Storage Declarations
        Dim mystruct(25) As SStruct
        ' Every segment change is made on this copy, so myarray(CurAElidx).AYagi keeps its own
        ' segment counts.
        Dim myyagi As Yagi = New Yagi
        Dim i As Integer
        Dim myseg As Integer
        Dim myreg As Integer
        'copy model into temp yagi 
        copyYagi(myarray(CurAElidx).AYagi, myyagi)
        ' Start at 5 and step by 4 each pass, so pass k uses 5 + 4k segments per element. The plot
        ' X values are rebuilt with the same formula further down.
        myseg = 5
        For myreg = 0 To 25
            'set segment count for all elements
            For i = 0 To myyagi.Noel - 1
                myyagi.Elem(i).ESegs = myseg
            Next i
            myyagi.TotNumSegs = NumSegs()
            mystruct(myreg).vs = myseg
            ' A pass that fails the maxseg or 10000-load limit is not solved and stores zeros.
            ' Those zeros also feed the min/max axis scaling below.
            If myyagi.TotNumSegs < maxseg And NumLoads(myyagi) < 10000 Then
                nec2bcalc(myyagi)
                If myoptions.gainopt = 0 Then
                    ' subtract 2.15 for dipole gain
                    mystruct(myreg).G = myyagi.GAINDB - dBi2dBd
                Else
                    mystruct(myreg).G = myyagi.GAINDB
                End If
                mystruct(myreg).FB = myyagi.FBRDB
                mystruct(myreg).ZI = myyagi.IMAGZ
                mystruct(myreg).ZR = myyagi.REALZ
            Else
                mystruct(myreg).G = 0
                mystruct(myreg).FB = 0
                mystruct(myreg).ZI = 0
                mystruct(myreg).ZR = 0
            End If
            myseg = myseg + 4
        Next myreg
        Dim GraphForm As genplot = New genplot()
        ' Columns 0 to 4 hold segment count, gain, F/B, Zr and Zi for each of the 26 passes, and
        ' the whole table is handed to setsweep.
        Dim matnum(25, 6) As Single
        GraphForm.XY1.MaxHoriz = 105
        GraphForm.XY2.MaxHoriz = 105
        GraphForm.XY4.MaxHoriz = 105
        GraphForm.XY3.MaxHoriz = 105
        GraphForm.XY1.MinHoriz = 5
        GraphForm.XY2.MinHoriz = 5
        GraphForm.XY4.MinHoriz = 5
        GraphForm.XY3.MinHoriz = 5
        GraphForm.XY1.MajorDivHoriz = 5
        GraphForm.XY2.MajorDivHoriz = 5
        GraphForm.XY4.MajorDivHoriz = 5
        GraphForm.XY3.MajorDivHoriz = 5
        GraphForm.XY1.MinorDivHoriz = 2
        GraphForm.XY2.MinorDivHoriz = 2
        GraphForm.XY4.MinorDivHoriz = 2
        GraphForm.XY3.MinorDivHoriz = 2
        ' Vertical limits come from the extremes of the 26 stored results, rounded outward with
        ' RUp10 and RDn10.
        GraphForm.XY1.MaxVertical = RUp10(getmaxG(mystruct, 25))
        GraphForm.XY2.MaxVertical = RUp10(getmaxFB(mystruct, 25))
        GraphForm.XY4.MaxVertical = RUp10(getmaxZI(mystruct, 25))
        GraphForm.XY3.MaxVertical = RUp10(getmaxZR(mystruct, 25))
        GraphForm.XY1.MinVertical = RDn10(getminG(mystruct, 25))
        GraphForm.XY2.MinVertical = RDn10(getminFB(mystruct, 25))
        GraphForm.XY4.MinVertical = RDn10(getminZI(mystruct, 25))
        GraphForm.XY3.MinVertical = RDn10(getminZR(mystruct, 25))
        GraphForm.XY1.MajorDivVertical = 5
        GraphForm.XY2.MajorDivVertical = 5
        GraphForm.XY4.MajorDivVertical = 5
        GraphForm.XY3.MajorDivVertical = 5
        GraphForm.XY1.MinorDivVertical = 2
        GraphForm.XY2.MinorDivVertical = 2
        GraphForm.XY4.MinorDivVertical = 2
        GraphForm.XY3.MinorDivVertical = 2
        If myoptions.gainopt = 0 Then
            GraphForm.XY1.Text = "Gain (dBd)"
        Else
            GraphForm.XY1.Text = "Gain (dBi)"
        End If
        GraphForm.XY2.Text = "F/B (dB)"
        GraphForm.XY4.Text = "Zi (OHM)"
        GraphForm.XY3.Text = "Zr (OHM)"
        Dim mypoints(25) As PointF
        ' X = 5 + 4*coi gives the segment count used on pass coi, e.g. coi 3 gives 17.
        For coi As Integer = 0 To 25
            mypoints(coi).Y = mystruct(coi).G
            mypoints(coi).X = 5 + (coi * 4)
            matnum(coi, 0) = mypoints(coi).X
            matnum(coi, 1) = mypoints(coi).Y
        Next coi
        GraphForm.XY1.LoadPoints(mypoints)
        For coi As Integer = 0 To 25
            mypoints(coi).Y = mystruct(coi).FB
            mypoints(coi).X = 5 + (coi * 4)
            matnum(coi, 2) = mypoints(coi).Y
        Next coi
        GraphForm.XY2.LoadPoints(mypoints)
        For coi As Integer = 0 To 25
            ' XY3 is plotted with Zr and XY4 with Zi, which matches the axis labels set above.
            mypoints(coi).Y = mystruct(coi).ZR
            mypoints(coi).X = 5 + (coi * 4)
            matnum(coi, 3) = mypoints(coi).Y
        Next coi
        GraphForm.XY3.LoadPoints(mypoints)
        For coi As Integer = 0 To 25
            mypoints(coi).Y = mystruct(coi).ZI
            mypoints(coi).X = 5 + (coi * 4)
            matnum(coi, 4) = mypoints(coi).Y
        Next coi
        GraphForm.XY4.LoadPoints(mypoints)
        GraphForm.PlotType = 0
        GraphForm.setsweep(matnum)
        GraphForm.Heading = myarray(CurAElidx).AYagi.Title & " Model Convergence Verses Segments"
        GraphForm.ShowDialog()
    End Sub
	
    ''' <summary>
    ''' Exports the current model, runs NEC and shows the value from the output line containing
    ''' "AVERAGE POWER GAIN". LL selects export mode 6 when True and 4 otherwise.
    ''' </summary>
    Sub AGT(ByRef LL As Boolean)
        Dim retcode As Integer
        Dim myline As String
        Dim average_gain As Single
        Dim SelRange As PRange
        Dim freqrange As FRange
		
        average_gain = 0
        myline = ""
        Dim estart As Boolean = False
        If LL Then
            exportnec(IO.Path.Combine(Application.StartupPath, "DIPNECIF.NEC"), myarray(CurAElidx).AYagi, 6, freqrange, SelRange)
        Else
            exportnec(IO.Path.Combine(Application.StartupPath, "DIPNECIF.NEC"), myarray(CurAElidx).AYagi, 4, freqrange, SelRange)
        End If

        ' Return code 1 is reported as a solver timeout. Any other non-zero code is shown as a
        ' number, and the method stops without reading output.
        retcode = runnec()
        If retcode <> 0 Then
            If retcode = 1 Then MsgBox("Nec Timeout, increase timeout in Options" & vbCrLf & "or decrease model complexity", MsgBoxStyle.Critical) : Exit Sub
            MsgBox("Nec 2 Returned Error no. " & Str(retcode))
            Exit Sub
        End If
        Dim efails As Integer = 0
        ' Up to three open attempts are made in quick succession. The third failure shows the
        ' exception and leaves the method.
        Do While efails < 4
            Try
                efails += 1
                FileOpen(1, IO.Path.Combine(Application.StartupPath, "DIPNECOF.TXT"), OpenMode.Input)
                Exit Do
            Catch ex As Exception
                If efails > 2 Then
                    MsgBox(ex.Message, MsgBoxStyle.Critical)
                    FileClose(1)
                    Exit Sub
                End If
            End Try
        Loop
        Try
            Do Until EOF(1)
                myline = LineInput(1)
                ' Only the first matching line is used. If the marker never appears, estart stays
                ' False and no message is shown.
                If myline.Contains("AVERAGE POWER GAIN") Then estart = True : Exit Do
            Loop
            If estart = True Then
                ' Takes field index 3 of the parsed marker line as the gain value.
                average_gain = D2C(parsestring(myline)(3))
                MsgBox("Average Gain = " & average_gain.ToString("#0.######"))

            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        FileClose(1)
    End Sub
	
    ''' <summary>
    ''' Returns an approximate gain from the natural log of xr, the last element's EPosn times FREQ
    ''' divided by SoL. Two fitted lines are used, split at xr = 1. For example, xr 0.5 gives
    ''' 3.4341*ln(0.5)+9.475 ≈ 7.10, and xr 1 gives 9.2.
    ''' </summary>
    Function MyOptGain() As Double
        'NEC doesn't give a accurate measure of gain
        'the following formula is an approximation to
        'Himmels formula as shown in J. Kraus antennas
        'it is just a scaling factor for folded dipole.
        'in yagicad 1.2 this is the way gain is
        'calculated
        Dim dipolegain As Double
        Dim xr As Double
        xr = (myarray(CurAElidx).AYagi.Elem(myarray(CurAElidx).AYagi.Noel - 1).EPosn * myarray(CurAElidx).AYagi.FREQ) / SoL
        If xr < 1 Then
            'if length is less than lamda/2
            dipolegain = 3.4341 * Math.Log(xr) + 9.475
        Else
            dipolegain = 3.39 * Math.Log(xr) + 9.2
        End If
        MyOptGain = dipolegain
    End Function
	
    ''' <summary>
    ''' Returns |(Z-Zo)/(Z+Zo)| for Z = Zr + jZi, with the complex division expanded into real and
    ''' imaginary parts. Example: Zr 100, Zi 0, Zo 50 gives ar 150, br 50, so 7500/22500 ≈ 0.333.
    ''' </summary>
    Public Function MyRefCoCalc(ByVal Zr As Single, ByVal Zi As Single, ByVal Zo As Single) As Single
        ' Calculates the Reflection Coefficient from R,X and Zo
        ' Coded from the microsoft excel version which has been checked opposite Antenna Engineering Handbook
        Dim ar, br, mzi2 As Single
		
        ar = Zr + Zo
        br = Zr - Zo
        mzi2 = Zi * Zi
        ' (ar*br + Zi²) over |Z+Zo|² is the real part of the ratio. 2*Zo*Zi over the same
        ' denominator is the imaginary part, because ar - br = 2Zo.
        MyRefCoCalc = Math.Sqrt(((ar * br + mzi2) / (ar ^ 2 + mzi2)) ^ 2 + (2 * Zo * Zi / (ar ^ 2 + mzi2)) ^ 2)
    End Function

    ''' <summary>
    ''' Writes the model's wires as plain text. Five ';' header lines come first, then one line per
    ''' wire with both end points, radius and segment count, then the driven wire number padded to
    ''' three digits.
    ''' </summary>
    Public Sub myexportasc(ByVal efile As String, ByVal Yagin As Yagi)
        ' cross platform export function
        Dim myline As String = ""
        Dim wires As WireArray = CreateWireArray(Yagin)

        ' Both limit checks run before any file is opened, so an oversized model leaves no output
        ' file. An empty efile name also writes nothing.
        If wires.NumSegs > maxseg Then MsgBox("Max Segments exceeded, Maximum allowed = " & maxseg.ToString, MsgBoxStyle.Critical) : Exit Sub
        If wires.NumLoads > 10000 Then MsgBox("Max Loads exceeded, Maximum allowed = " & (10000).ToString, MsgBoxStyle.Critical) : Exit Sub
        If efile <> "" Then
            FileOpen(1, efile, OpenMode.Output)
            myline = ";Exported from YagiCAD title " & Yagin.Title
            Printcr(1, myline)
            myline = ";YagiCAD last saved " & Yagin.LASTSAV
            Printcr(1, myline)
            myline = ";Original Source  " & Yagin.Source
            Printcr(1, myline)
            myline = ";All Dimensions in Metres  "
            Printcr(1, myline)
            myline = ";X1 Y1 Z1 X2 Y2 Z2 Radius Segs  "
            Printcr(1, myline)
            For i As Integer = 0 To wires.NumWires - 1
                myline = C2D(wires.Wires(i).X1.Value.ToString("##0.000000")) & "  "
                myline &= C2D(wires.Wires(i).Y1.Value.ToString("##0.000000")) & "  "
                myline &= C2D(wires.Wires(i).Z1.Value.ToString("##0.000000")) & "  "
                myline &= C2D(wires.Wires(i).X2.Value.ToString("##0.000000")) & "  "
                myline &= C2D(wires.Wires(i).Y2.Value.ToString("##0.000000")) & "  "
                myline &= C2D(wires.Wires(i).Z2.Value.ToString("##0.000000")) & "  "
                myline &= C2D(wires.Wires(i).Rad.Value.ToString("##0.000000")) & "  "
                myline &= wires.Wires(i).Segs.Value.ToString("####0")
                Printcr(1, myline)
            Next i

            myline = "Driven is wire no. " & wires.Driven.ToString("000")
            Printcr(1, myline)
            FileClose(1)
        End If
    End Sub

	''' <summary>
	''' Real part of the parallel combination of a+jb and c+jd, Z1*Z2/(Z1+Z2). The denominator is
	''' |Z1+Z2|² = (a+c)² + (b+d)². Example: 50 ohms parallel with 50 ohms gives 250000/10000 = 25.
	''' If both inputs are zero, the Double division gives NaN.
	''' </summary>
	Function RealZp(ByVal a As Double, ByVal b As Double, ByVal c As Double, ByVal d As Double) As Double
		Dim denom As Double
		denom = (d ^ 2 + 2 * b * d + c ^ 2 + 2 * a * c + b ^ 2 + a ^ 2)
		RealZp = (a * d ^ 2 + a * c ^ 2 + (b ^ 2 + a ^ 2) * c) / denom
	End Function
	
	''' <summary>
	''' Imaginary part of the same parallel combination, (a²d + b²d + bd² + bc²)/|Z1+Z2|². It uses
	''' the same denominator as RealZp.
	''' </summary>
	Function ImZp(ByVal a As Double, ByVal b As Double, ByVal c As Double, ByVal d As Double) As Double
		Dim denom As Double
		denom = (d ^ 2 + 2 * b * d + c ^ 2 + 2 * a * c + b ^ 2 + a ^ 2)
		ImZp = (b * d ^ 2 + (b ^ 2 + a ^ 2) * d + (b * c ^ 2)) / denom
	End Function
	
    ''' <summary>
    ''' Averages a gain grid over the sphere region it covers. Each sample is weighted by the
    ''' solid-angle band phi_increment*(cos(θ-Δθ/2) - cos(θ+Δθ/2)), and the weighted sum is divided
    ''' by the region's total solid angle. GMatin is indexed in whole degrees, so it must cover
    ''' Tinit..Tinit+DeltaT*(NTheta-1) and Pinit..Pinit+DeltaP*(Nphi-1).
    ''' </summary>
    Function NecAvgGain(ByVal GMatin As Double(,), ByVal Tinit As Integer, ByVal Pinit As Integer, ByVal DeltaT As Integer, ByVal DeltaP As Integer, ByVal NTheta As Integer, ByVal Nphi As Integer) As Double
        'Integrates over the required theta and phi to get total
        'radiated power
        Dim TotalPowerIn, PartalPowerIn, Theta, PhiTerm, ThetaDown As Double
        Dim ThetaUp, Amatint, Dtheta, Phi, TotalAngle As Double
        Dim theta_increment, phi_increment As Double
        Dim avg_gain As Double
        Dim Pphi, Ptheta As Integer
        Dim itheta, iphi, i, j As Integer
		
        TotalPowerIn = 0
        theta_increment = Deg2Rad(DeltaT)
        Dtheta = theta_increment / 2
        phi_increment = Deg2Rad(DeltaP)
        Ptheta = NTheta
        Pphi = Nphi
        Theta = Deg2Rad(Tinit)
        ThetaUp = theta_increment * (Ptheta - 1)
        PhiTerm = phi_increment * (Pphi - 1)
        ThetaDown = Theta + ThetaUp
        ' Total solid angle of the sampled region. Example: a full sphere at 5° steps (NTheta 37
        ' from 0, Nphi 73) gives 2π*(cos0 - cos180°) = 4π.
        TotalAngle = Math.Abs(PhiTerm * (Math.Cos(Theta) - Math.Cos(ThetaDown)))
        avg_gain = TotalAngle / Math.PI
        i = Pinit
        For iphi = 1 To Nphi
            Phi = Deg2Rad(i)
            j = Tinit
            For itheta = 1 To NTheta
                Theta = Deg2Rad(j)

                Amatint = GMatin(j, i)
                ThetaDown = Theta - Dtheta
                ThetaUp = Theta + Dtheta
                ' The first and last theta rows only get the half band on the inside of the grid.
                ' This keeps the summed bands equal to the span from Tinit to the last theta used
                ' in TotalAngle.
                If itheta = 1 Then
                    ThetaDown = Theta
                ElseIf itheta = Ptheta Then
                    ThetaUp = Theta
                End If
                PartalPowerIn = Math.Abs(phi_increment * (Math.Cos(ThetaDown) - Math.Cos(ThetaUp)))
                ' The first and last phi columns are halved as in the trapezoid rule, so the edge
                ' columns together count as one column.
                If iphi = 1 Or iphi = Pphi Then PartalPowerIn = PartalPowerIn * 0.5
                TotalPowerIn = TotalPowerIn + Amatint * PartalPowerIn
                j = j + DeltaT
            Next itheta
            i = i + DeltaP
        Next iphi
        NecAvgGain = TotalPowerIn / TotalAngle
    End Function
	
    ''' <summary>
    ''' Runs NEC on the current model and reads the pattern rows into 181 x 361 arrays indexed by
    ''' integer theta and phi degrees. It then writes a fixed-width far-field table to fname with
    ''' one block per theta row.
    ''' </summary>
    Sub savefftab(ByVal fname As String)
        Dim retcode As Integer
        Dim myline As String
        Dim SelRange As PRange
        Dim freqrange As FRange
        Dim myarr() As String
        Dim iphi, itheta As Integer
        Dim estart As Boolean
        Dim E_THETA(180, 360) As Double
        Dim E_PHI(180, 360) As Double
        Dim total_E(180, 360) As Double
        '********************************************************************************
        myline = ""
        exportnec(IO.Path.Combine(Application.StartupPath, "DIPNECIF.NEC"), myarray(CurAElidx).AYagi, 4, freqrange, SelRange)
        retcode = runnec()
        If retcode <> 0 Then
            If retcode = 1 Then MsgBox("Nec Timeout, increase timeout in Options" & vbCrLf & "or decrease model complexity", MsgBoxStyle.Critical) : Exit Sub
            MsgBox("Nec 2 Returned Error no. " & Str(retcode))
            Exit Sub
        End If
        Dim efails As Integer = 0
        Do While efails < 4
            Try
                efails += 1
                FileOpen(1, IO.Path.Combine(Application.StartupPath, "DIPNECOF.TXT"), OpenMode.Input)
                Exit Do
            Catch ex As Exception
                If efails > 2 Then
                    MsgBox(ex.Message, MsgBoxStyle.Critical)
                    FileClose(1)
                    Exit Sub
                End If
            End Try
        Loop
        Try
            estart = False
            Do Until EOF(1)
                myline = LineInput(1)
                ' Either marker starts the table. The three lines after it are skipped before the
                ' data rows.
                If myline.Contains("E(THETA)") Or myline.Contains("*    PATTERN DATA    *") Then estart = True : Exit Do
            Loop
            If estart = True Then
                myline = LineInput(1)
                myline = LineInput(1)
                myline = LineInput(1)
                ' Data rows end at the first blank line. Each row gives theta, phi and three field
                ' values, which are stored at [theta, phi]. A theta or phi outside 0..180 or
                ' 0..360 raises an exception, which is shown by the Catch below and stops the
                ' parse.
                Do Until myline.Trim = ""
                    myarr = parsestring(myline)
                    itheta = D2C(myarr(0))
                    iphi = D2C(myarr(1))
                    E_THETA(itheta, iphi) = D2C(myarr(2))
                    E_PHI(itheta, iphi) = D2C(myarr(3))
                    total_E(itheta, iphi) = D2C(myarr(4))
                    myline = LineInput(1)
                Loop
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        FileClose(1)
        '************************************************************************************
        ' E_THETA() contains the E-field for the THETA component of the E-field
        ' E_PHI() contains the E-field for the PHI component of the E-field
        ' total_E() contains the RMS sum of the PHI and THETA components of the E-field   
        FileOpen(1, fname, OpenMode.Output)
        With myarray(CurAElidx).AYagi
            myline = Now.ToString("d")
            myline = "                MELRATRA YAGICAD Far Field Table               "
            Printcr(1, myline)
            myline = ""
            Printcr(1, myline)
            myline = .Title & "                on  " & Now.ToString("d")
            Printcr(1, myline)
            myline = .Comments
            Printcr(1, myline)
            myline = "         --------------- FAR-FIELD PATTERN DATA ---------------  "
            Printcr(1, myline)
            myline = ""
            Printcr(1, myline)
            myline = "Frequency = " & C2D(.FREQ.ToString) & " MHz"
            Printcr(1, myline)
            myline = ""
            Printcr(1, myline)
            myline = "    Reference = 0 dBi"
            Printcr(1, myline)
            myline = ""
            Printcr(1, myline)
            ' Every 181 x 361 cell is written, and cells the solver did not report print as 0.00.
            ' Row i is theta, the angle from the zenith, so it is labelled with elevation 90-i.
            For i As Integer = 0 To 180
                myline = "Azimuth Pattern   Elevation angle = " & FWRJI(90 - i) & " deg"
                Printcr(1, myline)
                myline = "Deg    V dB      H dB      Tot dB"
                Printcr(1, myline)
                For j As Integer = 0 To 360
                    myline = FWRJI(j) & "  " & FWRJD(E_THETA(i, j)) & "   " & FWRJD(E_PHI(i, j)) & "   " & FWRJD(total_E(i, j))
                    Printcr(1, myline)
                Next j
                myline = ""
                Printcr(1, myline)
            Next i
        End With
        FileClose(1)
    End Sub
	
    ''' <summary>
    ''' Right-justifies a value with two decimals in a 7-character field. It pads with six spaces
    ''' and keeps the last seven characters, e.g. -12.34 becomes " -12.34". Wider values lose their
    ''' leading characters.
    ''' </summary>
    Function FWRJD(ByVal numin As Double) As String
        Dim temp As String
        temp = "      " & numin.ToString("##0.00")
        FWRJD = C2D(temp.Substring(temp.Length - 7))
    End Function
	
    ''' <summary>
    ''' Same right-justification for an integer in 3 characters, e.g. 5 becomes "  5". This covers
    ''' the -90..90 elevations and 0..360 azimuths used in savefftab.
    ''' </summary>
    Function FWRJI(ByVal numin As Integer) As String
        Dim temp As String
        temp = "      " & numin.ToString("##0")
        FWRJI = temp.Substring(temp.Length - 3)
    End Function
	
	''' <summary>
	''' Right-justifies an already formatted string in 6 characters, keeping its last six.
	''' </summary>
	Function Fit25(ByVal numin As String) As String
		Dim temp As String
		temp = "      " & numin
		Fit25 = C2D(temp.Substring(temp.Length - 6))
	End Function
	
	''' <summary>
	''' Maps an azimuth phi and elevation, both in degrees, to an angle from atan(-1/(cos φ · tan
	''' elev)). The quadrants from 0 to 90 and from 270 to 360 add 180° to the result. Example: phi
	''' 45, elev 45 gives atan(-1.414) = -54.7°, plus 180 = 125.3°. At elev 0 the Double division
	''' gives -Infinity, and atan of that gives -90°. A phi above 360 matches no case and returns 0.
	''' </summary>
	Function GetHorizon(ByVal phi As Integer, ByVal elev As Integer) As Double
		Dim ihor As Double
		ihor = 0
		Select Case phi
			Case 0
				ihor = 90 + elev
			Case Is < 90
				ihor = 180 + Math.Atan(-1 / (Math.Cos(Math.PI * phi / 180) * Math.Tan(Math.PI * elev / 180))) * 180 / Math.PI
			Case 90
				ihor = 90
			Case Is < 180
				ihor = Math.Atan(-1 / (Math.Cos(Math.PI * phi / 180) * Math.Tan(Math.PI * elev / 180))) * 180 / Math.PI
			Case 180
				ihor = 90 - elev
			Case Is < 270
				ihor = Math.Atan(-1 / (Math.Cos(Math.PI * phi / 180) * Math.Tan(Math.PI * elev / 180))) * 180 / Math.PI
			Case 270
				ihor = 90
			Case Is < 360
				ihor = 180 + Math.Atan(-1 / (Math.Cos(Math.PI * phi / 180) * Math.Tan(Math.PI * elev / 180))) * 180 / Math.PI
			Case 360
				ihor = 90 + elev
		End Select
		GetHorizon = ihor
	End Function
	
    ''' <summary>
    ''' Builds an element's wires by evaluating its library template, then returns its X extent. El
    ''' and Eh are padded outward by the element diameter, and Ew = Eh - El.
    ''' </summary>
    Function GetEdges(ByVal elemin As AElement) As WireEdges
        Dim edge As WireEdges
        Dim element As ElementDescription
        Dim mywires() As Wire
        element = CurElemLibrary.ElementCell(elemin.EType)
        ReDim mywires(element.NumWires - 1)
        ' Clears the expression variables, then defines the template inputs below, so earlier
        ' values cannot leak into this evaluation.
        ClearVar()
        ClearSVar()
        AddVar("LENGTH", elemin.ELength)
        AddVar("XCENT", myarray(CurAElidx).AYagi.RefX)
        AddVar("XOFFSET", elemin.EPosn)
        AddVar("YCENT", myarray(CurAElidx).AYagi.RefY)
        AddVar("ZCENT", myarray(CurAElidx).AYagi.RefZ)
        AddVar("DIAM", elemin.EDiam)
        AddVar("LAMBDA", SoL / myarray(CurAElidx).AYagi.FREQ)
        AddVar("ECOND", 0)
        AddVar("P1", elemin.P1)
        AddVar("P2", elemin.P2)
        AddVar("TAG", 1)
        ' ASegs reads CurFreq and CurSpHW, so they are set to this model's frequency and this
        ' element's segment count before the symbols are evaluated.
        CurFreq = myarray(CurAElidx).AYagi.FREQ
        CurSpHW = elemin.ESegs
        For i As Integer = 0 To element.NumSymbols - 1
            Select Case element.Symbols(i).TokType
                Case TokType.ToNumeric
                    ' CInt rounds half to even, so an expression value of 2.5 becomes 2.
                    element.Symbols(i).Value = CInt(Eval(element.Symbols(i).FuncString))
                    element.Symbols(i).LitString = element.Symbols(i).Value.ToString("####0")
                Case TokType.ToLengthVal
                    element.Symbols(i).Value = Eval(element.Symbols(i).FuncString)
                    element.Symbols(i).LitString = C2D(element.Symbols(i).Value.ToString("##0.000000"))
                Case Else
            End Select
        Next i
        For i As Integer = 0 To element.NumWires - 1
            ' Each wire coordinate takes the value of the symbol named by its token id, so the
            ' symbols must be evaluated first, as in the loop above.
            mywires(i).X1 = element.Symbols(element.Wires(i).X1.Tokid).Value
            mywires(i).Y1 = element.Symbols(element.Wires(i).Y1.Tokid).Value
            mywires(i).Z1 = element.Symbols(element.Wires(i).Z1.Tokid).Value
            mywires(i).X2 = element.Symbols(element.Wires(i).X2.Tokid).Value
            mywires(i).Y2 = element.Symbols(element.Wires(i).Y2.Tokid).Value
            mywires(i).Z2 = element.Symbols(element.Wires(i).Z2.Tokid).Value
        Next i
        edge.Eh = GetMaxX(mywires) + elemin.EDiam
        edge.El = GetMinX(mywires) - elemin.EDiam
        edge.Ew = edge.Eh - edge.El
        GetEdges = edge
    End Function
	
	''' <summary>
	''' Returns element spacing as a multiple of the wavelength SoL/myfreq. Example: myenum 10 gives
	''' 0.04 - 0.23 + 0.485 + 0.0583 = 0.3533 wavelengths.
	''' </summary>
	Function getDL6WUspace(ByVal myenum As Integer, ByVal myfreq As Single) As Single
		'myenum is the dl6wu spacing multiplicator * 10
		'ie. 0 = use fixed space, else calc according to the dl6wu curve.
		Dim mylambda As Single
		mylambda = SoL / myfreq
		Select Case myenum
			Case 0
				getDL6WUspace = 0
			Case 1
				getDL6WUspace = 0.23 * mylambda
			Case 2
				getDL6WUspace = 0.08 * mylambda
			Case Else
				getDL6WUspace = (0.00004 * (myenum ^ 3) - 0.0023 * (myenum ^ 2) + 0.0485 * myenum + 0.0583) * mylambda
		End Select
	End Function
	
	''' <summary>
	''' Sets the model's BCF from the boom diameter in wavelengths, following boomopt. Example: at
	''' 0.01 wavelengths the default fit gives 11.9088*0.01 + 0.1686 ≈ 0.288, and option 1 gives
	''' 0.126 - 0.0115 ≈ 0.115.
	''' </summary>
	Sub updateBCF()
		'updated the boomcorrectionfactor (BCF) for the element
		'needed when loading elements and has nil effect if
		'BCF is loaded from file
		Dim mydipamp As Single
        With myarray(CurAElidx).AYagi
            mydipamp = .BOOMDIAM * .FREQ / SoL
			
            ' A zero boom diameter forces BCF to 0 whatever boomopt is set to.
            If .BOOMDIAM <> 0 Then
                Select Case myoptions.boomopt
                    Case 1
                        .BCF = 12.5975 * mydipamp - 114.5 * mydipamp * mydipamp
                    Case 2
                        .BCF = myoptions.CustBCF
                    Case Else
                        .BCF = 11.9088 * mydipamp + 0.1686
                End Select
            Else
                .BCF = 0
            End If
			
        End With

    End Sub

    Function Deg2Rad(ByVal Degsin As Double) As Double
        Deg2Rad = Degsin * Math.PI / 180
    End Function

    Function Rad2Deg(ByVal Radsin As Double) As Double
        Rad2Deg = Radsin * 180 / Math.PI
    End Function

    ''' <summary>
    ''' Odd inputs are returned unchanged and even ones are raised by 1, e.g. 10 becomes 11 and -2
    ''' becomes -1.
    ''' </summary>
    Function MakeOdd(ByVal numin As Integer) As Integer
        If numin Mod 2 <> 0 Then
            MakeOdd = numin
        Else
            MakeOdd = numin + 1
        End If
    End Function

    ''' <summary>
    ''' Converts a wire length into a segment count. The length is scaled by CurSpHW segments per
    ''' half wavelength at CurFreq, rounded by CInt, raised to at least 1 and made odd. Example: one
    ''' half wavelength with CurSpHW 10 gives 10, so the result is 11.
    ''' </summary>
    Function ASegs(ByVal inlen As Double) As Integer
        Dim halfwave As Double
        Dim segcount As Integer
        halfwave = SoL / (CurFreq * 2)
        segcount = CInt(inlen / halfwave * CurSpHW)
        If segcount < 1 Then segcount = 1
        ASegs = MakeOdd(segcount)
    End Function

    ''' <summary>
    ''' Joins the LitString of each token named by the card's fields, in field order, with two
    ''' spaces after each one including the last. A card with no fields gets an empty image.
    ''' </summary>
    Sub BuildCard(ByRef syms() As Token, ByRef cardin As Card)
        Dim cardline As String = ""
        For i As Integer = 0 To cardin.NumFields - 1
            cardline = cardline & syms(cardin.Fields(i).TokNum).LitString & "  "
        Next i
        cardin.CardImage = cardline
    End Sub

    ''' <summary>
    ''' Returns the index of the last entry before the first empty string. Example: {"a","b","","c"}
    ''' gives 1, an array with no empty entries gives its upper bound, and an empty first entry
    ''' gives -1.
    ''' </summary>
    Function PUBound(ByRef aryin() As String) As Integer
        Dim idx As Integer
        Dim upper As Integer
        upper = UBound(aryin, 1)
        Do While aryin(idx) <> ""
            idx = idx + 1
            If idx > upper Then Exit Do
        Loop
        PUBound = idx - 1
    End Function

    Function POpts(ByVal eltype As Integer) As Integer
        POpts = CurElemLibrary.ElementCell(eltype).NumOptParams
    End Function

    ''' <summary>
    ''' Pnum counts from 1, while the Param array is indexed from 0.
    ''' </summary>
    Function POptVal(ByVal eltype As Integer, ByVal Pnum As Integer) As Double
        POptVal = CurElemLibrary.ElementCell(eltype).Param(Pnum - 1).DefVal
    End Function

    Function DefLVal(ByVal eltype As Integer) As Double
        DefLVal = CurElemLibrary.ElementCell(eltype).ElementDet.DefVal
    End Function

End Module
