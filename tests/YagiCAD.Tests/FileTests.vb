''' <summary>
''' Round-trips a design with a gamma match and a copper element through SaveFile and LoadFile. It
''' clears all state with StartFresh between the two calls, so every field checked must come from
''' the file. It then covers two failure cases. A file truncated to seven lines is reported, and the
''' full file still loads afterwards. A plain text file chosen through the main window's Open dialog
''' is refused, and the current file name is kept.
''' </summary>
Public Class FileTests
    <Fact>
    Public Sub SavedDesignOpensWithAllItsFields()
        ThreeElement(3)
        With MyArray(CurAElidx).AYagi
            .MATCHT = "GAMMA" : .MLENGTH = 0.3 : .MSPACE = 0.05 : .MDIAM = 0.006 : .MCAP = 22.5 : .ZREQ = 50
            .Elem(2).EMaterial = 1
        End With
        Dim f = TempFile("roundtrip.YC6")
        SaveFile(f)
        Dim saved As Yagi = Yagi
        ' Resets the state, so the fields asserted below can only come from the load.
        StartFresh()
        LoadFile(f)
        With MyArray(CurAElidx).AYagi
            Assert.Equal(3, .Noel)
            Assert.Equal(144.0F, .FREQ)
            Assert.Equal("Three element", .Title)
            For i As Integer = 0 To 2
                Assert.Equal(saved.Elem(i).ELength, .Elem(i).ELength)
                Assert.Equal(saved.Elem(i).EPosn, .Elem(i).EPosn)
                Assert.Equal(saved.Elem(i).EType, .Elem(i).EType)
                Assert.Equal(saved.Elem(i).EMaterial, .Elem(i).EMaterial)
                Assert.Equal(saved.Elem(i).Edrv, .Elem(i).Edrv)
                Assert.Equal(saved.Elem(i).P1, .Elem(i).P1, 5)
            Next
            Assert.Equal("GAMMA", .MATCHT)
            Assert.Equal(0.3F, .MLENGTH)
            Assert.Equal(22.5F, .MCAP)
        End With
        ' A design cut short is reported, and the file is closed for the next load.
        Dim cut = TempFile("cut.YC6")
        ' Keeps only the first seven lines so that the load runs out of data.
        File.WriteAllLines(cut, File.ReadAllLines(f).Take(7))
        Assert.StartsWith("Problem with file", Driving(Sub() LoadFile(cut)).Single)
        ' A load after the failed one must still succeed.
        LoadFile(f)
        Assert.Equal(3, Yagi.Noel)
        Dim other = TempFile("notadesign.txt")
        File.WriteAllText(other, "plain text" & vbCrLf)
        Dim w As New Yagicad6
        w.Show()
        LoadFile(f)
        ' Clears the dirty flag so that Open does not first ask to save.
        w.markdirty(False)
        ' The Open dialog is answered with the text file: it is refused and the name stays.
        Dim said = Driving(Sub() w.Openmenu.PerformClick(), Sub(d)
                                                                ' The path is typed into the dialog's second combo
                                                                ' box.
                                                                Find(Of ComboBox)(d, 1).Text = other
                                                                Click(d, "Open")
                                                            End Sub)
        Assert.Equal({"Not a YAGICAD file try again. "}, said)
        ' The refused file leaves MYFILENAME on the design that was already loaded.
        Assert.Equal(f, Yagi.MYFILENAME)
        w.markdirty(False)
        w.Close()
    End Sub
End Class
