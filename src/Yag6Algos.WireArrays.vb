' Turns an antenna design into a flat list of wires with resolved coordinates, and converts
' between integer tags and array, element and wire numbers. For each element, LoadCurArray and
' CreateWireArray look up its type's cell in CurElemLibrary, register that element's values with
' AddVar, evaluate the cell's symbol formulas with Eval, and then copy the results that each
' template wire points to into consecutive slots of the output. LoadCurArray fills the shared
' CurWireArray for MyArray(CurAElidx), while CreateWireArray returns a new WireArray for any Yagi.
' Both methods overwrite the library cell's symbol values and set CurFreq and CurSpHW as they go.
' GetTag and GetAntID share one decimal tag layout.
Partial Module Yag6Algos

    ''' <summary>
    ''' Rebuilds the shared CurWireArray from the current array, MyArray(CurAElidx).
    ''' </summary>
    Public Sub LoadCurArray()
        With MyArray(CurAElidx).AYagi
            ' wireidx is never reset per element, so each element's wires follow the previous
            ' element's wires in CurWireArray.Wires.
            Dim wireidx As Integer = 0
            Dim Loads As Integer = 0
            Dim SegsTot As Integer = 0
            'Main Loop
            CurWireArray.FreqM = .FREQ
            CurWireArray.NumWires = NumWires(MyArray(CurAElidx).AYagi)
            ' The array is sized from NumWires, but the loop below fills one slot per template
            ' wire of each element's cell, so the two counts must agree.
            ReDim CurWireArray.Wires(CurWireArray.NumWires - 1)
            With MyArray(CurAElidx).AYagi
                For elementidx As Integer = 0 To .Noel - 1
                    With CurElemLibrary.ElementCell(.Elem(elementidx).EType)
                        ' Per element, ClearVar and ClearSVar run first, then AddVar registers the
                        ' named inputs, all before any symbol of the cell is passed to Eval.
                        ClearVar()
                        ClearSVar()
                        AddVar("LENGTH", MyArray(CurAElidx).AYagi.Elem(elementidx).ELength)
                        AddVar("XCENT", MyArray(CurAElidx).AYagi.RefX)
                        AddVar("XOFFSET", MyArray(CurAElidx).AYagi.Elem(elementidx).EPosn)
                        AddVar("YCENT", MyArray(CurAElidx).AYagi.RefY)
                        AddVar("ZCENT", MyArray(CurAElidx).AYagi.RefZ)
                        AddVar("DIAM", MyArray(CurAElidx).AYagi.Elem(elementidx).EDiam)
                        AddVar("LAMBDA", SoL / MyArray(CurAElidx).AYagi.FREQ)
                        AddVar("ECOND", elementcond(MyArray(CurAElidx).AYagi.Elem(elementidx).EMaterial))
                        AddVar("P1", MyArray(CurAElidx).AYagi.Elem(elementidx).P1)
                        AddVar("P2", MyArray(CurAElidx).AYagi.Elem(elementidx).P2)
                        ' The element's tag is built with wire number 0.
                        AddVar("TAG", GetTag(CurAElidx, elementidx, 0))
                        ' CurFreq and CurSpHW are module-level values and are set here, before the
                        ' symbol loop calls Eval.
                        CurFreq = MyArray(CurAElidx).AYagi.FREQ
                        CurSpHW = MyArray(CurAElidx).AYagi.Elem(elementidx).ESegs
                        ' Driven is set to the element's first slot in the flat wire list, not to
                        ' the element number. If several elements are driven, the last one wins.
                        ' If none is driven, Driven keeps its earlier value.
                        If MyArray(CurAElidx).AYagi.Elem(elementidx).Edrv = 1 Then CurWireArray.Driven = wireidx
                        ' Results are written back into the library cell itself, so the cell keeps
                        ' the values of the last element of that type that was processed. TokType
                        ' 1 symbols become integers through CInt, which rounds halves to even (2.5
                        ' gives 2, 3.5 gives 4). TokType 2 symbols keep their fractional value.
                        ' Symbols of any other type are left as they are.
                        For i = 0 To .NumSymbols - 1
                            If CurElemLibrary.ElementCell(MyArray(CurAElidx).AYagi.Elem(elementidx).EType).Symbols(i).TokType = 1 Then
                                CurElemLibrary.ElementCell(MyArray(CurAElidx).AYagi.Elem(elementidx).EType).Symbols(i).Value = CInt(Eval(CurElemLibrary.ElementCell(MyArray(CurAElidx).AYagi.Elem(elementidx).EType).Symbols(i).FuncString))
                                CurElemLibrary.ElementCell(MyArray(CurAElidx).AYagi.Elem(elementidx).EType).Symbols(i).LitString = CurElemLibrary.ElementCell(MyArray(CurAElidx).AYagi.Elem(elementidx).EType).Symbols(i).Value.ToString("####0")
                            ElseIf CurElemLibrary.ElementCell(MyArray(CurAElidx).AYagi.Elem(elementidx).EType).Symbols(i).TokType = 2 Then
                                CurElemLibrary.ElementCell(MyArray(CurAElidx).AYagi.Elem(elementidx).EType).Symbols(i).Value = Eval(CurElemLibrary.ElementCell(MyArray(CurAElidx).AYagi.Elem(elementidx).EType).Symbols(i).FuncString)
                                CurElemLibrary.ElementCell(MyArray(CurAElidx).AYagi.Elem(elementidx).EType).Symbols(i).LitString = C2D(CurElemLibrary.ElementCell(MyArray(CurAElidx).AYagi.Elem(elementidx).EType).Symbols(i).Value.ToString("##0.000000"))
                            End If
                        Next
                        ' One output wire is produced for each template wire of the cell. Every
                        ' field takes the evaluated value of the symbol that the template's Tokid
                        ' points to.
                        For j = 0 To .NumWires - 1
                            CurWireArray.Wires(wireidx).Cond = elementcond(MyArray(CurAElidx).AYagi.Elem(elementidx).EMaterial)
                            ' Loads counts wires, not elements, so an element of a material with
                            ' nonzero conductivity adds one load for each of its wires.
                            If CurWireArray.Wires(wireidx).Cond <> 0 Then Loads += 1
                            CurWireArray.Wires(wireidx).tag.Value = CInt(CurElemLibrary.ElementCell(MyArray(CurAElidx).AYagi.Elem(elementidx).EType).Symbols(CurElemLibrary.ElementCell(MyArray(CurAElidx).AYagi.Elem(elementidx).EType).Wires(j).tag.Tokid).Value)
                            CurWireArray.Wires(wireidx).Segs.Value = CInt(CurElemLibrary.ElementCell(MyArray(CurAElidx).AYagi.Elem(elementidx).EType).Symbols(CurElemLibrary.ElementCell(MyArray(CurAElidx).AYagi.Elem(elementidx).EType).Wires(j).Segs.Tokid).Value)
                            ' Segments are rounded with CInt before they are summed, so NumSegs
                            ' matches the per-wire Segs values.
                            SegsTot += CInt(CurWireArray.Wires(wireidx).Segs.Value)
                            CurWireArray.Wires(wireidx).X1.Value = CurElemLibrary.ElementCell(MyArray(CurAElidx).AYagi.Elem(elementidx).EType).Symbols(CurElemLibrary.ElementCell(MyArray(CurAElidx).AYagi.Elem(elementidx).EType).Wires(j).X1.Tokid).Value
                            CurWireArray.Wires(wireidx).Y1.Value = CurElemLibrary.ElementCell(MyArray(CurAElidx).AYagi.Elem(elementidx).EType).Symbols(CurElemLibrary.ElementCell(MyArray(CurAElidx).AYagi.Elem(elementidx).EType).Wires(j).Y1.Tokid).Value
                            CurWireArray.Wires(wireidx).Z1.Value = CurElemLibrary.ElementCell(MyArray(CurAElidx).AYagi.Elem(elementidx).EType).Symbols(CurElemLibrary.ElementCell(MyArray(CurAElidx).AYagi.Elem(elementidx).EType).Wires(j).Z1.Tokid).Value
                            CurWireArray.Wires(wireidx).X2.Value = CurElemLibrary.ElementCell(MyArray(CurAElidx).AYagi.Elem(elementidx).EType).Symbols(CurElemLibrary.ElementCell(MyArray(CurAElidx).AYagi.Elem(elementidx).EType).Wires(j).X2.Tokid).Value
                            CurWireArray.Wires(wireidx).Y2.Value = CurElemLibrary.ElementCell(MyArray(CurAElidx).AYagi.Elem(elementidx).EType).Symbols(CurElemLibrary.ElementCell(MyArray(CurAElidx).AYagi.Elem(elementidx).EType).Wires(j).Y2.Tokid).Value
                            CurWireArray.Wires(wireidx).Z2.Value = CurElemLibrary.ElementCell(MyArray(CurAElidx).AYagi.Elem(elementidx).EType).Symbols(CurElemLibrary.ElementCell(MyArray(CurAElidx).AYagi.Elem(elementidx).EType).Wires(j).Z2.Tokid).Value
                            CurWireArray.Wires(wireidx).Rad.Value = CurElemLibrary.ElementCell(MyArray(CurAElidx).AYagi.Elem(elementidx).EType).Symbols(CurElemLibrary.ElementCell(MyArray(CurAElidx).AYagi.Elem(elementidx).EType).Wires(j).Rad.Tokid).Value
                            ' The Tokids are copied as well, so each output wire can still be
                            ' traced back to the symbols that produced its values.
                            CurWireArray.Wires(wireidx).tag.Tokid = CurElemLibrary.ElementCell(MyArray(CurAElidx).AYagi.Elem(elementidx).EType).Wires(j).tag.Tokid
                            CurWireArray.Wires(wireidx).Segs.Tokid = CurElemLibrary.ElementCell(MyArray(CurAElidx).AYagi.Elem(elementidx).EType).Wires(j).Segs.Tokid
                            CurWireArray.Wires(wireidx).X1.Tokid = CurElemLibrary.ElementCell(MyArray(CurAElidx).AYagi.Elem(elementidx).EType).Wires(j).X1.Tokid
                            CurWireArray.Wires(wireidx).Y1.Tokid = CurElemLibrary.ElementCell(MyArray(CurAElidx).AYagi.Elem(elementidx).EType).Wires(j).Y1.Tokid
                            CurWireArray.Wires(wireidx).Z1.Tokid = CurElemLibrary.ElementCell(MyArray(CurAElidx).AYagi.Elem(elementidx).EType).Wires(j).Z1.Tokid
                            CurWireArray.Wires(wireidx).X2.Tokid = CurElemLibrary.ElementCell(MyArray(CurAElidx).AYagi.Elem(elementidx).EType).Wires(j).X2.Tokid
                            CurWireArray.Wires(wireidx).Y2.Tokid = CurElemLibrary.ElementCell(MyArray(CurAElidx).AYagi.Elem(elementidx).EType).Wires(j).Y2.Tokid
                            CurWireArray.Wires(wireidx).Z2.Tokid = CurElemLibrary.ElementCell(MyArray(CurAElidx).AYagi.Elem(elementidx).EType).Wires(j).Z2.Tokid
                            CurWireArray.Wires(wireidx).Rad.Tokid = CurElemLibrary.ElementCell(MyArray(CurAElidx).AYagi.Elem(elementidx).EType).Wires(j).Rad.Tokid
                            wireidx += 1
                        Next
                    End With
                Next
                ' The totals are written only after every element has been processed.
                CurWireArray.NumLoads = Loads
                CurWireArray.NumSegs = SegsTot
            End With
        End With
    End Sub
    ''' <summary>
    ''' Follows the same steps as LoadCurArray, but reads from Yagin and returns a new WireArray
    ''' instead of filling CurWireArray. It still overwrites the library cell symbols and CurFreq
    ''' and CurSpHW, and it still builds TAG from CurAElidx.
    ''' </summary>
    Public Function CreateWireArray(ByRef Yagin As Yagi) As WireArray
        Dim ThisWireArray As WireArray
        Dim wireidx As Integer = 0
        ThisWireArray.FreqM = Yagin.FREQ
        ThisWireArray.NumWires = NumWires(Yagin)
        ReDim ThisWireArray.Wires(ThisWireArray.NumWires - 1)
        Dim Loads As Integer = 0
        Dim SegsTot As Integer = 0
        With Yagin
            For elementidx As Integer = 0 To .Noel - 1
                With CurElemLibrary.ElementCell(.Elem(elementidx).EType)
                    ClearVar()
                    ClearSVar()
                    AddVar("LENGTH", Yagin.Elem(elementidx).ELength)
                    AddVar("XCENT", Yagin.RefX)
                    AddVar("XOFFSET", Yagin.Elem(elementidx).EPosn)
                    AddVar("YCENT", Yagin.RefY)
                    AddVar("ZCENT", Yagin.RefZ)
                    AddVar("DIAM", Yagin.Elem(elementidx).EDiam)
                    AddVar("LAMBDA", SoL / Yagin.FREQ)
                    AddVar("ECOND", elementcond(Yagin.Elem(elementidx).EMaterial))
                    AddVar("P1", Yagin.Elem(elementidx).P1)
                    AddVar("P2", Yagin.Elem(elementidx).P2)
                    AddVar("TAG", GetTag(CurAElidx, elementidx, 0))
                    CurFreq = Yagin.FREQ
                    CurSpHW = Yagin.Elem(elementidx).ESegs
                    If Yagin.Elem(elementidx).Edrv = 1 Then ThisWireArray.Driven = wireidx


                    ' Inside this With block, .Symbols and .Wires refer to the library cell for
                    ' this element's EType.
                    For I = 0 To .NumSymbols - 1
                        If .Symbols(I).TokType = 1 Then
                            .Symbols(I).Value = CInt(Eval(.Symbols(I).FuncString))
                            .Symbols(I).LitString = .Symbols(I).Value.ToString("####0")
                        ElseIf .Symbols(I).TokType = 2 Then
                            .Symbols(I).Value = Eval(.Symbols(I).FuncString)
                            .Symbols(I).LitString = C2D(.Symbols(I).Value.ToString("##0.000000"))
                        End If
                    Next
                    For I = 0 To .NumWires - 1
                        ThisWireArray.Wires(wireidx).Cond = elementcond(Yagin.Elem(elementidx).EMaterial)
                        If ThisWireArray.Wires(wireidx).Cond <> 0 Then Loads += 1

                        ThisWireArray.Wires(wireidx).tag.Value = CInt(.Symbols(.Wires(I).tag.Tokid).Value)
                        ThisWireArray.Wires(wireidx).Segs.Value = CInt(.Symbols(.Wires(I).Segs.Tokid).Value)
                        SegsTot += CInt(ThisWireArray.Wires(wireidx).Segs.Value)
                        ThisWireArray.Wires(wireidx).X1.Value = .Symbols(.Wires(I).X1.Tokid).Value
                        ThisWireArray.Wires(wireidx).Y1.Value = .Symbols(.Wires(I).Y1.Tokid).Value
                        ThisWireArray.Wires(wireidx).Z1.Value = .Symbols(.Wires(I).Z1.Tokid).Value
                        ThisWireArray.Wires(wireidx).X2.Value = .Symbols(.Wires(I).X2.Tokid).Value
                        ThisWireArray.Wires(wireidx).Y2.Value = .Symbols(.Wires(I).Y2.Tokid).Value
                        ThisWireArray.Wires(wireidx).Z2.Value = .Symbols(.Wires(I).Z2.Tokid).Value
                        ThisWireArray.Wires(wireidx).Rad.Value = .Symbols(.Wires(I).Rad.Tokid).Value

                        ThisWireArray.Wires(wireidx).tag.Tokid = .Wires(I).tag.Tokid
                        ThisWireArray.Wires(wireidx).Segs.Tokid = .Wires(I).Segs.Tokid
                        ThisWireArray.Wires(wireidx).X1.Tokid = .Wires(I).X1.Tokid
                        ThisWireArray.Wires(wireidx).Y1.Tokid = .Wires(I).Y1.Tokid
                        ThisWireArray.Wires(wireidx).Z1.Tokid = .Wires(I).Z1.Tokid
                        ThisWireArray.Wires(wireidx).X2.Tokid = .Wires(I).X2.Tokid
                        ThisWireArray.Wires(wireidx).Y2.Tokid = .Wires(I).Y2.Tokid
                        ThisWireArray.Wires(wireidx).Z2.Tokid = .Wires(I).Z2.Tokid
                        ThisWireArray.Wires(wireidx).Rad.Tokid = .Wires(I).Rad.Tokid

                        wireidx += 1
                    Next
                End With
            Next
            ThisWireArray.NumLoads = Loads
            ThisWireArray.NumSegs = SegsTot
        End With
        Return ThisWireArray
    End Function





    ''' <summary>
    ''' Returns the smallest X1 or X2 among the wires. The array needs at least one entry, because
    ''' wiresin(0) seeds the result. With one wire, the loop does not run.
    ''' </summary>
    Public Function GetMinX(ByRef wiresin() As Wire) As Single
        ' UBound gives the last index, so the loop runs from 1 up to and including it.
        Dim count As Integer = UBound(wiresin)
        Dim minx As Single = wiresin(0).X1
        If wiresin(0).X2 < minx Then minx = wiresin(0).X2
        For I = 1 To count
            If wiresin(I).X1 < minx Then minx = wiresin(I).X1
            If wiresin(I).X2 < minx Then minx = wiresin(I).X2
        Next
        GetMinX = minx
    End Function

    ''' <summary>
    ''' Mirror of GetMinX: returns the largest X1 or X2 among the wires, with the same need for a
    ''' wiresin(0) entry.
    ''' </summary>
    Public Function GetMaxX(ByRef wiresin() As Wire) As Single
        Dim count As Integer = UBound(wiresin)
        Dim maxx As Single = wiresin(0).X1
        If wiresin(0).X2 > maxx Then maxx = wiresin(0).X2
        For I = 1 To count
            If wiresin(I).X1 > maxx Then maxx = wiresin(I).X1
            If wiresin(I).X2 > maxx Then maxx = wiresin(I).X2
        Next
        GetMaxX = maxx
    End Function

    ''' <summary>
    ''' Encodes the tag as AID*1000 + EID*10 + wire digit. For example, array 2, element 3, wire 0
    ''' gives 2031 if the element is not driven and 2030 if it is. The decoding in GetAntID only
    ''' works when EID stays below 100 and the wire digit stays below 10; for elements that are not
    ''' driven, WID must be at most 8 because of the added 1.
    ''' </summary>
    Public Function GetTag(ByVal AID As Integer, ByVal EID As Integer, ByVal WID As Integer) As Integer

        If MyArray(AID).AYagi.Elem(EID).Edrv = 1 Then
            If EID > 0 Then
                GetTag = (AID * 1000) + (EID * 10) + WID
            Else
                ' A driven element 0 is placed in the EID 1 slot. Otherwise array 0, element 0,
                ' wire 0 would give 0, which GetAntID treats as a special case.
                GetTag = (AID * 1000) + 10 + WID
            End If
        Else
            ' Elements that are not driven get 1 added to the wire digit. For array 0, this makes
            ' element 0, wire 0 become tag 1.
            GetTag = (AID * 1000) + (EID * 10) + WID + 1
        End If
    End Function

    ''' <summary>
    ''' Reverses GetTag by splitting the tag into its thousands, tens and units digits. The
    ''' element's driven flag decides whether the added 1 is taken back off.
    ''' </summary>
    Public Function GetAntID(ByVal TagNo As Integer) As AntID
        ' Tag 0 is answered directly, without looking at MyArray.
        If TagNo = 0 Then Return (New AntID(0, 0, 0))
        Dim curd As Integer = TagNo
        ' Worked example: for 2031, aid = 2 and curd becomes 31. Then eid = 3 and wid = 1.
        Dim aid As Integer = curd \ 1000
        curd -= aid * 1000
        Dim eid As Integer = curd \ 10
        curd -= eid * 10
        Dim wid As Integer = curd
        ' A decoded element number past the array's last element is clamped to that last element.
        If eid > MyArray(aid).AYagi.Noel - 1 Then eid = MyArray(aid).AYagi.Noel - 1
        If MyArray(aid).AYagi.Elem(eid).Edrv = 1 Then
            GetAntID = New AntID(aid, eid, wid)
        Else
            ' Takes back the +1 that GetTag added for elements that are not driven. So 2031
            ' decodes to wire 0 when element 3 is not driven.
            GetAntID = New AntID(aid, eid, wid - 1)
        End If
    End Function

End Module
