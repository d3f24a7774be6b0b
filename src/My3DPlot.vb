''' <summary>
''' Shows a set of 3D line segments ("wires") as an orthographic wireframe with axis arrows, and
''' lets the user rotate, pan and zoom it with the mouse or the scroll bars. Callers first set
''' NumWires, which sizes and resets the store. They then call addwire once per segment, which fills
''' a slot and widens the tracked extents, and finally call setscale, which derives the drawing
''' scale and turns on wire drawing. Mouse handlers and scroll bars share the view fields (GPHI,
''' GTHETA, GCentreX/Y, zoom, Scalefactor), keep the bars and fields in step, and then repaint.
''' Painting, printing and clipboard copy all use the same projection formulas, and each redraws the
''' wire at index DrvNum on top in a highlight colour.
''' </summary>
Public Class My3DPlot

    ''' <summary>
    ''' Index of the wire drawn in the highlight colour. It is set through DrvNum.
    ''' </summary>
    Private mydriver As Integer = 0
    Private nowires As Integer = 0
    ''' <summary>
    ''' Slot that the next addwire call writes into. NumWires resets it to 0.
    ''' </summary>
    Private wirecnt As Integer = 0
    ''' <summary>
    ''' Running extents of all endpoints added so far. Each max starts at 0 and each min at 1000,
    ''' and addwire only ever widens them.
    ''' </summary>
    Private maxy As Single = 0
    Private miny As Single = 1000
    Private maxx As Single = 0
    Private minx As Single = 1000
    Private maxz As Single = 0
    Private minz As Single = 1000
    ''' <summary>
    ''' Length of the longest wire added. setscale uses it when it exceeds every axis extent.
    ''' </summary>
    Private maxwire As Single = 0
    ''' <summary>
    ''' Degrees-to-radians factor (pi / 180), applied to every angle before Math.Sin and Math.Cos.
    ''' </summary>
    Private Const deg2rad As Single = 0.017453292
    Dim Wires() As Wire
    ''' <summary>
    ''' Model size that spans the canvas height at zoom 1. It starts at 1 and is recomputed by
    ''' setscale.
    ''' </summary>
    Dim scalesize As Single = 1

    ''' <summary>
    ''' View angles in degrees. GPHI turns the X-Y plane, and GTHETA sets how much Z counts on the
    ''' vertical screen axis.
    ''' </summary>
    Private GPHI As Single = 320
    Private GTHETA As Single = 60

    ''' <summary>
    ''' Screen position of the model origin, in canvas pixels.
    ''' </summary>
    Private GCentreX As Single = 100.0
    Private GCentreY As Single = 100.0
    ''' <summary>
    ''' Pixels per model unit. Every change recomputes it as Canvas.Height / scalesize * zoom.
    ''' </summary>
    Private Scalefactor As Single = 1.0
    Private zoom As Single = 1.0

    ''' <summary>
    ''' Stays False until setscale runs. While it is False, painting draws only the axis arrows.
    ''' </summary>
    Private gotdata As Boolean = False
    ''' <summary>
    ''' Drag modes are set on a left-button press and cleared on release. RXsave and RYsave hold the
    ''' last mouse position, so each move applies only the change since the previous move.
    ''' </summary>
    Private dragingcentre As Boolean = False
    Private rotating As Boolean = False
    Private RXsave As Integer = 0
    Private RYsave As Integer = 0

    Private PrintPageSettings As New System.Drawing.Printing.PageSettings
    Private PrintFont As New Font("Courier New", 12.0)

#Region "Propertys"
    Public Property NumWires() As Integer
        Get
            Return nowires
        End Get
        Set(ByVal Value As Integer)
            nowires = Value
            ' ReDim Wires(n) creates indexes 0 to n, which is n + 1 slots. The write position,
            ' extents and longest length then return to their starting values.
            ReDim Wires(nowires)
            ' Painting skips the wires until setscale is called for the new data set.
            gotdata = False
            wirecnt = 0
            maxy = 0
            miny = 1000
            maxx = 0
            minx = 1000
            maxz = 0
            minz = 1000
            maxwire = 0
        End Set
    End Property

    ''' <summary>
    ''' Changing the highlighted index requests no repaint, so the change appears on the next paint.
    ''' </summary>
    Public Property DrvNum() As Integer
        Get
            Return mydriver
        End Get
        Set(ByVal Value As Integer)
            mydriver = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Call after all addwire calls. scalesize becomes the largest of the X, Y and Z extents and
    ''' the longest wire, so the whole model fits the canvas height at zoom 1. Example: X from -2 to
    ''' 3 (extent 5), Y from 0 to 1 (1), Z from 0 to 4 (4) and a longest wire of 6 give scalesize 6.
    ''' On a 600-pixel-high canvas, Scalefactor is then 100 pixels per unit.
    ''' </summary>
    Public Sub setscale()
        gotdata = True

        scalesize = 0
        If Math.Abs(maxx - minx) > scalesize Then
            scalesize = Math.Abs(maxx - minx)
        End If
        If Math.Abs(maxy - miny) > scalesize Then
            scalesize = Math.Abs(maxy - miny)
        End If
        If Math.Abs(maxz - minz) > scalesize Then
            scalesize = Math.Abs(maxz - minz)
        End If
        If maxwire > scalesize Then
            scalesize = maxwire
        End If
        ' Resets the view to the same defaults that Load and Button1 use: origin a third of the
        ' way into the canvas, zoom 1 (bar value 10), phi 320 and theta 60. No repaint is
        ' requested here.
        GCentreX = Canvas.Width / 3
        GCentreY = Canvas.Height / 3

        CentreXVS.Value = GCentreX
        CentreYVS.Value = GCentreY

        zoom = 1.0
        ScaleVS.Value = 10
        Scalefactor = (Canvas.Height / scalesize) * zoom

        GPHI = 320.0
        GTHETA = 60.0

        PhiVS.Value = GPHI
        ThetaVS.Value = GTHETA

    End Sub


    ''' <summary>
    ''' Stores the segment in the next slot and widens the extents with both endpoints. At most
    ''' NumWires + 1 calls fit; the index is not checked, so a further call throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Public Sub addwire(ByVal x1 As Single, ByVal y1 As Single, ByVal z1 As Single, ByVal x2 As Single, ByVal y2 As Single, ByVal z2 As Single)
        Dim l As Single = 0
        With Wires(wirecnt)
            .X1 = x1
            .Y1 = y1
            .Z1 = z1
            .X2 = x2
            .Y2 = y2
            .Z2 = z2
            If .X1 > maxx Then
                maxx = .X1
            End If
            If .X2 > maxx Then
                maxx = .X2
            End If
            If .X1 < minx Then
                minx = .X1
            End If
            If .X2 < minx Then
                minx = .X2
            End If

            If .Y1 > maxy Then
                maxy = .Y1
            End If
            If .Y2 > maxy Then
                maxy = .Y2
            End If
            If .Y1 < miny Then
                miny = .Y1
            End If
            If .Y2 < miny Then
                miny = .Y2
            End If
            If .Z1 > maxz Then
                maxz = .Z1
            End If
            If .Z2 > maxz Then
                maxz = .Z2
            End If
            If .Z1 < minz Then
                minz = .Z1
            End If
            If .Z2 < minz Then
                minz = .Z2
            End If

            ' Euclidean length of the segment. It is kept only if it is the longest so far.
            l = Math.Sqrt((.X2 - .X1) * (.X2 - .X1) + (.Y2 - .Y1) * (.Y2 - .Y1) + (.Z2 - .Z1) * (.Z2 - .Z1))
            If l > maxwire Then
                maxwire = l
            End If

        End With

        wirecnt = wirecnt + 1
    End Sub

    Private Sub Canvas_MouseClick(sender As Object, e As MouseEventArgs) Handles Canvas.MouseClick
        Canvas.Focus()
    End Sub

    ''' <summary>
    ''' A left press within 5 pixels of the origin on both axes starts dragging the centre. A press
    ''' anywhere else starts a rotation from the press position.
    ''' </summary>
    Private Sub Canvas_MouseDown(sender As Object, e As MouseEventArgs) Handles Canvas.MouseDown
        If e.Button = MouseButtons.Left Then
            If (Math.Abs(e.X - GCentreX) < 5) And (Math.Abs(e.Y - GCentreY) < 5) Then
                dragingcentre = True
            Else
                rotating = True
                RXsave = e.X
                RYsave = e.Y
            End If
        End If
    End Sub

    Private Sub Canvas_MouseMove(sender As Object, e As MouseEventArgs) Handles Canvas.MouseMove
        If e.Button = MouseButtons.Left Then
            If dragingcentre Then
                ' Moves outside the canvas are ignored, so the centre stays within the canvas and
                ' within the range of the centre scroll bars.
                If (e.X > 0 And e.X < Canvas.Width And e.Y > 0 And e.Y < Canvas.Height) Then
                    GCentreX = e.X
                    GCentreY = e.Y
                    CentreXVS.Value = GCentreX
                    CentreYVS.Value = GCentreY
                End If
            Else
                If rotating Then
                    If (e.X > 0 And e.X < Canvas.Width And e.Y > 0 And e.Y < Canvas.Height) Then
                        ' Each pixel of movement is one degree. Moving right from x 100 to x 110
                        ' gives GPHI - (100 - 110), which adds 10 degrees, and moving down raises
                        ' GTHETA the same way.
                        GPHI = GPHI - (RXsave - e.X)
                        GTHETA = GTHETA - (RYsave - e.Y)
                        RXsave = e.X
                        RYsave = e.Y
                        ' The angles are clamped, not wrapped, so dragging stops at 0 or 360
                        ' degrees instead of turning past them.
                        If GPHI < 0 Then
                            GPHI = 0
                        End If
                        If GTHETA < 0 Then
                            GTHETA = 0
                        End If
                        If GPHI > 360 Then
                            GPHI = 360
                        End If
                        If GTHETA > 360 Then
                            GTHETA = 360
                        End If
                        PhiVS.Value = GPHI
                        ThetaVS.Value = GTHETA
                    End If
                End If
            End If
            Canvas.Refresh()
        End If
    End Sub

    Private Sub Canvas_MouseUp(sender As Object, e As MouseEventArgs) Handles Canvas.MouseUp
        dragingcentre = False
        rotating = False
    End Sub

    Private Sub Canvas_MouseWheel(sender As Object, e As MouseEventArgs) Handles Canvas.MouseWheel
        ' One standard wheel notch reports a Delta of 120, which changes zoom by 0.12. Zoom is
        ' held within 0.1 to 10.
        zoom = zoom + e.Delta / 1000
        If zoom < 0.1 Then
            zoom = 0.1
        End If
        If zoom > 10 Then
            zoom = 10
        End If
        Scalefactor = (Canvas.Height / scalesize) * zoom
        ' ScaleVS shows zoom in tenths, so zoom 10 reaches the maximum of 100 that Load sets.
        ScaleVS.Value = 10 * zoom
        Canvas.Refresh()
    End Sub

    Private Sub Canvas_Paint(sender As Object, e As PaintEventArgs) Handles Canvas.Paint
        drawit(e.Graphics, GPHI, GTHETA, mydriver)
    End Sub

    ''' <summary>
    ''' Draws three axis arrows from the model origin, each a quarter of scalesize long (X blue, Y
    ''' green, Z red). Once setscale has run, it then draws every wire slot and finally redraws the
    ''' highlighted wire in LimeGreen, so that wire lies on top. The pens and font are created for
    ''' each paint and disposed at the end.
    ''' </summary>
    Private Sub drawit(ByRef g As Graphics, ByVal phi As Single, ByVal theta As Single, ByVal Hilight As Integer)
        Dim x1 As Single = 0
        Dim y1 As Single = 0
        Dim x2 As Single = 0
        Dim y2 As Single = 0
        Dim SOA As Single = 0
        Dim upper As Integer = 0
        Dim marker_pen As New Pen(Color.Blue, 1)
        Dim marker_pen1 As New Pen(Color.Green, 1)
        Dim marker_pen2 As New Pen(Color.Red, 1)
        Dim Wirepen As New Pen(Color.Brown, 2)
        Dim HiWirepen As New Pen(Color.LimeGreen, 2)
        Dim label_font As New Font("Arial", 12, FontStyle.Bold)

        marker_pen.EndCap = Drawing2D.LineCap.ArrowAnchor
        marker_pen1.EndCap = Drawing2D.LineCap.ArrowAnchor
        marker_pen2.EndCap = Drawing2D.LineCap.ArrowAnchor

        SOA = scalesize / 4

        x1 = XP(0, 0, 0, phi, theta)
        y1 = YP(0, 0, 0, phi, theta)
        x2 = XP(SOA, 0, 0, phi, theta)
        y2 = YP(SOA, 0, 0, phi, theta)

        g.DrawLine(marker_pen, x1, y1, x2, y2)
        g.DrawString("O", label_font, Brushes.Black, x1, y1)
        g.DrawString("X", label_font, Brushes.Black, x2, y2)

        x1 = XP(0, 0, 0, phi, theta)
        y1 = YP(0, 0, 0, phi, theta)
        x2 = XP(0, 0, SOA, phi, theta)
        y2 = YP(0, 0, SOA, phi, theta)
        g.DrawLine(marker_pen2, x1, y1, x2, y2)
        g.DrawString("Z", label_font, Brushes.Black, x2, y2)

        x1 = XP(0, 0, 0, phi, theta)
        y1 = YP(0, 0, 0, phi, theta)
        x2 = XP(0, SOA, 0, phi, theta)
        y2 = YP(0, SOA, 0, phi, theta)
        g.DrawLine(marker_pen1, x1, y1, x2, y2)
        g.DrawString("Y", label_font, Brushes.Black, x2, y2)

        If gotdata Then

            ' The loop runs to the array's upper bound, not to wirecnt.
            upper = Wires.GetUpperBound(0)

            For i As Integer = 0 To upper
                With Wires(i)
                    x1 = XP(.X1, .Y1, .Z1, phi, theta)
                    y1 = YP(.X1, .Y1, .Z1, phi, theta)
                    x2 = XP(.X2, .Y2, .Z2, phi, theta)
                    y2 = YP(.X2, .Y2, .Z2, phi, theta)
                    g.DrawLine(Wirepen, x1, y1, x2, y2)
                End With
            Next

            ' A highlight index above the upper bound draws nothing extra.
            If Hilight <= upper Then
                With Wires(Hilight)
                    x1 = XP(.X1, .Y1, .Z1, phi, theta)
                    y1 = YP(.X1, .Y1, .Z1, phi, theta)
                    x2 = XP(.X2, .Y2, .Z2, phi, theta)
                    y2 = YP(.X2, .Y2, .Z2, phi, theta)
                    g.DrawLine(HiWirepen, x1, y1, x2, y2)
                End With
            End If

        End If

        marker_pen.Dispose()
        marker_pen1.Dispose()
        marker_pen2.Dispose()
        Wirepen.Dispose()
        HiWirepen.Dispose()
        label_font.Dispose()

    End Sub


    ''' <summary>
    ''' Screen X of an orthographic projection. The point is rotated by PHI in the X-Y plane, its
    ''' horizontal component is scaled, and the origin offset is added; Z and THETA do not affect
    ''' it. With PHI 0 the model Y axis points right, and with PHI 90 the X axis points left.
    ''' </summary>
    Private Function XP(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, ByVal PHI As Single, ByVal THETA As Single) As Single
        XP = (-X * Math.Sin(PHI * deg2rad) + Y * Math.Cos(PHI * deg2rad)) * Scalefactor + GCentreX
    End Function

    Public Function YP(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, ByVal PHI As Single, ByVal THETA As Single) As Single
        ' Z is weighted by sin THETA and the rotated X-Y part by cos THETA, and the sum is negated
        ' because screen Y grows downward. With THETA 90 only Z counts and +Z points straight up;
        ' with THETA 0 only the X-Y plane counts.
        YP = (Z * Math.Sin(THETA * deg2rad) - X * Math.Cos(THETA * deg2rad) * Math.Cos(PHI * deg2rad) - Y * Math.Cos(THETA * deg2rad) * Math.Sin(PHI * deg2rad)) * -(Scalefactor) + GCentreY
    End Function

    ''' <summary>
    ''' Same formula as XP, but with the scale and origin passed in. This lets printing and
    ''' clipboard copy project to another target size without changing the form's view fields.
    ''' </summary>
    Private Function XPE(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, ByVal PHI As Single, ByVal THETA As Single, ByVal SF As Single, ByVal CX As Single) As Single
        XPE = (-X * Math.Sin(PHI * deg2rad) + Y * Math.Cos(PHI * deg2rad)) * SF + CX
    End Function

    Public Function YPE(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, ByVal PHI As Single, ByVal THETA As Single, ByVal SF As Single, ByVal CY As Single) As Single
        YPE = (Z * Math.Sin(THETA * deg2rad) - X * Math.Cos(THETA * deg2rad) * Math.Cos(PHI * deg2rad) - Y * Math.Cos(THETA * deg2rad) * Math.Sin(PHI * deg2rad)) * -(SF) + CY
    End Function


    Private Sub My3DPlot_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim A As String = ""

        A = My.Application.Info.Title & " " & My.Application.Info.Version.Major.ToString & "." & My.Application.Info.Version.Minor.ToString & "." & My.Application.Info.Version.Build.ToString
        A = A & "   " & My.Application.Info.Copyright
        Me.Text = A

        GCentreX = Canvas.Width / 3
        GCentreY = Canvas.Height / 3
        GPHI = 320.0
        GTHETA = 60.0
        zoom = 1.0
        Scalefactor = Canvas.Height / scalesize
        PhiVS.Value = GPHI
        ThetaVS.Value = GTHETA
        ' The maxima are set before the values, because a ScrollBar throws if its Value is set
        ' above its Maximum.
        CentreXVS.Maximum = Canvas.Width
        CentreYVS.Maximum = Canvas.Height
        CentreXVS.Value = GCentreX
        CentreYVS.Value = GCentreY

        ScaleVS.Maximum = 100
        ScaleVS.Value = 10


        ' resizeme then fits the canvas to the form and rescales the centre and Scalefactor.
        resizeme()
    End Sub


    Private Sub ScaleVS_Scroll(sender As Object, e As ScrollEventArgs) Handles ScaleVS.Scroll
        ' The bar value is in tenths: 10 gives zoom 1, and 25 gives zoom 2.5.
        zoom = ScaleVS.Value / 10
        Scalefactor = (Canvas.Height / scalesize) * zoom
        Canvas.Refresh()
    End Sub

    Private Sub PhiVS_Scroll(sender As Object, e As ScrollEventArgs) Handles PhiVS.Scroll
        GPHI = PhiVS.Value
        Canvas.Refresh()
    End Sub

    Private Sub ThetaVS_Scroll(sender As Object, e As ScrollEventArgs) Handles ThetaVS.Scroll
        GTHETA = ThetaVS.Value
        Canvas.Refresh()
    End Sub

    Private Sub CentreXVS_Scroll(sender As Object, e As ScrollEventArgs) Handles CentreXVS.Scroll
        GCentreX = CentreXVS.Value
        Canvas.Refresh()
    End Sub

    Private Sub CentreYVS_Scroll(sender As Object, e As ScrollEventArgs) Handles CentreYVS.Scroll
        GCentreY = CentreYVS.Value
        Canvas.Refresh()
    End Sub

    ''' <summary>
    ''' Restores the default view in the same way setscale does, then repaints. The wire data and
    ''' scalesize are kept.
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click

        GCentreX = Canvas.Width / 3
        GCentreY = Canvas.Height / 3
        CentreXVS.Value = GCentreX
        CentreYVS.Value = GCentreY

        zoom = 1.0
        ScaleVS.Value = 10
        Scalefactor = (Canvas.Height / scalesize) * zoom

        GPHI = 320.0
        GTHETA = 60.0
        PhiVS.Value = GPHI
        ThetaVS.Value = GTHETA
        Canvas.Refresh()
    End Sub

    Private Sub ExitToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Keeps the form at least 430 by 430 and gives the canvas the form size less 45 pixels in
    ''' width and 50 in height. Minimized windows are skipped, so the canvas keeps its last size.
    ''' </summary>
    Private Sub resizeme()
        Dim ch As Integer
        Dim cw As Integer

        If Me.WindowState <> FormWindowState.Minimized Then
            If Me.Height < 430 Then
                Me.Height = 430
            End If
            If Me.Width < 430 Then
                Me.Width = 430
            End If

            ch = Me.Height - 50
            cw = Me.Width - 45

            ' The origin moves in proportion to the canvas. A centre at x 200 on a 600-wide canvas
            ' becomes 300 when the canvas grows to 900, so this must happen before Canvas.Width
            ' and Height are overwritten.
            GCentreX = GCentreX * cw / Canvas.Width
            GCentreY = GCentreY * ch / Canvas.Height
            Canvas.Width = cw
            Canvas.Height = ch
            ' The maxima are raised before the values are assigned, so the rescaled centre stays
            ' within range.
            CentreXVS.Maximum = Canvas.Width
            CentreYVS.Maximum = Canvas.Height
            CentreXVS.Value = GCentreX
            CentreYVS.Value = GCentreY

            ' Scalefactor follows the new canvas height, so the model keeps the same share of the
            ' canvas.
            Scalefactor = (Canvas.Height / scalesize) * zoom
            Canvas.Refresh()
        End If
    End Sub

    Private Sub My3DPlot_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        resizeme()
    End Sub

    Private Sub Recnum_ValueChanged(sender As Object, e As EventArgs)
        Canvas.Refresh()
    End Sub

    ''' <summary>
    ''' Draws the current view onto the printed page under a centred title line. It uses XPE and YPE
    ''' with a scale and origin derived from the printable area instead of the canvas.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(sender As System.Object, e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Dim g As Graphics = e.Graphics

        Dim header_font As New Font("Arial", 12)
        Dim nec_font As New Font("Arial", 10)
        Dim label_font As New Font("Arial", 12, FontStyle.Bold)
        Dim page_width As Int32
        Dim page_height As Int32
        Dim X_Left As Int32
        Dim Y_Top As Int32
        Dim pos As Integer = 0
        Dim x1 As Single = 0
        Dim y1 As Single = 0
        Dim x2 As Single = 0
        Dim y2 As Single = 0
        Dim SOA As Single = 0
        Dim upper As Integer = 0
        Dim marker_pen As Pen
        Dim marker_pen1 As Pen
        Dim marker_pen2 As Pen
        Dim Wirepen As Pen
        Dim HiWirepen As Pen

        Dim string_size As New SizeF

        With PrintDocument1.DefaultPageSettings
            ' Printable size is the paper size minus the margins, in the hundredths of an inch
            ' that PageSettings uses.
            page_height = .PaperSize.Height - .Margins.Top - .Margins.Bottom
            page_width = .PaperSize.Width - .Margins.Left - .Margins.Right
            X_Left = .Margins.Left
            Y_Top = .Margins.Top
        End With

        ' PaperSize is reported in portrait orientation, so width and height are swapped for
        ' landscape.
        If PrintDocument1.DefaultPageSettings.Landscape Then
            Dim temp As Int32 = page_height
            page_height = page_width
            page_width = temp
        End If

        pos = Y_Top

        string_size =
             g.MeasureString(Me.Text, header_font)
        g.DrawString(Me.Text, header_font, Brushes.Black,
           X_Left + page_width / 2 - _
                string_size.Width / 2, pos)
        ' pos moves below the title by its measured height plus one unit, and CY below adds the
        ' same offset so the plot starts under the header.
        pos = CInt(pos + string_size.Height + 1)

        x1 = 0
        y1 = 0
        x2 = 0
        y2 = 0
        SOA = 0
        upper = 0
        marker_pen = New Pen(Color.Blue, 1)
        marker_pen1 = New Pen(Color.Green, 1)
        marker_pen2 = New Pen(Color.Red, 1)
        Wirepen = New Pen(Color.Brown, 2)
        HiWirepen = New Pen(Color.LimeGreen, 2)

        marker_pen.EndCap = Drawing2D.LineCap.ArrowAnchor
        marker_pen1.EndCap = Drawing2D.LineCap.ArrowAnchor
        marker_pen2.EndCap = Drawing2D.LineCap.ArrowAnchor

        Dim SF As Single
        Dim CX As Single
        Dim CY As Single

        ' The printout keeps the on-screen zoom. It places the origin at the same fraction of the
        ' printable area as of the canvas, shifted down by the header height.
        SF = (page_height / scalesize) * zoom
        CX = X_Left + GCentreX * page_width / Canvas.Width
        CY = GCentreY * page_height / Canvas.Height + pos

        ' Axis arrows are a quarter of the model size, as on screen.
        SOA = scalesize / 4

        x1 = XPE(0, 0, 0, GPHI, GTHETA, SF, CX)
        y1 = YPE(0, 0, 0, GPHI, GTHETA, SF, CY)
        x2 = XPE(SOA, 0, 0, GPHI, GTHETA, SF, CX)
        y2 = YPE(SOA, 0, 0, GPHI, GTHETA, SF, CY)

        g.DrawLine(marker_pen, x1, y1, x2, y2)
        g.DrawString("O", label_font, Brushes.Black, x1, y1)
        g.DrawString("X", label_font, Brushes.Black, x2, y2)

        x1 = XPE(0, 0, 0, GPHI, GTHETA, SF, CX)
        y1 = YPE(0, 0, 0, GPHI, GTHETA, SF, CY)
        x2 = XPE(0, 0, SOA, GPHI, GTHETA, SF, CX)
        y2 = YPE(0, 0, SOA, GPHI, GTHETA, SF, CY)
        g.DrawLine(marker_pen2, x1, y1, x2, y2)
        g.DrawString("Z", label_font, Brushes.Black, x2, y2)

        x1 = XPE(0, 0, 0, GPHI, GTHETA, SF, CX)
        y1 = YPE(0, 0, 0, GPHI, GTHETA, SF, CY)
        x2 = XPE(0, SOA, 0, GPHI, GTHETA, SF, CX)
        y2 = YPE(0, SOA, 0, GPHI, GTHETA, SF, CY)
        g.DrawLine(marker_pen1, x1, y1, x2, y2)
        g.DrawString("Y", label_font, Brushes.Black, x2, y2)

        If gotdata Then

            upper = Wires.GetUpperBound(0)

            For i As Integer = 0 To upper
                With Wires(i)
                    x1 = XPE(.X1, .Y1, .Z1, GPHI, GTHETA, SF, CX)
                    y1 = YPE(.X1, .Y1, .Z1, GPHI, GTHETA, SF, CY)
                    x2 = XPE(.X2, .Y2, .Z2, GPHI, GTHETA, SF, CX)
                    y2 = YPE(.X2, .Y2, .Z2, GPHI, GTHETA, SF, CY)
                    g.DrawLine(Wirepen, x1, y1, x2, y2)
                End With
            Next

            ' The highlighted wire is redrawn last, so it prints on top.
            If mydriver <= upper Then
                With Wires(mydriver)
                    x1 = XPE(.X1, .Y1, .Z1, GPHI, GTHETA, SF, CX)
                    y1 = YPE(.X1, .Y1, .Z1, GPHI, GTHETA, SF, CY)
                    x2 = XPE(.X2, .Y2, .Z2, GPHI, GTHETA, SF, CX)
                    y2 = YPE(.X2, .Y2, .Z2, GPHI, GTHETA, SF, CY)
                    g.DrawLine(HiWirepen, x1, y1, x2, y2)
                End With
            End If

        End If

        header_font.Dispose() : nec_font.Dispose() : label_font.Dispose()
        marker_pen.Dispose() : marker_pen1.Dispose() : marker_pen2.Dispose() : Wirepen.Dispose() : HiWirepen.Dispose()
    End Sub

    ''' <summary>
    ''' Renders the current view into a 640 by 480 image with the title on top and places the image
    ''' on the clipboard.
    ''' </summary>
    Private Sub CopyToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CopyToolStripMenuItem.Click
        Dim b As New Bitmap(640, 480, Imaging.PixelFormat.Format32bppArgb)
        Dim g As Graphics = Graphics.FromImage(b)

        Dim header_font As New Font("Arial", 12)
        Dim nec_font As New Font("Arial", 10)
        Dim label_font As New Font("Arial", 12, FontStyle.Bold)
        Dim pos As Integer = 0
        Dim x1 As Single = 0
        Dim y1 As Single = 0
        Dim x2 As Single = 0
        Dim y2 As Single = 0
        Dim SOA As Single = 0
        Dim upper As Integer = 0
        Dim marker_pen As Pen
        Dim marker_pen1 As Pen
        Dim marker_pen2 As Pen
        Dim Wirepen As Pen
        Dim HiWirepen As Pen
        Dim string_size As New SizeF

        ' A new 32-bit ARGB bitmap starts fully transparent, so it is filled with white first.
        g.FillRectangle(Brushes.White, 0, 0, b.Width, b.Height)

        pos = 0
        string_size = g.MeasureString(Me.Text, header_font)
        g.DrawString(Me.Text, header_font, Brushes.Black, b.Width / 2 - string_size.Width / 2, pos)
        pos = CInt(pos + string_size.Height + 1)

        x1 = 0
        y1 = 0
        x2 = 0
        y2 = 0
        SOA = 0
        upper = 0
        marker_pen = New Pen(Color.Blue, 1)
        marker_pen1 = New Pen(Color.Green, 1)
        marker_pen2 = New Pen(Color.Red, 1)
        Wirepen = New Pen(Color.Brown, 2)
        HiWirepen = New Pen(Color.LimeGreen, 2)

        marker_pen.EndCap = Drawing2D.LineCap.ArrowAnchor
        marker_pen1.EndCap = Drawing2D.LineCap.ArrowAnchor
        marker_pen2.EndCap = Drawing2D.LineCap.ArrowAnchor

        Dim SF As Single
        Dim CX As Single
        Dim CY As Single

        ' The image height replaces the canvas height in the scale, and the origin is scaled in
        ' proportion. Example: with scalesize 6 and zoom 1, the image uses 80 pixels per unit,
        ' while a 600-pixel-high canvas uses 100.
        SF = (480 / scalesize) * zoom
        CX = GCentreX * 640 / Canvas.Width
        CY = GCentreY * 480 / Canvas.Height + pos

        SOA = scalesize / 4

        x1 = XPE(0, 0, 0, GPHI, GTHETA, SF, CX)
        y1 = YPE(0, 0, 0, GPHI, GTHETA, SF, CY)
        x2 = XPE(SOA, 0, 0, GPHI, GTHETA, SF, CX)
        y2 = YPE(SOA, 0, 0, GPHI, GTHETA, SF, CY)

        g.DrawLine(marker_pen, x1, y1, x2, y2)
        g.DrawString("O", label_font, Brushes.Black, x1, y1)
        g.DrawString("X", label_font, Brushes.Black, x2, y2)

        x1 = XPE(0, 0, 0, GPHI, GTHETA, SF, CX)
        y1 = YPE(0, 0, 0, GPHI, GTHETA, SF, CY)
        x2 = XPE(0, 0, SOA, GPHI, GTHETA, SF, CX)
        y2 = YPE(0, 0, SOA, GPHI, GTHETA, SF, CY)
        g.DrawLine(marker_pen2, x1, y1, x2, y2)
        g.DrawString("Z", label_font, Brushes.Black, x2, y2)

        x1 = XPE(0, 0, 0, GPHI, GTHETA, SF, CX)
        y1 = YPE(0, 0, 0, GPHI, GTHETA, SF, CY)
        x2 = XPE(0, SOA, 0, GPHI, GTHETA, SF, CX)
        y2 = YPE(0, SOA, 0, GPHI, GTHETA, SF, CY)
        g.DrawLine(marker_pen1, x1, y1, x2, y2)
        g.DrawString("Y", label_font, Brushes.Black, x2, y2)

        If gotdata Then

            upper = Wires.GetUpperBound(0)

            For i As Integer = 0 To upper
                With Wires(i)
                    x1 = XPE(.X1, .Y1, .Z1, GPHI, GTHETA, SF, CX)
                    y1 = YPE(.X1, .Y1, .Z1, GPHI, GTHETA, SF, CY)
                    x2 = XPE(.X2, .Y2, .Z2, GPHI, GTHETA, SF, CX)
                    y2 = YPE(.X2, .Y2, .Z2, GPHI, GTHETA, SF, CY)
                    g.DrawLine(Wirepen, x1, y1, x2, y2)
                End With
            Next

            If mydriver <= upper Then
                With Wires(mydriver)
                    x1 = XPE(.X1, .Y1, .Z1, GPHI, GTHETA, SF, CX)
                    y1 = YPE(.X1, .Y1, .Z1, GPHI, GTHETA, SF, CY)
                    x2 = XPE(.X2, .Y2, .Z2, GPHI, GTHETA, SF, CX)
                    y2 = YPE(.X2, .Y2, .Z2, GPHI, GTHETA, SF, CY)
                    g.DrawLine(HiWirepen, x1, y1, x2, y2)
                End With
            End If

        End If

        ' Passing True asks Windows to keep the image on the clipboard after the application
        ' exits.
        Clipboard.SetDataObject(b, True)
        g.Dispose() : header_font.Dispose() : nec_font.Dispose() : label_font.Dispose()
        marker_pen.Dispose() : marker_pen1.Dispose() : marker_pen2.Dispose() : Wirepen.Dispose() : HiWirepen.Dispose()
    End Sub

    ''' <summary>
    ''' PrintPageSettings is applied to the document before the dialog opens, and printing starts
    ''' only if the user confirms. Any exception from the dialog or from printing is shown in a
    ''' message box instead of propagating.
    ''' </summary>
    Private Sub PrintToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles PrintToolStripMenuItem.Click

        Try
            PrintDocument1.DefaultPageSettings = PrintPageSettings
            PrintDialog1.Document = PrintDocument1
            If PrintDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                PrintDocument1.Print()
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

End Class
