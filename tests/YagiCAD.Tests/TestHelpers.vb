''' <summary>
''' Starts the program's state as Yagicad6's Load does, and builds the 3-element 144 MHz design
''' that the tests share.
''' </summary>
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module TestHelpers
    Public ReadOnly Property Yagi As Yagi
        Get
            Return MyArray(CurAElidx).AYagi
        End Get
    End Property

    Public Sub StartFresh()
        Dim nfi = Globalization.CultureInfo.CurrentCulture.NumberFormat
        mydecimal = nfi.NumberDecimalSeparator
        myseparator = nfi.NumberGroupSeparator
        myminus = nfi.NegativeSign
        myplus = nfi.PositiveSign
        ' The test host is the running program here, so the program folder is its folder: the files
        ' that the build puts beside YagiCAD.exe go there too.
        Dim built As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c)
        Dim progdir As String = Windows.Forms.Application.StartupPath
        For Each f In {"yagicad6.lib", "nec2++.exe", "yagicad.gen"}
            If built <> progdir And File.Exists(Path.Combine(built, f)) Then File.Copy(Path.Combine(built, f), Path.Combine(progdir, f), True)
        Next
        Directory.SetCurrentDirectory(progdir)
        initializeme()
    End Sub

    ''' <summary>
    ''' Reflector, driven element of type drvtype, director; aluminium elements.
    ''' </summary>
    Public Sub ThreeElement(Optional ByVal drvtype As Integer = 0)
        StartFresh()
        With MyArray(CurAElidx).AYagi
            .FREQ = 144.0
            .Title = "Three element"
            .Noel = 3
            For i As Integer = 0 To 2
                .Elem(i).EDiam = 0.01
                .Elem(i).EMaterial = 2
                .Elem(i).ESegs = 21
                .Elem(i).EType = 0
                .Elem(i).Edrv = 0
            Next
            .Elem(0).ELength = 1.04 : .Elem(0).EPosn = 0
            .Elem(1).ELength = 0.98 : .Elem(1).EPosn = 0.42 : .Elem(1).Edrv = 1
            .Elem(2).ELength = 0.93 : .Elem(2).EPosn = 0.85
            If drvtype <> 0 Then
                .Elem(1).EType = drvtype
                .Elem(1).P1 = CSng(POptVal(drvtype, 1) * SoL / .FREQ)
            End If
            .TotNumSegs = NumSegs()
        End With
    End Sub

    ''' <summary>
    ''' Runs a job and answers each modal dialog it opens with answer, and message boxes with the
    ''' button named reply (else they are closed);
    ''' returns the message boxes' texts.
    ''' </summary>
    Public Function Driving(ByVal job As Action, Optional ByVal answer As Action(Of Form) = Nothing, Optional ByVal reply As String = Nothing) As List(Of String)
        Dim said As New List(Of String)
        Dim answered As New List(Of Form)
        Dim t As New Windows.Forms.Timer With {.Interval = 100}
        ' One dialog a tick, the topmost; one answered already and still open is closed.
        AddHandler t.Tick, Sub()
                               Dim f = Windows.Forms.Application.OpenForms.Cast(Of Form).LastOrDefault(Function(x) x.Modal And x.Visible)
                               If f Is Nothing Then Exit Sub
                               Dim msg = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                               If msg IsNot Nothing Then
                                   said.Add(msg.GetValue(f))
                                   Dim buttons As Button() = f.GetType().GetField("buttons", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)
                                   Dim b = buttons.FirstOrDefault(Function(x) x IsNot Nothing AndAlso x.Text.Replace("&", "") = reply)
                                   If b IsNot Nothing Then b.PerformClick() : Exit Sub
                               End If
                               If msg IsNot Nothing Or answer Is Nothing Or answered.Contains(f) Then
                                   f.Close()
                               Else
                                   answered.Add(f)
                                   answer(f)
                               End If
                           End Sub
        t.Start()
        Try
            job()
        Finally
            t.Stop()
        End Try
        Return said
    End Function

    ''' <summary>
    ''' The index-th control of type T on a form, its panels included.
    ''' </summary>
    Public Function Find(Of T As Control)(ByVal parent As Control, Optional ByVal index As Integer = 0) As T
        Return All(Of T)(parent)(index)
    End Function

    Public Function All(Of T As Control)(ByVal parent As Control) As List(Of T)
        Dim found As New List(Of T)
        For Each c As Control In parent.Controls
            If TypeOf c Is T Then found.Add(c)
            found.AddRange(All(Of T)(c))
        Next
        Return found
    End Function

    ''' <summary>
    ''' Clicks the button once the answer has returned, so that a dialog the click opens is answered
    ''' on a later tick.
    ''' </summary>
    Public Sub Click(ByVal f As Form, ByVal text As String)
        Dim b = All(Of Button)(f).First(Function(x) x.Text = text)
        f.BeginInvoke(New Action(AddressOf b.PerformClick))
    End Sub

    Public Function TempFile(ByVal name As String) As String
        Return Path.Combine(Path.GetTempPath(), "yagicad_" & name)
    End Function
End Module
