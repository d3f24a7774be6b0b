' Reads and writes one Yagi design as a line-oriented text file, and supplies helpers for element
' editing, number formatting and counts. LoadFile fills MyArray(CurAElidx).AYagi field by field in
' the same order SaveFile writes it, and gives defaults to fields that older formats lack. Numbers
' are kept in the file with "." and are converted to and from the locale separator held in
' mydecimal by C2D and D2C. initializeme must run first, because it allocates the element array
' and loads the element library that sets ETypeMax and ETypeTypes. LoadFile, SaveFile and SInput
' all use file number 1, so only one of them can have a file open at a time.
Imports YagiCAD.Yag6Algos
Imports YagiCAD.Globals

Partial Module Yag6Algos

#Region "-- Load Save Code "
    ''' <summary>
    ''' Reads the header, picks a format version, then reads every field in SaveFile's order. Any
    ''' exception after the file opens shows a message and closes the file, and the Yagi may already
    ''' be partly overwritten.
    ''' </summary>
    Public Sub LoadFile(ByVal myfilename As String)
        'Declare all variables
        Dim rline As String = ""
        Dim rlinex As String = ""
        Dim parseline() As String
        Dim Filever As Integer = 0
        ' Index of the driven element. It is used after the element lines to copy that element's
        ' diameter into SEFDIAM.
        Dim MyDrvElem As Integer = 0
        ' opening 1st Yagi
        If myfilename = "" Then Exit Sub


        Try
            ' File number 1 is fixed here and is also what SInput reads from.
            FileOpen(1, myfilename, OpenMode.Input)

            rline = LineInput(1)
        Catch e As Exception
            MsgBox("Problem with file " & e.Message, 0 + 16)
            Exit Sub
        End Try

        'imeediately see if it is right file
        If rline.Length < 16 OrElse rline.Substring(0, 8) <> "MELRATRA" Then
            MsgBox("Not a YAGICAD file try again. ", 0 + 16)
            FileClose(1)
            Exit Sub

        End If

        'Now we test for file version 
        Dim myversion As String = rline.Substring(17, 1)
        Select Case myversion
            Case "5"
                Filever = 5
            Case "6"
                Filever = 6
            Case Else
                Filever = 1
        End Select

        Try
        ' Data always loads into the current slot. Reference offsets and the segment total are
        ' reset before the fields are read.
        With MyArray(CurAElidx).AYagi
            .RefX = 0.0#
            .RefY = 0.0#
            .RefZ = 0.0#
            .TotNumSegs = 0
            .MYFILENAME = myfilename
            .Title = LineInput(1)
            .LASTSAV = LineInput(1)
            .Source = LineInput(1)
            .Comments = LineInput(1)
            ' SInput reads a whole line and turns "." into the locale separator before CSng, so
            ' files parse the same way in any locale.
            SInput(1, .GAINDB)
            SInput(1, .FBRDB)
            SInput(1, .REALZ)
            SInput(1, .IMAGZ)
            ' Noel sets how many element lines follow. Elem has Maxels+1 slots from initializeme,
            ' so a larger count raises and ends in the Catch.
            Input(1, .Noel)

            ' Older formats give only length, position and diameter per element. The other fields
            ' get defaults, and element 1 is marked driven when there is more than one element,
            ' otherwise element 0.
            If Filever <> 6 Then
                'THEN OLD VERSION < 6
                If .Noel > 1 Then
                    MyDrvElem = 1
                Else
                    MyDrvElem = 0
                End If

                For i = 0 To .Noel - 1
                    rlinex = LineInput(1)
                    parseline = parsestring(rlinex)

                    ' A new AElement is made on each pass, so each slot is replaced whole rather
                    ' than keeping stale fields.
                    Dim tempAE As New AElement

                    tempAE.ELength = D2C(parseline(0))
                    tempAE.EPosn = D2C(parseline(1))
                    tempAE.EDiam = D2C(parseline(2))
                    tempAE.EMaterial = 0
                    tempAE.EType = 0
                    tempAE.ESegs = MyOptions.DefESegsOpt
                    tempAE.Edrv = 0
                    tempAE.P1 = 0.0
                    tempAE.P2 = 0.0
                    .Elem(i) = tempAE
                Next
                'Sets according to version Old style just sets first element as driven
                .Elem(MyDrvElem).Edrv = 1

            Else
                ' A version 6 element line holds nine space-separated fields: length, position,
                ' diameter, material, type, segments, driven flag, P1 and P2.
                For i = 0 To .Noel - 1
                    Input(1, rlinex)
                    parseline = parsestring(rlinex)
                    .Elem(i).ELength = D2C(parseline(0))
                    .Elem(i).EPosn = D2C(parseline(1))
                    .Elem(i).EDiam = D2C(parseline(2))

                    .Elem(i).EMaterial = CInt(parseline(3))
                    .Elem(i).EType = CInt(parseline(4))
                    .Elem(i).ESegs = CInt(parseline(5))
                    .Elem(i).Edrv = CInt(parseline(6))
                    .Elem(i).P1 = D2C(parseline(7))
                    .Elem(i).P2 = D2C(parseline(8))
                    ' If more than one element is flagged driven, the last one flagged wins.
                    If .Elem(i).Edrv = 1 Then MyDrvElem = i
                    ' A type index beyond the loaded element library falls back to type 0, and its
                    ' parameters are cleared.
                    If .Elem(i).EType >= ETypeMax Then
                        .Elem(i).EType = 0 : .Elem(i).P1 = 0 : .Elem(i).P2 = 0
                    End If
                    ' Type 3 is remapped by its P2 value: 0 or 2 stay type 3, 3 becomes type 6, 4
                    ' becomes type 7, and anything else becomes type 0. P2 is cleared in every
                    ' case. For example, type 3 with P2 = 4 loads as type 7 with P2 = 0.
                    If .Elem(i).EType = 3 Then
                        Select Case .Elem(i).P2
                            Case 2, 0
                                .Elem(i).EType = 3
                                .Elem(i).P2 = 0.0
                            Case 3
                                .Elem(i).EType = 6
                                .Elem(i).P2 = 0.0
                            Case 4
                                .Elem(i).EType = 7
                                .Elem(i).P2 = 0.0
                            Case Else
                                .Elem(i).EType = 0 : .Elem(i).P1 = 0 : .Elem(i).P2 = 0
                        End Select
                    End If
                Next
            End If

            ' The overload with no arguments rebuilds the current wire array from this Yagi, so
            ' all elements must be filled in first.
            .TotNumSegs = NumSegs()

            ' Version 5 and 6 files overwrite this value again when SEFDIAM is read below.
            .SEFDIAM = .Elem(MyDrvElem).EDiam

            SInput(1, .FREQ)

            ' Only versions 5 and 6 carry efficiency, matching, boom and impedance fields after
            ' FREQ.
            If Filever = 5 Or Filever = 6 Then
                SInput(1, .EFF)

                Input(1, .MATCHT)
                SInput(1, .MLENGTH)
                SInput(1, .MSPACE)
                SInput(1, .MDIAM)
                SInput(1, .MCAP)
                SInput(1, .MCAP2)
                SInput(1, .BOOMDIAM)
                SInput(1, .BCF)

                ' A boom diameter with no positive correction factor is dropped, so boom diameter
                ' and BCF are always either both set or both zero.
                If .BOOMDIAM > 0.0 And .BCF <= 0.0 Then
                    .BOOMDIAM = 0.0 : .BCF = 0.0
                End If

                'set custom BCF to file load value
                MyOptions.CustBCF = .BCF

                SInput(1, .ZREQ)
                SInput(1, .SEFDIAM)
                SInput(1, .ZO)
                SInput(1, .AP12)
            Else
                'Version 1<4 sets defaults
                .EFF = 100.0
                .MATCHT = "DIRECT"
                .MLENGTH = 0.0
                .MSPACE = 0.0
                .MDIAM = 0.0
                .MCAP = 0.0
                .MCAP2 = 0.0
                .BOOMDIAM = 0.0
                .BCF = 0.0
                .ZREQ = 50.0
                .ZO = 0.0
                .AP12 = 0.0
            End If

            ' Only version 6 stores LastEltype.
            If Filever = 6 Then
                Input(1, .LastEltype)
            Else
                .LastEltype = ""
            End If

            ' ReDim to 0 gives one slot, so Details always keeps one spare slot past NumDetails.
            ' For example, two detail lines give NumDetails = 2 and three slots.
            .NumDetails = 0
            ReDim .Details(.NumDetails)
            Dim StrOp As String
            Do While Not EOF(1)
                StrOp = LineInput(1)

                ' The end marker is skipped but reading goes on to the real end of file, so any
                ' lines after the marker are kept as details too.
                If StrOp <> "*****EOF*****" Then
                    .NumDetails = .NumDetails + 1
                    ReDim Preserve .Details(.NumDetails)

                    .Details(.NumDetails - 1) = StrOp
                End If
            Loop

            FileClose(1)
        End With
        Catch e As Exception
            MsgBox("Problem with file " & e.Message, 0 + 16)
            FileClose(1)
        End Try
    End Sub
    ''' <summary>
    ''' Writes a version 6 header and then each field in the order LoadFile reads it, so a saved
    ''' file reloads through the version 6 path. LASTSAV is set to today's short date before it is
    ''' written.
    ''' </summary>
    Public Sub SaveFile(ByVal myfname As String)
        FileOpen(1, myfname, OpenMode.Output)
        Dim myline As String
        With MyArray(CurAElidx).AYagi
            .LASTSAV = Now.ToString("d")
            Printcr(1, "MELRATRA YAGICAD 6.0 FILE")
            Printcr(1, .Title)
            Printcr(1, .LASTSAV)
            Printcr(1, .Source)
            Printcr(1, .Comments)
            ' C2D turns the locale separator back into ".". For example, with mydecimal = "," a
            ' gain of 7,5 is written as 7.5.
            Printcr(1, C2D(.GAINDB.ToString))
            Printcr(1, C2D(.FBRDB.ToString))
            Printcr(1, C2D(.REALZ.ToString))
            Printcr(1, C2D(.IMAGZ.ToString))
            Printcr(1, .Noel.ToString)
            For ctr = 0 To .Noel - 1
                ' Fields are joined with runs of spaces, which parsestring splits on when the file
                ' is loaded.
                myline = C2D(.Elem(ctr).ELength.ToString) & "      " & C2D(.Elem(ctr).EPosn.ToString) & "      " &
                    C2D(.Elem(ctr).EDiam.ToString) & "      " &
                    .Elem(ctr).EMaterial.ToString & "      " & .Elem(ctr).EType.ToString & "      " & .Elem(ctr).ESegs.ToString & "      " & .Elem(ctr).Edrv.ToString & "      " & C2D(.Elem(ctr).P1.ToString) & "      " & C2D(.Elem(ctr).P2.ToString)
                Printcr(1, myline)
            Next
            Printcr(1, C2D(.FREQ.ToString))
            Printcr(1, C2D(.EFF.ToString))
            Printcr(1, .MATCHT)
            Printcr(1, C2D(.MLENGTH.ToString))
            Printcr(1, C2D(.MSPACE.ToString))
            Printcr(1, C2D(.MDIAM.ToString))
            Printcr(1, C2D(.MCAP.ToString))
            Printcr(1, C2D(.MCAP2.ToString))
            Printcr(1, C2D(.BOOMDIAM.ToString))
            Printcr(1, C2D(.BCF.ToString))
            Printcr(1, C2D(.ZREQ.ToString))
            Printcr(1, C2D(.SEFDIAM.ToString))
            Printcr(1, C2D(.ZO.ToString))
            Printcr(1, C2D(.AP12.ToString))
            Printcr(1, .LastEltype)
            ' Only the filled detail lines are written, not the spare slot. The end marker goes
            ' last.
            For i = 0 To .NumDetails - 1
                Printcr(1, .Details(i))
            Next
            Printcr(1, "*****EOF*****")
        End With
        FileClose(1)
    End Sub
#End Region

#Region "  Misc  Code"
    ''' <summary>
    ''' Splits a line into tokens with a two-state scan. While onstate is True it skips spaces, and
    ''' the first non-space character starts a token. While it is False it collects characters until
    ''' a space or the end of the string. The result always has 16 slots, and slots with no token
    ''' stay Nothing. An empty string yields no tokens.
    ''' </summary>
    Function parsestring(ByRef instring As String) As String()
        Dim mycount As Integer
        Dim myendpos As Integer
        Dim onstate As Boolean = True
        Dim strstart As Integer = 0
        Dim strend As Integer = 0
        Dim ctr As Integer = 0
        Dim parseline(15) As String
        Dim hasnumpast As Boolean = False

        myendpos = Len(instring)
        For mycount = 0 To myendpos Step 1
            If onstate Then
                If mycount <> myendpos Then
                    If instring.Substring(mycount, 1) = " " Then
                        'block it onstate remains true
                    Else
                        strstart = mycount
                        onstate = Not onstate
                    End If
                End If
            Else
                If mycount = myendpos Then
                    strend = myendpos - strstart
                    parseline(ctr) = instring.Substring(strstart, strend)
                Else
                    Select Case instring.Substring(mycount, 1)
                        Case " "
                            onstate = Not onstate
                            hasnumpast = False
                            strend = mycount - strstart
                            parseline(ctr) = instring.Substring(strstart, strend)
                            ctr = ctr + 1
                        ' Splits numbers that were written with no gap between them. If a digit
                        ' has been seen in the current token and the character four places after
                        ' an "E" is "-", the token ends just before that "-". For example,
                        ' "1.5E+03-2.0" yields "1.5E+03" and "-2.0".
                        Case "E"
                            'where label is 123456E-03
                            'block the - it
                            If hasnumpast = True Then
                                If (myendpos - mycount) > 4 Then
                                    If instring.Substring(mycount + 4, 1) = "-" Then
                                        onstate = Not onstate
                                        hasnumpast = False
                                        strend = mycount + 4 - strstart
                                        ' This is set to three places past the "E" so that the
                                        ' loop step lands on the "-". That "-" then starts the
                                        ' next token.
                                        mycount = mycount + 3
                                        parseline(ctr) = instring.Substring(strstart, strend)
                                        ctr = ctr + 1
                                    End If
                                End If
                            End If
                        Case Else
                            If IsNumeric(instring.Substring(mycount, 1)) Then
                                hasnumpast = True
                            End If
                    End Select
                End If
            End If
        Next mycount
        parsestring = parseline
    End Function

    ''' <summary>
    ''' The order matters here. Elem must be allocated before inityagi writes Elem(0), and the
    ''' element library must be loaded before ETypeMax and ETypeTypes are taken from it.
    ''' </summary>
    Sub initializeme()
        MyArray(CurAElidx).AYagi.Elem = New AElement(Maxels) {}

        inityagi(MyArray(CurAElidx).AYagi)

        OptLoad()

        BandLoad()

        ELibLoad()

        ' ETypeMax is the number of library cells. LoadFile resets any element type at or above
        ' it.
        ETypeMax = CurElemLibrary.NumElementCells
        ReDim ETypeTypes(ETypeMax - 1)

        For i = 0 To (ETypeMax - 1)
            ETypeTypes(i) = CurElemLibrary.ElementCell(i).ElementDet.Name
        Next

        ' Material indices here match the cases in elementcond, and index 0 is the lossless
        ' material.
        EMaterialTypes(0) = "Lossless"
        EMaterialTypes(1) = "Copper"
        EMaterialTypes(2) = "Aluminium"
        EMaterialTypes(3) = "Brass"
        EMaterialTypes(4) = "Iron"
        EMaterialTypes(5) = "SSteel"
        EMaterialTypes(6) = "6063-T832"
        EMaterialTypes(7) = "6061-T6"
        EMaterialTypes(8) = "Steel"
        EMaterialTypes(9) = "Phos.Bron."
        EMaterialTypes(10) = "Silver"
    End Sub

    ''' <summary>
    ''' Gives a design one driven element with length 0.5, diameter 0.001 and position 0, and leaves
    ''' Details with one empty slot, the same layout LoadFile builds.
    ''' </summary>
    Sub inityagi(ByRef myya As Yagi)
        With myya
            .RefX = 0.0#
            .RefY = 0.0#
            .RefZ = 0.0#
            .Noel = 1
            .FREQ = 299.79

            .Title = "NONE"
            .LASTSAV = "NEVER"
            .Source = "NONE"
            .GAINDB = 0.0
            .FBRDB = 0.0
            .REALZ = 0.0
            .IMAGZ = 0.0
            .Comments = "NONE"

            .MYFILENAME = "NONE"


            .TotNumSegs = MyOptions.DefESegsOpt
            .LastEltype = "NONE"

            .EFF = 100.0
            .MATCHT = "DIRECT"
            .MLENGTH = 0.0
            .MSPACE = 0.0
            .MDIAM = 0.0
            .MCAP = 0.0
            .MCAP2 = 0.0
            .BOOMDIAM = 0.0
            .BCF = 0.0
            .ZREQ = 50.0
            .SEFDIAM = 0.0
            .ZO = 0.0
            .AP12 = 0.0
            .XIN = 0.0

            .Elem(0).ELength = 0.5
            .Elem(0).EDiam = 0.001
            .Elem(0).EPosn = 0.0
            .Elem(0).EType = 0
            .Elem(0).EMaterial = 0
            .Elem(0).ESegs = MyOptions.DefESegsOpt
            .Elem(0).Edrv = 1
            .Elem(0).P1 = 0.0
            .Elem(0).P2 = 0.0

            .NumDetails = 0
            ReDim .Details(.NumDetails)
        End With
    End Sub

    ''' <summary>
    ''' Calls LoadCurArray to rebuild CurWireArray from the current design, then adds up the Segs
    ''' value of every wire.
    ''' </summary>
    Public Function NumSegs() As Integer
        Dim retval As Integer = 0
        LoadCurArray()
        For i As Integer = 0 To CurWireArray.NumWires - 1
            retval = retval + CInt(CurWireArray.Wires(i).Segs.Value)
        Next

        Return retval
    End Function

    ''' <summary>
    ''' Counts segments for any Yagi. It builds its own wire array with CreateWireArray instead of
    ''' reading CurWireArray.
    ''' </summary>
    Public Function NumSegs(ByRef yagin As Yagi) As Integer
        Dim retval As Integer = 0
        With yagin
            Dim ctar As WireArray = CreateWireArray(yagin)

            For i As Integer = 0 To ctar.NumWires - 1
                retval = retval + CInt(ctar.Wires(i).Segs.Value)
            Next

        End With
        Return retval
    End Function
    ''' <summary>
    ''' Only elements with a nonzero material, meaning not lossless, add to the count. Each such
    ''' element adds the loss card count of its type's library cell.
    ''' </summary>
    Public Function NumLoads(Yagin As Yagi) As Integer
        Dim retval As Integer = 0

        For ielem As Integer = 0 To Yagin.Noel - 1
            With Yagin.Elem(ielem)
                If .EMaterial <> 0 Then
                    retval = retval + CurElemLibrary.ElementCell(.EType).NumLossCards
                End If
            End With
        Next ielem

        Return retval
    End Function

    ''' <summary>
    ''' Adds up the wire count of each element's type cell. Every EType must be a valid library
    ''' index.
    ''' </summary>
    Public Function NumWires(Yagin As Yagi) As Integer
        Dim retval As Integer = 0

        For ielem As Integer = 0 To Yagin.Noel - 1
            With Yagin.Elem(ielem)
                retval = retval + CurElemLibrary.ElementCell(.EType).NumWires
            End With
        Next ielem

        Return retval
    End Function

    ''' <summary>
    ''' Returns the first element flagged driven. It returns 0 when none is flagged, which looks the
    ''' same as element 0 being driven.
    ''' </summary>
    Public Function finddrv(Yagin As Yagi) As Integer
        Dim IRet As Integer = 0
        With Yagin
            For i As Integer = 0 To .Noel - 1
                If (.Elem(i).Edrv = 1) Then
                    IRet = i
                    Exit For
                End If
            Next i
        End With
        Return IRet
    End Function
    Function DeType(Yagin As Yagi) As Integer
        Return Yagin.Elem(finddrv(Yagin)).EType
    End Function
    ''' <summary>
    ''' The driven element cannot be deleted. Later elements shift down by one. For example, with
    ''' Noel = 4, deleting 1 copies Elem(2) into 1 and Elem(3) into 2, and Noel becomes 3.
    ''' </summary>
    Sub delelement(ByVal elnum As Integer)
        If elnum = finddrv(MyArray(CurAElidx).AYagi) Then
            MsgBox(" You cannot delete the driven element", 0 + 48)
            Exit Sub
        End If

        With MyArray(CurAElidx).AYagi
            If elnum > .Noel - 1 Then
                MsgBox("Delete failed invalid delete address", 0 + 16)
                Exit Sub
            End If
            ' The old last slot keeps a copy, but that slot now lies past Noel.
            For b = elnum To .Noel - 2
                .Elem(b) = .Elem(b + 1)
            Next b
            .Noel = .Noel - 1
            .TotNumSegs = NumSegs()

        End With
    End Sub

    ''' <summary>
    ''' The capacity test allows an add only while Noel + 2 &lt;= Maxels. With Maxels = 40, Noel =
    ''' 38 can grow to 39, but Noel = 39 is refused.
    ''' </summary>
    Sub addelement(ByVal nelem As AElement, ByVal elnum As Integer)
        With MyArray(CurAElidx).AYagi
            Dim b As Integer
            If (.Noel + 2) > Maxels Then
                MsgBox("Add failed too many elements", 0 + 48)
                Exit Sub
            End If

            'add element check
            Select Case elnum
                ' Inserting inside the list shifts elements up from the end, so the Edrv flag
                ' moves with its element and finddrv still finds it.
                Case Is < .Noel
                    For b = .Noel To elnum + 1 Step -1
                        .Elem(b) = .Elem(b - 1)
                    Next b
                    .Elem(elnum) = nelem
                ' When elnum equals Noel, the element is appended with no shifting.
                Case MyArray(CurAElidx).AYagi.Noel

                    .Elem(elnum) = nelem
                Case Else
                    MsgBox("Add failed invalid add address", 0 + 16)
                    Exit Sub
            End Select
            MyArray(CurAElidx).AYagi.Noel = MyArray(CurAElidx).AYagi.Noel + 1
            MyArray(CurAElidx).AYagi.TotNumSegs = NumSegs()
        End With
    End Sub

    ''' <summary>
    ''' Sa 0 searches element type names and Sa 1 searches material names. The result is 0 when
    ''' nothing matches or when Sa is any other value, which looks the same as a match at index 0.
    ''' </summary>
    Function findindex(ByVal Sa As Integer, ByVal SStr As String) As Integer
        Dim retval As Integer = 0
        Select Case Sa
            Case 0
                For i = 0 To UBound(ETypeTypes)
                    If SStr = ETypeTypes(i) Then
                        retval = i
                        Exit For
                    End If
                Next i
            Case 1
                For i = 0 To UBound(EMaterialTypes)
                    If SStr = EMaterialTypes(i) Then
                        retval = i
                        Exit For
                    End If
                Next i
        End Select
        Return retval
    End Function

    ''' <summary>
    ''' Bubble-sorts the elements by EPosn. Each pass shrinks the range by one, because the largest
    ''' position has already moved to the end, and the sort stops after a pass with no swaps.
    ''' </summary>
    Public Sub BubbleSortElems(ByRef yagin As Yagi)
        Dim Lus As Integer = 0
        Dim Cont As Boolean = False
        Dim hold As New AElement
        With yagin
            Lus = .Noel
            Do
                Cont = False
                For i As Integer = 0 To (Lus - 2)
                    If .Elem(i).EPosn > .Elem(i + 1).EPosn Then
                        hold = .Elem(i)
                        .Elem(i) = .Elem(i + 1)
                        .Elem(i + 1) = hold
                        Cont = True
                    End If
                Next i
                Lus = Lus - 1
            Loop While Cont = True

            ' Shifts every position so the first element sits at 0. For example, -0.1, 0.3 and 0.5
            ' become 0, 0.4 and 0.6.
            Dim st As Single = .Elem(0).EPosn
            For i As Integer = 0 To .Noel - 1
                .Elem(i).EPosn = .Elem(i).EPosn - st
            Next i

        End With
    End Sub
    ''' <summary>
    ''' Print adds no line ending, so CRLF is appended here so that LineInput reads each value back
    ''' as one line.
    ''' </summary>
    Sub Printcr(ByVal fn As Integer, ByVal strin As String)
        Dim OutStr As String = strin & vbCrLf
        Print(fn, OutStr)
    End Sub

    ''' <summary>
    ''' Gives a signed fixed-width string. Values of 100 or more are clamped to " +99.99999", and
    ''' negatives have no lower clamp. For example, 3.14159 gives " +03.14159".
    ''' </summary>
    Public Function S2S10P(ByVal numin As Single) As String
        Dim rtnstring As String
        If numin < 100 Then
            rtnstring = numin.ToString(" +00.00000; -00.00000; +00.00000")
        Else
            rtnstring = " +99.99999"
        End If
        Return C2D(rtnstring)
    End Function

    ''' <summary>
    ''' Works like S2S10P but clamps at 10, with six decimals.
    ''' </summary>
    Public Function S2S10R(ByVal numin As Single) As String
        Dim rtnstring As String
        If numin < 10 Then
            rtnstring = numin.ToString(" +0.000000; -0.000000; +0.000000")
        Else
            rtnstring = " +9.999999"
        End If
        Return C2D(rtnstring)
    End Function

    ''' <summary>
    ''' C2D and D2C pass an empty string through unchanged.
    ''' </summary>
    Public Function C2D(ByVal snumin As String) As String
        If snumin <> "" Then
            C2D = snumin.Replace(mydecimal, ".")
        Else
            C2D = snumin
        End If
    End Function
    Public Function D2C(ByVal snumin As String) As String
        If snumin <> "" Then
            D2C = snumin.Replace(".", mydecimal)
        Else
            D2C = snumin
        End If
    End Function

    ''' <summary>
    ''' Always reads one full line from file number 1, whatever value fnum holds.
    ''' </summary>
    Public Sub SInput(ByVal fnum As Integer, ByRef SingleIn As Single)
        Dim rline1 As String
        rline1 = LineInput(1)
        rline1 = D2C(rline1)
        SingleIn = CSng(rline1)
    End Sub

    ''' <summary>
    ''' Reads two comma-separated values from one line and converts the separator in each before
    ''' CSng.
    ''' </summary>
    Public Sub SSInput(ByVal fnum As Integer, ByRef SingleIn1 As Single, ByRef SingleIn2 As Single)
        Dim arraystring(1) As String
        Dim rline1 As String
        rline1 = LineInput(1)
        arraystring = rline1.Split(",")
        SingleIn1 = CSng(D2C(arraystring(0)))
        SingleIn2 = CSng(D2C(arraystring(1)))
    End Sub


#End Region

#Region "Utility"

    ''' <summary>
    ''' Gives the target a new Elem array of Maxels+1 slots, so it shares no elements with the
    ''' source. Only the first Noel elements are copied.
    ''' </summary>
    Public Sub copyYagi(ByRef YagiFrom As Yagi, ByRef YagiTo As Yagi)
        'Goes list by list in structure copy values yuk
        With YagiTo
            .RefX = YagiFrom.RefX
            .RefY = YagiFrom.RefY
            .RefZ = YagiFrom.RefZ
            .Noel = YagiFrom.Noel
            .FREQ = YagiFrom.FREQ
            .Title = YagiFrom.Title
            .LASTSAV = YagiFrom.LASTSAV
            .Source = YagiFrom.Source
            .GAINDB = YagiFrom.GAINDB
            .FBRDB = YagiFrom.FBRDB
            .REALZ = YagiFrom.REALZ
            .IMAGZ = YagiFrom.IMAGZ
            .Comments = YagiFrom.Comments
            .MYFILENAME = YagiFrom.MYFILENAME
            .TotNumSegs = YagiFrom.TotNumSegs
            .LastEltype = YagiFrom.LastEltype
            .EFF = YagiFrom.EFF
            .MATCHT = YagiFrom.MATCHT
            .MLENGTH = YagiFrom.MLENGTH
            .MSPACE = YagiFrom.MSPACE
            .MDIAM = YagiFrom.MDIAM
            .MCAP = YagiFrom.MCAP
            .MCAP2 = YagiFrom.MCAP2
            .BOOMDIAM = YagiFrom.BOOMDIAM
            .BCF = YagiFrom.BCF
            .ZREQ = YagiFrom.ZREQ
            .SEFDIAM = YagiFrom.SEFDIAM
            .ZO = YagiFrom.ZO
            .AP12 = YagiFrom.AP12
            .XIN = YagiFrom.XIN
            .Elem = New AElement(Maxels) {}
            For i = 0 To YagiFrom.Noel - 1
                .Elem(i).ELength = YagiFrom.Elem(i).ELength
                .Elem(i).EDiam = YagiFrom.Elem(i).EDiam

                .Elem(i).EPosn = YagiFrom.Elem(i).EPosn
                .Elem(i).EType = YagiFrom.Elem(i).EType
                .Elem(i).EMaterial = YagiFrom.Elem(i).EMaterial
                .Elem(i).ESegs = YagiFrom.Elem(i).ESegs
                .Elem(i).Edrv = YagiFrom.Elem(i).Edrv
                .Elem(i).P1 = YagiFrom.Elem(i).P1
                .Elem(i).P2 = YagiFrom.Elem(i).P2
            Next i
            .NumDetails = YagiFrom.NumDetails
            ' Details is sized NumDetails+1 to keep the spare-slot layout that LoadFile and
            ' inityagi use.
            ReDim .Details(.NumDetails)
            For i = 0 To .NumDetails - 1
                .Details(i) = YagiFrom.Details(i)
            Next i
        End With
    End Sub
    ''' <summary>
    ''' Returns the conductivity for a material index, in the same order as EMaterialTypes. Index 0
    ''' and any index out of range give 0.
    ''' </summary>
    Public Function elementcond(ByVal EMaterialNo As Integer) As Single
        Dim retval As Single = 0.0
        Select Case EMaterialNo
                 'mho/m

            Case 0
                retval = 0.0
                'Callen 5.80E+07
                'Source:
                'R.A. Waldron, "Expressions for the phase-velocity and attenuation constant of a radio-frequency conducting medium for low-loss application", Proc. IEEE, March 1968,  699-701

            Case 1
                retval = 58001276.0
            Case 2
                retval = 37700000.0
            Case 3
                retval = 15600000.0
            Case 4
                retval = 10300000.0
            Case 5
                retval = 1100000.0
            Case 6
                retval = 30800000.0
            Case 7
                retval = 24900000.0
            Case 8
                retval = 1390000.0
            Case 9
                retval = 9090000.0

            Case 10
                retval = 62900000.0
            Case Else
                retval = 0.0
        End Select

        Return retval
    End Function

    ''' <summary>
    ''' Returns True when any element's segment length, ELength / ESegs, is at most four times its
    ''' diameter. For example, 0.5 / 11 / 0.012 ≈ 3.79, which triggers the warning.
    ''' </summary>
    Public Function SegLenWarn(ByVal Yagin As Yagi) As Boolean
        Dim bretval As Boolean = False
        For i = 0 To Yagin.Noel - 1
            With Yagin.Elem(i)
                If .ELength / .ESegs / .EDiam <= 4 Then
                    bretval = True
                    Exit For
                End If
            End With
        Next
        Return bretval
    End Function

#End Region


End Module
