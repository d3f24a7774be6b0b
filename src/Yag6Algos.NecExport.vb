' Turns a Yagi design into NEC input decks, starts an external NEC engine, and loads program
' options and band-edge tables. exportnec writes numbers that have already been evaluated. It
' fills a variable table per element with AddVar, evaluates each element's symbol formulas with
' Eval, and prints the resulting GW, loss and control cards. myexport4nec2 instead writes SY
' symbol definitions and GW cards that refer to those symbols by name. Every routine here uses
' file number 1, so none of them can run while another has that unit open. runnec reads
' DIPNECIF.NEC from the startup folder, so a deck must already exist there under that name.
Imports System.Math
Partial Module Yag6Algos
    ''' <summary>
    ''' Writes a plain NEC deck: header comments, GW cards from each element's evaluated symbols,
    ''' GE, optional EK, loss cards (none for RunType 6, the lossless average gain), driven-element
    ''' control cards, then FR/RP chosen by RunType, and EN. An empty efile writes nothing.
    ''' </summary>
    Public Sub exportnec(ByVal efile As String, ByVal Yagin As Yagi, ByVal RunType As Integer, ByVal myf As FRange, ByVal myp As PRange)
        Dim outstr As String = ""
        Dim nl As Integer = NumLoads(Yagin)
        ' Holds the driven element's control cards. It is resized only when an element with Edrv =
        ' 1 is met, and the loop after GE writes whatever it holds.
        Dim cdrvout(0) As String
        ' Buffers loss cards so they can be written after GE. NumLoads sets the buffer size, and
        ' lastload counts the filled slots. With nl = 0 the bounds are (-1), which gives an empty
        ' array.
        Dim LoutData(nl - 1) As String 'exported output buffers
        Dim lastload As Integer = 0

        ' Both limits are checked before the file is opened, so a rejected design leaves no
        ' partial deck behind.
        If NumSegs() > maxseg Then
            MsgBox("Max Segments exceeded, Maximum allowed = " & maxseg.ToString, MsgBoxStyle.Critical)
            Return
        End If 'give up
        'check total loads
        If nl > 10000 Then
            MsgBox("Max Loads exceeded, Maximum allowed = " & (10000).ToString, MsgBoxStyle.Critical)
            Return
        End If 'give up
        'convert the yagi structure to NEC, the cards to a string then write the string
        If efile <> "" Then
            FileOpen(1, efile, OpenMode.Output)
            outstr = "CM " & Yagin.Title
            Printcr(1, outstr)
            outstr = "CM " & Yagin.LASTSAV
            Printcr(1, outstr)
            outstr = "CM " & Yagin.Source
            Printcr(1, outstr)
            outstr = "CE " & Yagin.Comments
            Printcr(1, outstr)

            'NOW SCAN THROUGH ELEMENTS BUILDING CARDS WITH VARIABLES FROM THE ELEMENT
            For n = 0 To Yagin.Noel - 1
                ' The variable tables are cleared and refilled for each element, so one element's
                ' formulas never see another element's values.
                With CurElemLibrary
                    Dim LocalElement As ElementDescription = .ElementCell(Yagin.Elem(n).EType)
                    ClearVar()
                    ClearSVar()
                    AddVar("LENGTH", Yagin.Elem(n).ELength)
                    AddVar("XCENT", Yagin.RefX)
                    AddVar("XOFFSET", Yagin.Elem(n).EPosn)
                    AddVar("YCENT", Yagin.RefY)
                    AddVar("ZCENT", Yagin.RefZ)
                    AddVar("DIAM", Yagin.Elem(n).EDiam)
                    AddVar("LAMBDA", SoL / Yagin.FREQ)
                    AddVar("ECOND", elementcond(Yagin.Elem(n).EMaterial))
                    AddVar("P1", Yagin.Elem(n).P1)
                    AddVar("P2", Yagin.Elem(n).P2)
                    AddVar("TAG", GetTag(CurAElidx, n, 0))
                    ' These are set before any of this element's symbols are evaluated below.
                    CurFreq = Yagin.FREQ 'set local freq for the element
                    CurSpHW = Yagin.Elem(n).ESegs 'maximum spline segments

                    ' Symbols are evaluated in index order. Integer symbols pass through CInt,
                    ' which rounds half to even, so 10.6 becomes 11 and 2.5 becomes 2, and are
                    ' printed with no decimals. Real symbols keep six decimals, so 0.0254 becomes
                    ' "0.025400" before C2D is applied.
                    For m = 0 To LocalElement.NumSymbols - 1
                        Select Case LocalElement.Symbols(m).TokType
                            Case TokenType.vsint
                                LocalElement.Symbols(m).Value = CInt(Eval(LocalElement.Symbols(m).FuncString))
                                LocalElement.Symbols(m).LitString = LocalElement.Symbols(m).Value.ToString("####0")
                            Case TokenType.vsreal
                                LocalElement.Symbols(m).Value = Eval(LocalElement.Symbols(m).FuncString)
                                LocalElement.Symbols(m).LitString = C2D(LocalElement.Symbols(m).Value.ToString("##0.000000"))
                        End Select
                    Next

                    ' Each wire becomes one GW card whose fields are the text of the symbols it
                    ' points to, in NEC order: tag, segment count, both end points and radius.
                    For m = 0 To LocalElement.NumWires - 1
                        outstr = "GW " & LocalElement.Symbols(LocalElement.Wires(m).tag.Tokid).LitString & "  "
                        outstr = outstr & LocalElement.Symbols(LocalElement.Wires(m).Segs.Tokid).LitString & "  "
                        outstr = outstr & LocalElement.Symbols(LocalElement.Wires(m).X1.Tokid).LitString & "  "
                        outstr = outstr & LocalElement.Symbols(LocalElement.Wires(m).Y1.Tokid).LitString & "  "
                        outstr = outstr & LocalElement.Symbols(LocalElement.Wires(m).Z1.Tokid).LitString & "  "
                        outstr = outstr & LocalElement.Symbols(LocalElement.Wires(m).X2.Tokid).LitString & "  "
                        outstr = outstr & LocalElement.Symbols(LocalElement.Wires(m).Y2.Tokid).LitString & "  "
                        outstr = outstr & LocalElement.Symbols(LocalElement.Wires(m).Z2.Tokid).LitString & "  "
                        outstr = outstr & LocalElement.Symbols(LocalElement.Wires(m).Rad.Tokid).LitString & "  "
                        Printcr(1, outstr)
                    Next

                    ' ReDim without Preserve replaces any earlier contents, so if several elements
                    ' had Edrv = 1, only the last one's control cards would be written.
                    If Yagin.Elem(n).Edrv = 1 Then
                        ReDim cdrvout(LocalElement.NumControlCards - 1) ' Only the Driven Element has a Control Card section
                        For m = 0 To LocalElement.NumControlCards - 1
                            BuildCard(LocalElement.Symbols, LocalElement.ControlCard(m))
                            cdrvout(m) = LocalElement.ControlCard(m).CardImage
                        Next
                    End If

                    ' An EMaterial of 0 gets no loss cards, and RunType 6 drops loss cards for
                    ' every element.
                    If Yagin.Elem(n).EMaterial <> 0 And RunType <> 6 Then
                        For m = 0 To LocalElement.NumLossCards - 1
                            BuildCard(LocalElement.Symbols, LocalElement.LossCard(m))
                            LoutData(lastload) = LocalElement.LossCard(m).CardImage
                            lastload += 1
                        Next
                    End If
                End With
            Next

            ' GE closes the geometry section. Loads, excitation and the run cards must follow it,
            ' which is why the loss and control cards were buffered rather than printed inside the
            ' element loop.
            outstr = "GE 0 "
            Printcr(1, outstr)

            ' EK is added only when the option is on, SegLenWarn reports true and NecType is below
            ' 4.
            If MyOptions.EKCheck And SegLenWarn(Yagin) And (MyOptions.NecType < 4) Then
                outstr = "EK "
                Printcr(1, outstr)
            End If

            ' All buffered loss cards are written before the driven element's control cards.
            For k As Integer = 0 To lastload - 1
                Printcr(1, LoutData(k))
            Next

            For k = 0 To UBound(cdrvout)
                Printcr(1, cdrvout(k))
            Next

            ' Frequency and radiation pattern cards, select the correct card
            Select Case RunType
                ' Gives a single frequency and an RP card at theta 90 with 2 phi points starting
                ' at 0 in 180-degree steps, which samples only the front and back directions.
                Case 0
                    outstr = "FR 0 1 0 0  " & C2D(Format(Yagin.FREQ, "0000.000")) & " 1 "
                    Printcr(1, outstr)
                    outstr = "RP 0 1 2 1000 90 0 1 180"
                    Printcr(1, outstr)
                Case 1
                    ' This sweeps NSteps + 1 frequencies from FFROM in SSize steps, so NSteps = 10
                    ' gives 11 frequencies. The step is converted without a format string here,
                    ' unlike in case 3.
                    outstr = "FR 0 " & (myf.NSteps + 1).ToString & " 0 0  " & C2D(myf.FFROM.ToString("0000.000")) & "  " & C2D(myf.SSize.ToString)
                    Printcr(1, outstr)
                    outstr = "RP 0 1 2 1000 90 0 1 180"
                    Printcr(1, outstr)
                Case 2
                    outstr = "FR 0 1 0 0  " & C2D(Format(Yagin.FREQ, "0000.000")) & " 1 "
                    Printcr(1, outstr)
                    ' Writes two cuts at one frequency. The first is an azimuth cut at theta 90
                    ' with NSteps + 1 phi points spaced SSize apart. The second is an elevation
                    ' cut with NSteps + 1 theta points. For example, NSteps = 360 with SSize = 1
                    ' gives 361 points per cut.
                    outstr = "RP 0 1 " & (myp.NSteps + 1).ToString & " 1000 90 0 1 " & C2D(myp.SSize.ToString("000.000"))
                    Printcr(1, outstr)
                    outstr = "RP 0 " & (myp.NSteps + 1).ToString & " 1 1000 90 0 " & C2D(myp.SSize.ToString("000.000")) & " 1"
                    Printcr(1, outstr)
                Case 3 'full frequency and full pattern
                    outstr = "FR 0 " & (myf.NSteps + 1).ToString & " 0 0  " & C2D(myf.FFROM.ToString("0000.000")) & "  " & C2D(myf.SSize.ToString("000.000"))
                    Printcr(1, outstr)
                    outstr = "RP 0 " & (myp.NSteps + 1).ToString & " 1 1000 90 0 " & C2D(myp.SSize.ToString("000.000")) & "  1 "
                    Printcr(1, outstr)
                ' Uses a full sphere at 1-degree steps: 181 theta by 361 phi points. The trailing
                ' 1 in 1001 asks NEC to also compute the average gain over that grid.
                Case 4, 6 '10 step grid gain
                    outstr = "FR 0 1 0 0  " & C2D(Format(Yagin.FREQ, "0000.000")) & " 1 "
                    Printcr(1, outstr)
                    outstr = "RP 0 181 361 1001 0 0 1 1"
                    Printcr(1, outstr)
                Case 5 '10 step sweep
                    outstr = "FR 0 1 0 0  " & C2D(Format(Yagin.FREQ, "0000.000")) & " 1 "
                    Printcr(1, outstr)
                    ' SSize picks the grid step in degrees. Point counts are 180/step + 1 for
                    ' theta and 360/step + 1 for phi, so a step of 3 gives 61 by 121. Any value
                    ' other than 1 to 4, including fractions, falls back to the 1-degree grid.
                    Select Case myp.SSize
                        Case 1
                            outstr = "RP 0 181 361 1001 0 0 1 1"
                        Case 2
                            outstr = "RP 0 91 181 1001 0 0 2 2"
                        Case 3
                            outstr = "RP 0 61 121 1001 0 0 3 3"
                        Case 4
                            outstr = "RP 0 46 91 1001 0 0 4 4"
                        Case Else
                            outstr = "RP 0 181 361 1001 0 0 1 1"
                    End Select
                    Printcr(1, outstr)
                Case Else
                    ' An unknown RunType writes the same cards as RunType 0.
                    outstr = "FR 0 1 0 0  " & C2D(Format(Yagin.FREQ, "0000.000")) & " 1 "
                    Printcr(1, outstr)
                    outstr = "RP 0 1 2 1000 90 0 1 180"
                    Printcr(1, outstr)
            End Select

            outstr = "EN "
            Printcr(1, outstr)

            FileClose(1)
        End If
    End Sub
    ''' <summary>
    ''' Writes a symbolic deck. SY lines define the boom reference, each element's length, offset
    ''' and parameters, and a function for every wire end coordinate. GW cards then name those
    ''' functions instead of numbers, so the deck can be edited by changing symbols.
    ''' </summary>
    Public Sub myexport4nec2(ByVal efile As String, ByVal Yagin As Yagi)
        Dim outstr As String = ""
        Dim elelabel(Yagin.Noel - 1) As String
        Dim scratch As String
        ' drvel is the driven element's index. The labels below are numbered relative to it.
        Dim drvel As Integer = finddrv(Yagin)
        Dim wout(3) As String
        Dim drvwire As Integer = 1
        Dim EleID As Integer
        Dim X1s, Y1s, Z1s, X2s, Y2s, Z2s As String

        If NumSegs() > maxseg Then
            MsgBox("Max Segments exceeded, Maximum allowed = " & maxseg.ToString, MsgBoxStyle.Critical)
            Return
        End If 'give up
        'check total loads
        If NumLoads(Yagin) > 10000 Then
            MsgBox("Max Loads exceeded, Maximum allowed = " & (10000).ToString, MsgBoxStyle.Critical)
            Return
        End If 'give up
        'convert the yagi structure to NEC, the cards to a string then write the string
        If efile <> "" Then
            FileOpen(1, efile, OpenMode.Output)
            outstr = "CM Exported from YagiCAD title " & Yagin.Title
            Printcr(1, outstr)
            outstr = "CM YagiCAD last saved " & Yagin.LASTSAV
            Printcr(1, outstr)
            outstr = "CM Original Source  " & Yagin.Source
            Printcr(1, outstr)
            outstr = "CM All Dimensions in Metres  "
            Printcr(1, outstr)
            outstr = "CE " & Yagin.Comments
            Printcr(1, outstr)

            outstr = "SY XCENT = " & Yagin.RefX.ToString("###0.00") & vbTab & "'Yagi Boom  (X Reference)"
            Printcr(1, outstr)
            outstr = "SY YCENT = " & Yagin.RefY.ToString("###0.00") & vbTab & "'Yagi Boom  (Y Reference)"
            Printcr(1, outstr)
            outstr = "SY ZCENT = " & Yagin.RefZ.ToString("###0.00") & vbTab & "'Yagi Boom Height above ground (Z Reference)"
            Printcr(1, outstr)
            With CurElemLibrary
                For n = 0 To Yagin.Noel - 1
                    Dim LocalElement As ElementDescription = .ElementCell(Yagin.Elem(n).EType)
                    Dim tempelem As Integer = n - drvel
                    ' With drvel = 2, elements 0 to 3 are labelled R01, R02, DRV and D01.
                    ' Reflector-side labels count from the first element, and director labels
                    ' count from the driven element.
                    If tempelem < 0 Then
                        elelabel(n) = "R" & Format(n + 1, "00")
                    ElseIf tempelem = 0 Then
                        elelabel(n) = "DRV"
                    ElseIf tempelem > 0 Then
                        elelabel(n) = "D" & Format(n - drvel, "00")
                    End If
                    scratch = S2S10P(Yagin.Elem(n).ELength)
                    outstr = "SY " & elelabel(n) & "LENGTH = " & scratch & vbTab & "' Element Length"
                    Printcr(1, outstr)

                    scratch = S2S10P(Yagin.Elem(n).EPosn)
                    outstr = "SY " & elelabel(n) & "XOFFSET = " & scratch & vbTab & "' Spacing from Boom Start"
                    Printcr(1, outstr)
                    With LocalElement
                        ' SY lines are written only when the element has 1 or 2 optional
                        ' parameters. Any other count writes none, even though the functions may
                        ' mention P1 or P2.
                        Select Case .NumOptParams
                            Case 1
                                scratch = S2S10P(Yagin.Elem(n).P1)
                                outstr = "SY " & elelabel(n) & "P1 = " & scratch & vbTab & "' " & .Param(0).Name
                                Printcr(1, outstr)
                            Case 2
                                scratch = S2S10P(Yagin.Elem(n).P1)
                                outstr = "SY " & elelabel(n) & "P1 = " & scratch & vbTab & "' " & .Param(0).Name
                                Printcr(1, outstr)
                                scratch = S2S10P(Yagin.Elem(n).P2)
                                outstr = "SY " & elelabel(n) & "P2 = " & scratch & vbTab & "' " & .Param(1).Name
                                Printcr(1, outstr)
                        End Select
                        ' Flags the symbols used as wire end coordinates. Only those get SY
                        ' function lines; tag, segment and radius symbols are not flagged.
                        Dim wire10(.NumSymbols - 1) As Boolean

                        For k = 0 To .NumSymbols - 1 ' clear check array
                            wire10(k) = False
                        Next

                        For k = 0 To .NumWires - 1 ' check which points are used in wire construction
                            wire10(.Wires(k).X1.Tokid) = True
                            wire10(.Wires(k).Y1.Tokid) = True
                            wire10(.Wires(k).Z1.Tokid) = True
                            wire10(.Wires(k).X2.Tokid) = True
                            wire10(.Wires(k).Y2.Tokid) = True
                            wire10(.Wires(k).Z2.Tokid) = True
                        Next

                        For k = 0 To .NumSymbols - 1 ' Scan for functions
                            If wire10(k) Then
                                scratch = .Symbols(k).FuncString
                                ' These are plain text replacements, so every occurrence is
                                ' prefixed. For the driven element, "XOFFSET+P1" becomes
                                ' "DRVXOFFSET+DRVP1". The global XCENT, YCENT and ZCENT names are
                                ' left as written.
                                scratch = scratch.Replace("LENGTH", elelabel(n) & "LENGTH")
                                scratch = scratch.Replace("XOFFSET", elelabel(n) & "XOFFSET")
                                scratch = scratch.Replace("P1", elelabel(n) & "P1")
                                scratch = scratch.Replace("P2", elelabel(n) & "P2")
                                ' The name is the label, then F, then the two-digit symbol index,
                                ' such as R01F03. The GW loop below rebuilds the same name from
                                ' each wire's Tokid.
                                outstr = "SY " & elelabel(n) & "F" & k.ToString("00") & " = " & scratch & vbTab & "' Element point Function"
                                Printcr(1, outstr)
                            End If
                        Next
                    End With
                Next
            End With
            ' The wire list spans all elements. Each wire's tag is mapped back to its element with
            ' GetAntID, so each coordinate name gets that element's label prefix. The names
            ' resolve only if each Tokid indexes the same symbol list the SY loop walked for that
            ' element.
            Dim wma As WireArray = CreateWireArray(Yagin)
            drvwire = wma.Driven
            ' This stays "10" unless some wire index equals wma.Driven. It holds the driven wire's
            ' tag, not a segment number.
            Dim feedseg As String = "10"
            For k = 0 To wma.NumWires - 1
                EleID = GetAntID(CInt(wma.Wires(k).tag.Value)).EleID
                X1s = elelabel(EleID) & "F" & C2D(wma.Wires(k).X1.Tokid.ToString("00"))
                Y1s = elelabel(EleID) & "F" & C2D(wma.Wires(k).Y1.Tokid.ToString("00"))
                Z1s = elelabel(EleID) & "F" & C2D(wma.Wires(k).Z1.Tokid.ToString("00"))
                X2s = elelabel(EleID) & "F" & C2D(wma.Wires(k).X2.Tokid.ToString("00"))
                Y2s = elelabel(EleID) & "F" & C2D(wma.Wires(k).Y2.Tokid.ToString("00"))
                Z2s = elelabel(EleID) & "F" & C2D(wma.Wires(k).Z2.Tokid.ToString("00"))
                wout(0) = X1s & vbTab & Y1s & vbTab & Z1s
                wout(1) = X2s & vbTab & Y2s & vbTab & Z2s

                ' Fields are tab-separated. The tag is padded to four digits and the segment count
                ' is formatted with a leading space. The six coordinates are symbol names and the
                ' radius goes through S2S10R.
                outstr = "GW" & vbTab & wma.Wires(k).tag.Value.ToString("0000") & vbTab & wma.Wires(k).Segs.Value.ToString(" 0000") & vbTab & wout(0) & vbTab & wout(1) & vbTab & S2S10R(CSng(wma.Wires(k).Rad.Value))
                Printcr(1, outstr)
                If k = drvwire Then feedseg = wma.Wires(k).tag.Value.ToString("0000")
            Next
            outstr = "GE 0 "
            Printcr(1, outstr)

            ' Unlike exportnec, NecType is not checked here.
            If MyOptions.EKCheck And SegLenWarn(Yagin) Then
                outstr = "EK "
                Printcr(1, outstr)
            End If
            ' The EX card puts the source on the driven wire's tag. The segment field is the text
            ' 50% rather than a segment number.
            outstr = "EX" & vbTab & "0" & vbTab & feedseg & vbTab & "50%" & vbTab & "0" & vbTab & "1" & vbTab & "0"
            Printcr(1, outstr)
            outstr = "FR 0 1 0 0  " & C2D(Format(Yagin.FREQ, "0000.000")) & " 1 "
            Printcr(1, outstr)
            ' The phi start here is 90 rather than 0, so the two points sampled are at 90 and 270
            ' degrees.
            outstr = "RP 0 1 2 1000 90 90 1 180"
            Printcr(1, outstr)

            outstr = "EN "
            Printcr(1, outstr)

            FileClose(1)
        End If
    End Sub
    ''' <summary>
    ''' Returns 0 on success, 1 if the run timed out and was killed, 99 if the program file is
    ''' missing, and the exception's HResult if starting or waiting on the program throws.
    ''' </summary>
    Public Function runnec() As Integer
        Dim rv As Integer = 0
        Dim newProc As New Process
        Dim myprogram As String
        'build the call string for the external program
        With MyOptions
            ' NecType chooses which engine in the startup folder to run. Any value outside 0 to 4
            ' falls back to the choice for 0.
            Select Case .NecType
                Case 0
                    myprogram = IO.Path.Combine(Application.StartupPath, "nec2++.exe")
                Case 1
                    myprogram = IO.Path.Combine(Application.StartupPath, "NEC42W64CL.EXE")
                Case 2
                    myprogram = IO.Path.Combine(Application.StartupPath, "MiniNEC3W64CL.EXE")
                Case 3
                    myprogram = IO.Path.Combine(Application.StartupPath, "necrun.cmd")
                Case 4
                    myprogram = IO.Path.Combine(Application.StartupPath, "NEC5CL_x13.EXE")
                Case Else
                    myprogram = IO.Path.Combine(Application.StartupPath, "nec2++.exe")
            End Select
        End With

        If IO.File.Exists(myprogram) = False Then
            MsgBox("Can't find required file: " & myprogram, vbCritical)
            Return (99)
        End If

        ' The previous output file is deleted first so a run that writes nothing cannot leave
        ' stale results to be read. The error from a missing file is ignored.
        Try
            Kill(IO.Path.Combine(Application.StartupPath, "DIPNECOF.TXT"))
        Catch ex As Exception

        End Try

        newProc.StartInfo.FileName = myprogram
        With MyOptions
            ' NecType 3 runs a command script with no arguments. The other engines get the deck
            ' and output file names, which are relative to the working directory set below.
            Select Case .NecType
                Case 0
                    newProc.StartInfo.Arguments = " -iDIPNECIF.NEC -oDIPNECOF.TXT"
                Case 1, 2
                    newProc.StartInfo.Arguments = " DIPNECIF.NEC DIPNECOF.TXT"
                Case 3
                    newProc.StartInfo.Arguments = ""
                Case 4
                    newProc.StartInfo.Arguments = " DIPNECIF.NEC DIPNECOF.TXT"
            End Select
        End With

        newProc.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        newProc.StartInfo.CreateNoWindow = True
        ' Both DIPNECIF.NEC and DIPNECOF.TXT are resolved against this folder.
        newProc.StartInfo.WorkingDirectory = Application.StartupPath

        Try
            newProc.Start()

            ' The timeout is in milliseconds, so the default NecTOOpt of 100000 allows 100
            ' seconds.
            newProc.WaitForExit(MyOptions.NecTOOpt)
            If newProc.HasExited = False Then
                ' A run still going at the timeout is killed and reported as 1, and its output
                ' file may be incomplete.
                newProc.Kill()
                rv = 1
            End If
            newProc.Close()

        Catch e As Exception
            MessageBox.Show("Exception : " & e.Message)
            rv = e.HResult

        End Try

        Return (rv)
    End Function
    Public Function GetSaveToFile(ByVal mydefext As String, ByVal mytitle As String) As String
        Dim outstr As String
        outstr = ""
        Dim mysave As New SaveFileDialog

        mysave.InitialDirectory = CurDir()
        mysave.AddExtension = True
        ' Keeps only the text after the last dot, so "*.nec" becomes "nec". With no dot,
        ' LastIndexOf gives -1 and the whole string is used.
        mysave.DefaultExt = mydefext.Substring(mydefext.LastIndexOf(".") + 1)
        mysave.Title = mytitle
        mysave.ValidateNames = True
        mysave.FileName = ""
        mysave.Filter = "All File Types(*.*)|*.*"
        mysave.OverwritePrompt = True

        ' A cancelled dialog returns an empty string, which the export routines treat as "write
        ' nothing".
        If mysave.ShowDialog() = DialogResult.OK Then outstr = mysave.FileName
        Return outstr
    End Function
    Public Sub OptLoad()
        Dim scratch As String = ""
        With MyOptions
            Try
                ' Values are read positionally, so this order must match the order the options
                ' file was written in. The first value is read into scratch and discarded.
                FileOpen(1, IO.Path.Combine(Application.StartupPath, "yagicad6.opt"), OpenMode.Input)
                Input(1, scratch)
                Input(1, .boomopt)
                Input(1, .ScaleOpt)
                Input(1, .gainopt)
                Input(1, .Dims)
                Input(1, .nosweep)
                Input(1, .nooverall)
                Input(1, .nopattern)
                Input(1, .AutoQD)
                Input(1, .EKCheck)
                Input(1, .NecTOOpt)
                Input(1, .DefESegsOpt)
                Input(1, .NecType)
                Input(1, .GraphStyleOpt)
                Input(1, .Graph3dB)
                Input(1, .SLFloor)
                SInput(1, .CustBCF)
                FileClose(1)
            Catch ex As Exception 'set default
                .boomopt = 0
                .ScaleOpt = 0
                .gainopt = 0
                .Dims = 0
                .nosweep = 50
                .nooverall = 50
                .nopattern = 240
                .AutoQD = True
                .EKCheck = True
                .NecTOOpt = 100000
                .DefESegsOpt = 21
                .NecType = 0
                .GraphStyleOpt = 0
                .Graph3dB = True
                .SLFloor = 60.0
                .CustBCF = 0.5
                ' This closes unit 1 if the failed read had left it open.
                FileClose(1)
            End Try
        End With
    End Sub
    Public Sub BandLoad()
        'MULTIBAND CHARTING OF DIPOLES USES A DATABASE. 
        Try 'next try to load it
            FileOpen(1, IO.Path.Combine(Application.StartupPath, "banddata.txt"), OpenMode.Input)
            Dim bandcount As Integer = 0
            ' Each row is read as a lower and an upper edge, and the second dimension grows by one
            ' per row. An empty file skips the loop and leaves bandedges as it was.
            Do Until EOF(1)
                bandcount += 1
                ReDim Preserve bandedges(1, bandcount - 1)
                Input(1, bandedges(0, bandcount - 1))
                Input(1, bandedges(1, bandcount - 1))
            Loop
            FileClose(1)
        Catch ex As Exception ' if there is no database or its corrupt initialise band from first principles
            FileClose(1)
            ReDim bandedges(1, 18)
            bandedges(0, 0) = 144.0
            bandedges(1, 0) = 148.0
            bandedges(0, 1) = 430.0
            bandedges(1, 1) = 440.0
            bandedges(0, 2) = 420.0
            bandedges(1, 2) = 450.0
            bandedges(0, 3) = 50.0
            bandedges(1, 3) = 54.0
            bandedges(0, 4) = 1.8
            bandedges(1, 4) = 1.875
            bandedges(0, 5) = 3.5
            bandedges(1, 5) = 3.8
            bandedges(0, 6) = 7.0
            bandedges(1, 6) = 7.3
            bandedges(0, 7) = 10.1
            bandedges(1, 7) = 10.15
            bandedges(0, 8) = 14.0
            bandedges(1, 8) = 14.35
            bandedges(0, 9) = 18.068
            bandedges(1, 9) = 18.168
            bandedges(0, 10) = 21.0
            bandedges(1, 10) = 21.45
            bandedges(0, 11) = 24.89
            bandedges(1, 11) = 24.99
            bandedges(0, 12) = 28.0
            bandedges(1, 12) = 29.7
            bandedges(0, 13) = 1240.0
            bandedges(1, 13) = 1300.0
            bandedges(0, 14) = 2300.0
            bandedges(1, 14) = 2302.0
            bandedges(0, 15) = 2400.0
            bandedges(1, 15) = 2450.0
            bandedges(0, 16) = 3300.0
            bandedges(1, 16) = 3600.0
            bandedges(0, 17) = 5650.0
            bandedges(1, 17) = 5850.0
            bandedges(0, 18) = 10000.0
            bandedges(1, 18) = 10500.0
        End Try
    End Sub
End Module
