''' <summary>
''' Toolbox > Match: solves the match network of the design at its frequency, with the network
''' model getnec2overall applies (MatchNetwork), and draws it with matchpic. OK keeps the match in
''' the design; Cancel puts the design back as it was.
''' </summary>
Public Class matchme
    Inherits Form

    Public Title As String
    Public Match As String
    ''' <summary>
    ''' The VSWR left at the present Za, and for the one-unknown types the antenna reactance at which
    ''' they match exactly.
    ''' </summary>
    Public VSWR As Single = 1
    Public BestXA As Single

    Private Shared ReadOnly Types() As String = {"DIRECT", "GAMMA", "GAMMANOC", "TEE", "TEENOC", "OMEGA", "HAIRPIN", "FOLDED", "IND", "CAP"}
    Private WithEvents TypeCB As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(110, 8), .Width = 110}
    Private Info As New Label With {.Location = New Point(240, 10), .AutoSize = True}
    Private ZreqTB As New NumTB With {.Location = New Point(110, 36), .Width = 80}
    Private DiamTB As New NumTB With {.Location = New Point(110, 62), .Width = 80}
    Private SpaceTB As New NumTB With {.Location = New Point(110, 88), .Width = 80}
    Private LengthTB As New NumTB With {.Location = New Point(110, 114), .Width = 80}
    Private AutoCB As New CheckBox With {.Text = "AutoAdj", .Location = New Point(240, 84), .AutoSize = True}
    Private WithEvents CalcBut As New Button With {.Text = "Calculate", .Location = New Point(240, 110)}
    Private WithEvents OKBut As New Button With {.Text = "OK", .Location = New Point(330, 110)}
    Private WithEvents CancelBut As New Button With {.Text = "Cancel", .Location = New Point(420, 110), .DialogResult = DialogResult.Cancel}
    Private Pic As New matchpic
    ''' <summary>
    ''' Snapshot of the design taken on Load; Calculate writes straight into MyArray, so copying
    ''' this back on Cancel is the only way to undo.
    ''' </summary>
    Private Saved As New Yagi
    ''' <summary>
    ''' Tells the picture whether VSWR and BestXA belong to the type now shown; it is cleared on
    ''' every type change.
    ''' </summary>
    Private Solved As Boolean = False

    Public Sub New()
        Text = "Match"
        ClientSize = New Size(640, 520)
        Dim names() As String = {"Match", "Zline (Ohms)", "Arm diam." & extunits(), "Spacing" & extunits(), "Arm length" & extunits()}
        For i As Integer = 0 To 4
            Controls.Add(New Label With {.Text = names(i), .Location = New Point(8, 12 + 26 * i), .AutoSize = True})
        Next
        Controls.AddRange(New Control() {TypeCB, Info, ZreqTB, DiamTB, SpaceTB, LengthTB, AutoCB, CalcBut, OKBut, CancelBut})
        CancelButton = CancelBut
        SetStyle(ControlStyles.ResizeRedraw, True)
    End Sub

    Private Sub matchme_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        copyYagi(MyArray(CurAElidx).AYagi, Saved)
        ' A driven element of any type but 0 is fed directly.
        TypeCB.Items.AddRange(If(DeType(MyArray(CurAElidx).AYagi) = 0, Types, {"DIRECT"}))
        ' IndexOf gives -1 when Match is not among the offered types, so the first entry is
        ' chosen; setting SelectedIndex also runs TypeCB_SelectedIndexChanged, which enables the
        ' fields.
        TypeCB.SelectedIndex = Math.Max(0, TypeCB.Items.IndexOf(Match))
        With MyArray(CurAElidx).AYagi
            ' The sign goes into the text and the magnitude is printed, so IMAGZ = -12.3 shows as
            ' "- J 12.3".
            Info.Text = "Za = " & Format(.REALZ, "###0.0#") & If(.IMAGZ < 0, " - J ", " + J ") & Format(Math.Abs(.IMAGZ), "###0.0#") & " Ohms" & vbCrLf &
                "Freq = " & Format(.FREQ, "###0.0##") & " MHz" & vbCrLf & "Driven diam. = " & Format(int2ext(.Elem(finddrv(MyArray(CurAElidx).AYagi)).EDiam), "0.0###") & extunits()
            ZreqTB.Value = .ZREQ
            DiamTB.Value = int2ext(.MDIAM)
            SpaceTB.Value = int2ext(.MSPACE)
            LengthTB.Value = int2ext(.MLENGTH)
        End With
    End Sub

    Private Sub TypeCB_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TypeCB.SelectedIndexChanged
        Dim t As String = TypeCB.SelectedItem
        ' Only the arm-fed types use an arm diameter and spacing; only OMEGA takes a fixed arm
        ' length, since Solve computes MLENGTH for the other arm types.
        DiamTB.Enabled = Array.IndexOf({"GAMMA", "GAMMANOC", "TEE", "TEENOC", "OMEGA", "HAIRPIN", "FOLDED"}, t) >= 0
        SpaceTB.Enabled = DiamTB.Enabled
        LengthTB.Enabled = t = "OMEGA"
        Solved = False
        Invalidate()
    End Sub

    Private Sub CalcBut_Click(sender As Object, e As EventArgs) Handles CalcBut.Click
        Calculate()
    End Sub

    Private Sub OKBut_Click(sender As Object, e As EventArgs) Handles OKBut.Click
        ' Only solved values are kept, so no capacitor that a type divides by is left at 0.
        If Calculate() Then DialogResult = DialogResult.OK
    End Sub

    Private Sub CancelBut_Click(sender As Object, e As EventArgs) Handles CancelBut.Click
        copyYagi(Saved, MyArray(CurAElidx).AYagi)
    End Sub

    Private Function Calculate() As Boolean
        Dim t As String = TypeCB.SelectedItem
        If ZreqTB.Value <= 0 Or (DiamTB.Enabled And (DiamTB.Value <= 0 Or SpaceTB.Value <= 0)) Or (LengthTB.Enabled And LengthTB.Value <= 0) Then
            MsgBox("Line impedance, diameter, spacing and length must be above 0", MsgBoxStyle.Exclamation)
            Return False
        End If
        With MyArray(CurAElidx).AYagi
            ' Settings are stored in the design before solving, so an error return still leaves
            ' them changed until Cancel restores Saved.
            .MATCHT = t
            .ZREQ = ZreqTB.Value
            If DiamTB.Enabled Then
                .MDIAM = ext2int(DiamTB.Value)
                .MSPACE = ext2int(SpaceTB.Value)
                ' HAIRPIN has two equal arms; the other types pair the arm with the driven
                ' element. Diameters 0.01 and 0.02 need spacing above 0.015, which also keeps u
                ' above 1 for the acosh.
                Dim d2 As Single = If(t = "HAIRPIN", .MDIAM, .Elem(finddrv(MyArray(CurAElidx).AYagi)).EDiam)
                If .MSPACE <= (.MDIAM + d2) / 2 Then
                    MsgBox("The spacing must be wider than the diameters", MsgBoxStyle.Exclamation)
                    Return False
                End If
                ' Two-wire line of unequal conductors: Z0 = 60 acosh((4D^2 - d1^2 - d2^2) / (2 d1 d2)).
                Dim u As Double = (4 * .MSPACE ^ 2 - .MDIAM ^ 2 - d2 ^ 2) / (2 * .MDIAM * d2)
                ' acosh(u) is written as ln(u + sqrt(u^2 - 1)). Equal diameters of 1 at spacing
                ' 1.5 give u = 3.5 and ZO of about 115.5 Ohms.
                .ZO = 60 * Math.Log(u + Math.Sqrt(u * u - 1))
                ' Folded-conductor step-up with the arm as the fed conductor:
                ' (1 + ln(2D / d_arm) / ln(2D / d_element))^2.
                If t <> "HAIRPIN" Then .AP12 = (1 + Math.Log(2 * .MSPACE / .MDIAM) / Math.Log(2 * .MSPACE / d2)) ^ 2
            End If
            If LengthTB.Enabled Then .MLENGTH = ext2int(LengthTB.Value)
            Dim err As String = Solve()
            ' For the one-unknown types the first Solve leaves in BestXA the antenna reactance
            ' that would match exactly; with AutoAdj, RESONATE is given that value and Solve runs
            ' again on the design as RESONATE leaves it.
            If err = "" And AutoCB.Checked And Array.IndexOf({"GAMMANOC", "TEENOC", "HAIRPIN", "IND", "CAP"}, t) >= 0 Then
                RESONATE(BestXA)
                err = Solve()
            End If
            If err <> "" Then
                MsgBox(err, MsgBoxStyle.Exclamation)
                Return False
            End If
            Dim zyr, zyj As Single
            ' The VSWR comes from the design's network applied to Za; a refco of 0.2 gives (1 +
            ' 0.2) / (1 - 0.2) = 1.5.
            MatchNetwork(MyArray(CurAElidx).AYagi, .FREQ, .REALZ, .IMAGZ, zyr, zyj)
            Dim refco As Single = MyRefCoCalc(zyr, zyj, .ZREQ)
            VSWR = (1 + refco) / (1 - refco)
        End With
        Solved = True
        Invalidate()
        Return True
    End Function

    ''' <summary>
    ''' Solves the network for the present Za. A shunt reactance x across the stepped-up antenna
    ''' (a + jb) sets the real part; the series capacitor takes out what reactance is left. The
    ''' one-unknown types match exactly only at BestXA, where jx || (a + jb) is real and equal to Zline.
    ''' </summary>
    Private Function Solve() As String
        With MyArray(CurAElidx).AYagi
            Dim t As String = .MATCHT
            ' FREQ is in MHz, so w is in megaradians per second; that is why capacitances come out
            ' as 1000000 / (w X), in picofarads, and inductance as X / w, in microhenries.
            Dim w As Double = 2 * Math.PI * .FREQ
            Dim beta As Double = w / SoL
            ' Only types fed through an arm beside the element see the AP12 step-up; HAIRPIN, IND,
            ' CAP and DIRECT work on Za itself.
            Dim ap As Double = If(Array.IndexOf({"GAMMA", "GAMMANOC", "TEE", "TEENOC", "OMEGA", "FOLDED"}, t) >= 0, .AP12, 1)
            Dim a As Double = ap * .REALZ, b As Double = ap * .IMAGZ
            Dim x As Double
            ' Types without an exact-match reactance report the antenna's own; DIRECT changes
            ' nothing and returns no error.
            BestXA = .IMAGZ
            Select Case t
                Case "GAMMA", "TEE", "OMEGA", "FOLDED"
                    Dim rt As Double = If(t = "FOLDED", .ZREQ / 2, .ZREQ)
                    If a <= rt Then Return "The stepped-up resistance " & Format(a, "0.0") & " is below the line's: widen the spacing or thin the arm"
                    ' Positive root of a x^2 / (a^2 + (b + x)^2) = rt, the real part of jx || (a +
                    ' jb). With a = 200, b = 0 and rt = 50 this gives x of about 115.5.
                    x = (rt * b + Math.Sqrt(rt * rt * b * b + (a - rt) * rt * (a * a + b * b))) / (a - rt)
                    Dim bc As Double = ImZp(0, x, a, b) / If(t = "TEE", 2, 1)
                    If bc <= 0 Then Return "No series capacitor can take out the reactance left: lengthen the driven element"
                    Dim xc As Double = x / If(t = "TEE", 2, 1)
                    If t = "OMEGA" Then
                        ' The arm acts as a shorted stub of reactance ZO tan(beta l). The second
                        ' capacitor in parallel with it must bring the total up to x, which needs
                        ' a reactance of x xc / (x - xc), positive only when xc lies below x.
                        xc = .ZO * Math.Tan(beta * .MLENGTH)
                        If xc <= 0 Or xc >= x Then Return "The arm is too long for an omega match: shorten it"
                        .MCAP2 = 1000000.0 / (w * (x * xc / (x - xc)))
                    Else
                        ' Arm length from the shorted-stub relation ZO tan(beta l) = xc; xc equal
                        ' to ZO gives beta l = pi / 4, an eighth wave.
                        .MLENGTH = Math.Atan(xc / .ZO) / beta
                    End If
                    .MCAP = 1000000.0 / (w * bc)
                Case "GAMMANOC", "TEENOC", "HAIRPIN", "IND", "CAP"
                    If a >= .ZREQ Then Return "This match needs a resistance below the line's: " & Format(a, "0.0") & " Ohms"
                    ' Here the shunt must also cancel the reactance, so the antenna reactance is
                    ' fixed at bx = ±sqrt(a (Zline - a)) and the shunt at -a Zline / bx. With a =
                    ' 25 and Zline = 50, bx is -25 and x is 50; CAP takes the signs the other way.
                    Dim bx As Double = If(t = "CAP", 1, -1) * Math.Sqrt(a * (.ZREQ - a))
                    BestXA = bx / ap
                    x = -a * .ZREQ / bx
                    Select Case t
                        Case "IND"
                            .MCAP = x / w
                        Case "CAP"
                            .MCAP = 1000000.0 / (w * -x)
                        Case Else
                            .MLENGTH = Math.Atan(x / If(t = "TEENOC", 2, 1) / .ZO) / beta
                    End Select
            End Select
        End With
        Return ""
    End Function

    Private Sub matchme_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        ' Drawing area below the controls; Math.Max keeps its height at least 1 when the form is
        ' made very short.
        Dim area As New Rectangle(8, 145, ClientSize.Width - 16, Math.Max(1, ClientSize.Height - 153))
        e.Graphics.FillRectangle(Brushes.White, area)
        With Pic
            .Match = TypeCB.SelectedItem
            .Label = Title
            .Results = Solved
            .AutoAdj = AutoCB.Checked
            .VSWR = VSWR
            .BestXA = BestXA
            .Top = area.Top
            .Left = area.Left
            .Width = area.Width
            .Height = area.Height
        End With
        Pic.paintme(e.Graphics)
    End Sub
End Class
