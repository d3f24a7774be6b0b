' Draws two GDI+ charts, a polar plot of gain against bearing and a rectangular XY plot. Both
' classes follow the same path. LoadPoints stores raw points and sets GotPoints. Paintme then lays
' out the drawing rectangles from its arguments, draws the grid, rescales the stored points to
' pixels, draws them as a curve and finally overlays the axis labels and the title. Scaling is
' redone on every paint, so changes to limits, divisions or shared options show on the next paint
' without reloading points. The polar class reads the ring range and chart style from the shared
' MyOptions settings at paint time.
Option Strict On
Option Explicit On
''' <summary>
''' Polar chart where each point's X is a gain and its Y is a bearing in degrees, with 0 at the top
''' and angles increasing clockwise.
''' </summary>
Public Class PolarPlot
    ''' <summary>
    ''' Number of ring steps between 0 and MyOptions.SLFloor below the reference gain. With the
    ''' default 6 and a floor of 40, rings fall every 6.67.
    ''' </summary>
    Dim majRdiv As Single = 6.0F
    ''' <summary>
    ''' Divisions per half circle, so the default 12 gives spokes and angle labels every 15 degrees,
    ''' 24 in all.
    ''' </summary>
    Dim majTdiv As Single = 12.0F
    ''' <summary>
    ''' Reference gain mapped to the outer ring. Gains at or below it are drawn inward by how far
    ''' they fall short of it.
    ''' </summary>
    Dim mymaxgain As Single = 0.0F
    Dim mymgpoint As Integer = 0
    Dim CentreX As Single = 0.0F
    ''' <summary>
    ''' Pixel centre of the plot, recomputed by sizeme on each paint and used by every drawing
    ''' routine.
    ''' </summary>
    Dim CentreY As Single = 0.0F
  
    Dim MyScaledPoints() As Point
    ''' <summary>
    ''' Mirrored copy built by LoadPoints, so the curve covers both halves of the circle.
    ''' </summary>
    Dim MyRawPoints() As PointF
    Dim myarea As myrect
    Dim mylabel As String = "  "
    Dim P As Pen = New Pen(Color.LimeGreen, 1.0F)
    Dim MyPlotColour As Color = Color.Black
    ''' <summary>
    ''' Stays False until LoadPoints runs, which keeps Paintme from scaling or drawing a null point
    ''' array.
    ''' </summary>
    Dim GotPoints As Boolean = False

    Property Text() As String
        Get
            Return mylabel
        End Get
        Set(ByVal Value As String)
            mylabel = Value
        End Set
    End Property

    Property PlotColour() As Color
        Get
            Return MyPlotColour
        End Get
        Set(ByVal Value As Color)
            MyPlotColour = Value
            ' A new pen is built so the next curve drawn by Paintme uses the new colour, at width
            ' 1.
            P = New Pen(MyPlotColour, 1.0F)
        End Set
    End Property

    Property MajorDivRadial() As Single
        Get
            Return majRdiv
        End Get
        Set(ByVal Value As Single)

            ' Values of 1 or less are forced to 1, so the ring step SLFloor / majRdiv stays finite
            ' and the grid loops always advance.
            If Value > 1 Then
                majRdiv = Value
            Else
                majRdiv = 1.0F
            End If
        End Set
    End Property

    Property MajorDivTheta() As Single
        Get
            Return majTdiv
        End Get
        Set(ByVal Value As Single)

            ' Same floor of 1 as the radial divisions, keeping thetadiv = 180 / majTdiv finite and
            ' positive for the spoke and label loops.
            If Value > 1 Then
                majTdiv = Value
            Else
                majTdiv = 1.0F
            End If
        End Set
    End Property

    Property Maxgain() As Single
        Get
            Return mymaxgain
        End Get
        Set(ByVal Value As Single)
            mymaxgain = Value
        End Set
    End Property

    Property MGPoint() As Integer
        Get
            Return mymgpoint
        End Get
        Set(ByVal Value As Integer)
            mymgpoint = Value
        End Set
    End Property

    ''' <summary>
    ''' Insets the canvas by 20 pixels on each side and centres the plot in what is left. The radius
    ''' used elsewhere is half this inner width. For a 440 x 440 canvas at 0,0 this gives a 400-wide
    ''' area, centre 220,220 and radius 200.
    ''' </summary>
    Private Sub sizeme(ByVal canvas As myrect)
        myarea.Top = canvas.Top + 20
        myarea.Left = canvas.Left + 20
        myarea.Height = canvas.Height - 40
        myarea.Width = canvas.Width - 40

        CentreY = myarea.Top + CSng(myarea.Height / 2)
        CentreX = myarea.Left + CSng(myarea.Width / 2)

    End Sub

    ''' <summary>
    ''' Builds 2i+1 raw points from input with upper bound i. The first i inputs are copied as
    ''' given, then the inputs are walked back from i to 0 with each bearing reflected as 360 - Y.
    ''' For three points p0..p2 this gives p0, p1, then p2, p1 and p0 reflected, tracing one side
    ''' and returning down the other.
    ''' </summary>
    Sub LoadPoints(ByVal Mypointsin() As PointF)
        Dim i As Integer
        Dim MyX As Single = 0.0F
        Dim MyY As Single = 0.0F
        Dim j As Integer = 0

        i = Mypointsin.GetUpperBound(0) 'number of points
        ReDim MyRawPoints(i * 2)
        For k As Integer = 0 To i * 2 Step 1
            MyX = Mypointsin(j).X
            ' Up to k = i-1 the index j climbs. At k = i it has reached the last input, which is
            ' emitted only in reflected form.
            If k < i Then
                MyY = Mypointsin(j).Y 'left side gains are actually on the right side
            Else
                MyY = 360.0F - Mypointsin(j).Y 'right side gains are to the left

            End If
            MyRawPoints(k) = New PointF(MyX, MyY)

            ' j turns around at k = i, so the second half reads the inputs in reverse order and
            ' ends at index 0 when k = 2i.
            If k < i Then
                j += 1
            Else
                j -= 1
            End If
        Next
        GotPoints = True
    End Sub

    ''' <summary>
    ''' Converts each raw (gain, bearing) pair to pixel coordinates around CentreX and CentreY,
    ''' using the area and centre set by the latest sizeme call.
    ''' </summary>
    Private Sub scalepoints()
        Dim n As Integer
        Dim x As Single = 0.0F
        Dim y As Single = 0.0F
        Dim r As Single = CSng(myarea.Width / 2)

        n = MyRawPoints.GetUpperBound(0)
        ReDim MyScaledPoints(n)
        For i As Integer = 0 To n
            'scale polar points
            If MyRawPoints(i).X > mymaxgain Then
                y = CSng(CentreY - r * Math.Cos(Math.PI * MyRawPoints(i).Y / 180.0))
                x = CSng(CentreX + r * Math.Sin(Math.PI * MyRawPoints(i).Y / 180.0))
            Else
                ' x becomes the drop below the reference gain, limited to SLFloor so weak points
                ' stop at the floor ring.
                x = Math.Abs(MyRawPoints(i).X - mymaxgain)
                If x > MyOptions.SLFloor Then
                    x = MyOptions.SLFloor
                End If
                If MyOptions.GraphStyleOpt = 0 Then   'logarithmic style graph
                    ' Logarithmic style: radius = r * 0.89^(drop/2). For r = 200 and a drop of 6,
                    ' 0.89^3 is about 0.705, giving about 141 pixels. The radius never reaches the
                    ' centre.
                    x = CSng((Math.Pow(0.89, x / 2.0F)) * r)
                Else
                    ' Linear style: radius falls evenly from r at a drop of 0 to the centre at the
                    ' floor. With floor 40, r = 200 and a drop of 6, (40-6)/40 * 200 = 170.
                    x = CSng((((MyOptions.SLFloor) - x) / MyOptions.SLFloor)) * r
                End If
                y = x
                ' The same radius serves both axes. Subtracting the cosine puts 0 degrees at the
                ' top, and adding the sine turns increasing bearings clockwise.
                y = CSng(CentreY - y * Math.Cos(Math.PI * MyRawPoints(i).Y / 180.0))
                x = CSng(CentreX + x * Math.Sin(Math.PI * MyRawPoints(i).Y / 180.0))
            End If

            MyScaledPoints(i) = New Point(CInt(x), CInt(y))

        Next
    End Sub

    ''' <summary>
    ''' sizeme must run first because the grid, scaling and labels all read myarea and the centre.
    ''' Drawing order puts the grid underneath, then the curve, then the labels on top.
    ''' </summary>
    Sub Paintme(ByVal g As Graphics, ByVal topin As Integer, ByVal leftin As Integer, ByVal heightin As Integer, ByVal Widthin As Integer)
        Dim F As Font = New Font("Arial", 12.0F)
        Dim TextWidth As SizeF = New SizeF
        Dim rr As myrect

        rr.Top = topin
        rr.Left = leftin
        rr.Height = heightin
        rr.Width = Widthin
        sizeme(rr)
        Mydogrid(g) 'draw gridlines
        ' Points are rescaled on every paint, so a resized canvas or changed options take effect
        ' without another LoadPoints call.
        If GotPoints Then scalepoints() 'scale points that were loaded in
        If GotPoints Then g.DrawCurve(P, MyScaledPoints) 'plot the points on the graph

        Gain_Paint(g) 'lastly draw these labels overlaid on the grid
        Angle_Paint(g) 'draws the angles around the edge of the polar plot
        TextWidth = g.MeasureString(mylabel, F)
        ' The title is centred horizontally on the plot centre, 20 pixels below the top of the
        ' inset area.
        g.DrawString(mylabel, F, Brushes.Black, CSng(CentreX - TextWidth.Width / 2), myarea.Top + 20) 'place label

        F.Dispose()
    End Sub

    ''' <summary>
    ''' Rings use the same radius formulas as scalepoints, so a point lands exactly on the ring of
    ''' its drop below the reference gain.
    ''' </summary>
    Private Sub Mydogrid(ByVal g As Graphics)
        'draw gridlines according to rdiv and tdiv values
        Dim NormalGridPen As Pen = New Pen(Color.LightSkyBlue, 1.0F)
        Dim TickPen As Pen = New Pen(Color.LightSlateGray, 1.0F)
        Dim x, y, x2, y2 As Integer

        TickPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot

        Dim thetadiv As Single = 180.0F / majTdiv
        Dim rdiv As Single = MyOptions.SLFloor / majRdiv

        Dim ss As Single
        Dim R As Single = CSng(myarea.Width / 2) '50% of the width of the graphing rectangle

        ' Rings are drawn at drops 0, rdiv, 2*rdiv and so on up to SLFloor. Drop 0 is the outer
        ' ring of radius R.
        For i As Single = 0.0F To MyOptions.SLFloor Step rdiv 'draw R gridlines
            If MyOptions.GraphStyleOpt = 0 Then 'logarithmic style graph
                ss = CSng(((Math.Pow(0.89, i / 2.0F)) * R)) 'so here is the scaling for the gridlines equation
                'increments of rdiv will be in 1/2's of amplitude
            Else 'linear style
                ss = CSng(((MyOptions.SLFloor - i) / MyOptions.SLFloor)) * R
            End If

            g.DrawEllipse(NormalGridPen, New Rectangle(CInt(CentreX - ss), CInt(CentreY - ss), CInt(2.0F * ss), CInt(2.0F * ss)))
        Next
        ' The optional dotted ring sits at a drop of 3 below the reference, using whichever scale
        ' style is active.
        If Globals.MyOptions.Graph3dB Then
            'opt to draw the 3dB circle in the plot
            If MyOptions.GraphStyleOpt = 0 Then
                ss = CSng(((Math.Pow(0.89, 3 / 2.0F)) * R))
            Else
                ss = CSng(((CDbl(MyOptions.SLFloor) - 3.0) / MyOptions.SLFloor)) * R
            End If
            g.DrawEllipse(TickPen, New Rectangle(CInt(CentreX - ss), CInt(CentreY - ss), CInt(2.0F * ss), CInt(2.0F * ss)))
        End If

        For theta As Single = 0.0F To 360.0F - thetadiv Step thetadiv 'draw theta gridlines
            If MyOptions.GraphStyleOpt = 0 Then 'logarithmic style chart
                ' Spokes begin at the radius for a drop of 40 rather than at the centre, and run
                ' out to the outer ring.
                ss = CSng(((Math.Pow(0.89, 40.0F / 2.0F)) * R))
            Else
                ss = CSng(((CDbl(MyOptions.SLFloor) - 40.0) / MyOptions.SLFloor)) * R
            End If
            ' Same angle convention as the points: 0 degrees at the top, clockwise.
            y = CInt(CentreY - (ss * Math.Cos(Math.PI * theta / 180.0)))
            x = CInt(CentreX + (ss * Math.Sin(Math.PI * theta / 180.0)))
            y2 = CInt(CentreY - (R * Math.Cos(Math.PI * theta / 180.0)))
            x2 = CInt(CentreX + (R * Math.Sin(Math.PI * theta / 180.0)))
            g.DrawLine(NormalGridPen, CInt(x), CInt(y), CInt(x2), CInt(y2))

        Next

        NormalGridPen.Dispose() : TickPen.Dispose()
    End Sub

    ''' <summary>
    ''' Writes a negative gain label beside each ring, using the same step and radius formulas as
    ''' Mydogrid so each label matches its ring.
    ''' </summary>
    Private Sub Gain_Paint(ByVal g As Graphics)
        'gain legend
        Dim I, Y, R As Single, MyLegend As String
        Dim F As Font = New Font("Arial", 8.0F)
        Dim Lsize As SizeF = New SizeF
        Dim MyFormat As String = "#0"

        Dim rdiv As Single = MyOptions.SLFloor / majRdiv
        Dim thetadiv As Single = 180.0F / majTdiv

        R = CSng(myarea.Width / 2)

        ' Labels cover 0 to SLFloor dB in rdiv steps, like the rings. They sit on the horizontal
        ' radius left of the centre, at the matching ring radius.
        For I = 0 To MyOptions.SLFloor Step rdiv

            If MyOptions.GraphStyleOpt = 0 Then
                Y = CSng(((Math.Pow(0.89, I / 2.0F)) * R))
            Else 'linear
                Y = CSng((((MyOptions.SLFloor) - I) / MyOptions.SLFloor)) * R
            End If

            ' The "#0" format rounds to whole numbers, so a step of 6.67 yields labels such as -0,
            ' -7 and -13.
            MyLegend = "-" & I.ToString(MyFormat)
            Lsize = g.MeasureString(MyLegend, F)
            ' Each label is centred horizontally on where its ring crosses the horizontal line
            ' left of the centre, with its top edge on that line.
            g.DrawString(MyLegend, F, Brushes.Black, CentreX - Y - Lsize.Width / 2, CentreY)

        Next

        F.Dispose()
    End Sub

    ''' <summary>
    ''' Writes the bearing of each spoke just outside the outer ring, using the same thetadiv as the
    ''' spokes.
    ''' </summary>
    Private Sub Angle_Paint(ByVal g As Graphics)
        Dim theta As Single, R As Single, MyLegend As String
        Dim x, y As Integer
        Dim F As Font = New Font("Arial", 8.0F)
        Dim size As SizeF = New SizeF

        ' A 10-pixel offset beyond the outer ring keeps the labels off the grid.
        R = CSng(myarea.Width / 2) + 10

        Dim thetadiv As Single = 180.0F / majTdiv

        For theta = 0 To 360.0F - thetadiv Step thetadiv 'tick marks around the polar graph
            y = CInt(CentreY - (R * Math.Cos(Math.PI * theta / 180.0)))
            x = CInt(CentreX + (R * Math.Sin(Math.PI * theta / 180.0)))
            MyLegend = Format(theta, "##0")
            size = g.MeasureString(MyLegend, F)
            ' Each label is centred on its computed point, so the offset works at every angle.
            g.DrawString(MyLegend, F, Brushes.Black, CInt(x - size.Width / 2), CInt(y - size.Height / 2))

        Next

        F.Dispose()
    End Sub

End Class

''' <summary>
''' Cartesian chart that clips points to configurable horizontal and vertical limits and draws them
''' over a major/minor grid, with labels in strips to the left and below.
''' </summary>
Public Class XYplot
    Dim majVdiv As Single = 4.0F
    Dim majHdiv As Single = 2.0F
    Dim minVdiv As Single = 10.0F
    Dim minHdiv As Single = 10.0F
    ''' <summary>
    ''' The four limits define the data window. ScalePoints divides by max minus min on each axis.
    ''' </summary>
    Dim maxHval As Single = 100.0F
    Dim maxVval As Single = 100.0F
    Dim minHval As Single = -100.0F
    Dim minVval As Single = -100.0F
    Dim MyScaledPoints() As Point
    Dim MyRawPoints() As PointF

    Dim myvert As myrect
    Dim myhoriz As myrect
    Dim myarea As myrect
    Dim mylabel As String = "  "
    ''' <summary>
    ''' Default width is 2, but setting PlotColour replaces the pen with one of width 1.
    ''' </summary>
    Dim P As Pen = New Pen(Color.LimeGreen, 2.0F)
    Dim MyPlotColour As Color = Color.Black
    Dim GotPoints As Boolean = False

    Property Text() As String
        Get
            Return mylabel
        End Get
        Set(ByVal Value As String)
            mylabel = Value
        End Set
    End Property

    Property PlotColour() As Color
        Get
            Return MyPlotColour
        End Get
        Set(ByVal Value As Color)
            MyPlotColour = Value
            P = New Pen(MyPlotColour, 1.0F)
        End Set
    End Property

    Property MajorDivHoriz() As Single
        Get
            Return majHdiv
        End Get
        Set(ByVal Value As Single)

            If Value > 1 Then
                majHdiv = Value
            Else
                majHdiv = 1.0F
            End If
        End Set
    End Property

    Property MajorDivVertical() As Single
        Get
            Return majVdiv
        End Get
        Set(ByVal Value As Single)

            If Value > 1 Then
                majVdiv = Value
            Else
                majVdiv = 1.0F
            End If
        End Set
    End Property

    Property MinorDivHoriz() As Single
        Get
            Return minHdiv
        End Get
        Set(ByVal Value As Single)

            If Value > 1 Then
                minHdiv = Value
            Else
                minHdiv = 1.0F
            End If
        End Set
    End Property

    Property MinorDivVertical() As Single
        Get
            Return minVdiv
        End Get
        Set(ByVal Value As Single)

            If Value > 1 Then
                minVdiv = Value
            Else
                minVdiv = 1.0F
            End If
        End Set
    End Property

    Property MaxHoriz() As Single
        Get
            Return maxHval
        End Get
        Set(ByVal Value As Single)
            ' The maximum is stored only when it stays above the current minimum. Otherwise the
            ' stored limit is left unchanged, so the scale divisor never becomes zero or negative
            ' through this setter.
            If Value > minHval Then
                maxHval = Value
            Else
                Value = minHval + 100.0F
            End If

        End Set
    End Property

    Property MaxVertical() As Single
        Get
            Return maxVval
        End Get
        Set(ByVal Value As Single)
            If Value > minVval Then
                maxVval = Value
            Else
                Value = minVval + 100.0F
            End If
        End Set
    End Property


    Property MinHoriz() As Single
        Get
            Return minHval
        End Get
        Set(ByVal Value As Single)
            ' Mirrors the maximum setter: a minimum not below the current maximum leaves the
            ' stored limit unchanged.
            If Value < maxHval Then
                minHval = Value
            Else
                Value = maxHval - 100.0F
            End If
        End Set
    End Property

    Property MinVertical() As Single
        Get
            Return minVval
        End Get
        Set(ByVal Value As Single)
            If Value < maxVval Then
                minVval = Value
            Else
                Value = maxVval - 100.0F
            End If
        End Set
    End Property

    ''' <summary>
    ''' Splits the canvas into a left strip 8% wide for vertical labels, a bottom strip 10% high for
    ''' horizontal labels and the plot area above and right. For a 500 x 400 canvas, the plot area
    ''' is 460 x 360, starting 40 pixels in from the left.
    ''' </summary>
    Private Sub sizeme(ByVal canvas As myrect)
        myvert.Width = CInt(canvas.Width * 0.08)
        myvert.Height = canvas.Height
        myvert.Top = canvas.Top
        myvert.Left = canvas.Left

        myhoriz.Top = canvas.Top + CInt(canvas.Height * 0.9)
        myhoriz.Left = canvas.Left + CInt(canvas.Width * 0.08)
        myhoriz.Height = CInt(canvas.Height * 0.1)
        myhoriz.Width = CInt(canvas.Width * 0.92)

        myarea.Top = canvas.Top
        myarea.Left = canvas.Left + CInt(canvas.Width * 0.08)
        myarea.Height = CInt(canvas.Height * 0.9)
        myarea.Width = CInt(canvas.Width * 0.92)
    End Sub

    ''' <summary>
    ''' Copies the points unchanged. Unlike the polar version, no mirroring is done.
    ''' </summary>
    Sub LoadPoints(ByVal Mypointsin() As PointF)
        Dim i As Integer
        Dim MyX As Single = 0.0F
        Dim MyY As Single = 0.0F

        i = Mypointsin.GetUpperBound(0) 'number of points
        ReDim MyRawPoints(i)
        For j As Integer = 0 To i Step 1
            MyX = Mypointsin(j).X
            MyY = Mypointsin(j).Y
            MyRawPoints(j) = New PointF(MyX, MyY)
        Next
        GotPoints = True
    End Sub

    ''' <summary>
    ''' Clamps each point into the limit window, then maps it linearly to pixels, with Y flipped so
    ''' larger values sit higher.
    ''' </summary>
    Private Sub ScalePoints()
        Dim i, j As Integer
        Dim MyX As Single = 0.0F
        Dim MyY As Single = 0.0F
        Dim HorizScaleFactor As Single = CSng(myarea.Width / (maxHval - minHval))
        Dim VertScaleFactor As Single = CSng(myarea.Height / (maxVval - minVval))

        j = MyRawPoints.GetUpperBound(0) 'number of points
        ReDim MyScaledPoints(j)
        For i = 0 To j
            If MyRawPoints(i).X > maxHval Then
                MyX = maxHval
            ElseIf MyRawPoints(i).X < minHval Then
                MyX = minHval
            Else
                MyX = MyRawPoints(i).X
            End If

            If MyRawPoints(i).Y > maxVval Then
                MyY = maxVval
            ElseIf MyRawPoints(i).Y < minVval Then
                MyY = minVval
            Else
                MyY = MyRawPoints(i).Y
            End If
            ' The vertical term simplifies to maxVval - Y. With limits -100..100 and a height of
            ' 360, Y = 50 gives 1.8 * 50 = 90 pixels below the top.
            MyScaledPoints(i) = New Point(myarea.Left + CInt(HorizScaleFactor * (MyX - minHval)), myarea.Top + CInt(VertScaleFactor * (maxVval - minVval - (MyY - minVval))))
        Next
    End Sub

    ''' <summary>
    ''' Same order as the polar version: layout, grid, curve, then labels and a title centred across
    ''' the plot area, 10 pixels from its top.
    ''' </summary>
    Sub Paintme(ByVal g As Graphics, ByVal topin As Integer, ByVal leftin As Integer, ByVal heightin As Integer, ByVal Widthin As Integer)
        Dim F As Font = New Font("Arial", 12.0F)
        Dim TextWidth As SizeF = New SizeF
        Dim rr As myrect

        rr.Top = topin
        rr.Left = leftin
        rr.Height = heightin
        rr.Width = Widthin
        sizeme(rr)
        Mydogrid(g) 'draw gridlines

        If GotPoints Then ScalePoints()
        If GotPoints Then g.DrawCurve(P, MyScaledPoints)

        myhoriz_Paint(g)
        myvert_Paint(g)
        TextWidth = g.MeasureString(mylabel, F)
        g.DrawString(mylabel, F, Brushes.Black, CSng(myarea.Left + myarea.Width / 2 - TextWidth.Width / 2), myarea.Top + 10) 'place label

        F.Dispose()
    End Sub

    ''' <summary>
    ''' Minor lines are drawn first and major lines over them. The solid black border is drawn last
    ''' on each axis so it is not covered by dotted lines.
    ''' </summary>
    Private Sub Mydogrid(ByVal g As Graphics)
        Dim MyMajorDotPen As Pen = New Pen(Color.LightSkyBlue, 2.0F)
        Dim MyMinorDotPen As Pen = New Pen(Color.LightSkyBlue, 1.0F)
        Dim MySolidPen As Pen = New Pen(Color.Black, 2.0F)
        MyMinorDotPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot
        MyMajorDotPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot
        Dim x, y As Single

        ' Minor spacing splits each major division into minor parts. The defaults give 2*10 = 20
        ' columns and 4*10 = 40 rows.
        Dim xdiv As Single = CSng(myarea.Width / (majHdiv * minHdiv))
        Dim ydiv As Single = CSng(myarea.Height / (majVdiv * minVdiv))

        For x = 0 To myarea.Width Step xdiv 'minor vertical lines first
            g.DrawLine(MyMinorDotPen, myarea.Left + x, myarea.Top, myarea.Left + x, myarea.Height + myarea.Top)
        Next

        For y = 0 To myarea.Height Step ydiv 'minor horizontal lines first
            g.DrawLine(MyMinorDotPen, myarea.Left, myarea.Top + y, myarea.Width + myarea.Left, myarea.Top + y)
        Next

        xdiv = CSng(myarea.Width / majHdiv)
        ydiv = CSng(myarea.Height / majVdiv)

        ' Major lines start one division in, because the left and top edges get the solid border
        ' instead.
        For x = xdiv To myarea.Width Step xdiv 'major vertical lines overlaid
            g.DrawLine(MyMajorDotPen, myarea.Left + x, myarea.Top, myarea.Left + x, myarea.Height + myarea.Top)
        Next

        g.DrawLine(MySolidPen, myarea.Left, myarea.Top, myarea.Left, myarea.Height + myarea.Top)
        g.DrawLine(MySolidPen, myarea.Left + myarea.Width, myarea.Top, myarea.Left + myarea.Width, myarea.Height + myarea.Top)

        For y = ydiv To myarea.Height Step ydiv 'major horizontal lines overlaid
            g.DrawLine(MyMajorDotPen, myarea.Left, myarea.Top + y, myarea.Width + myarea.Left, myarea.Top + y)
        Next

        g.DrawLine(MySolidPen, myarea.Left, myarea.Top, myarea.Width + myarea.Left, myarea.Top)
        g.DrawLine(MySolidPen, myarea.Left, myarea.Top + myarea.Height, myarea.Width + myarea.Left, myarea.Top + myarea.Height)

        MyMajorDotPen.Dispose() : MyMinorDotPen.Dispose() : MySolidPen.Dispose()
    End Sub

    ''' <summary>
    ''' Labels each major vertical line with its data value. The number of decimals depends on the
    ''' horizontal span.
    ''' </summary>
    Private Sub myhoriz_Paint(ByVal g As Graphics)
        Dim I, R As Single, MyLabel As String
        Dim MyFormat As String = "##0"
        Dim F As Font = New Font("Arial", 8.0F)
        Dim Lsize As SizeF = New SizeF
        Dim LabelValue, range As Single

        Dim hdiv As Single = myarea.Width / majHdiv
        Dim Vdiv As Single = myarea.Height / majVdiv

        ' Spans under 1 get two decimals and spans under 10 get one, so small ranges do not show
        ' repeated whole numbers.
        range = Math.Abs(maxHval - minHval)
        Select Case range
            Case Is < 1
                MyFormat = "##0.00"
            Case Is < 10
                MyFormat = "##0.0"
            Case Else
                MyFormat = "##0"
        End Select

        R = myarea.Width
        For I = 0 To R Step hdiv

            LabelValue = minHval + I * range / myarea.Width
            MyLabel = LabelValue.ToString(MyFormat)
            Lsize = g.MeasureString(MyLabel, F)
            g.DrawString(MyLabel, F, Brushes.Black, myhoriz.Left + I - Lsize.Width / 2, myhoriz.Top) 'place label

        Next

        F.Dispose()
    End Sub

    ''' <summary>
    ''' Labels each major horizontal line, right-aligned against the edge of the left strip and
    ''' centred vertically on its line.
    ''' </summary>
    Private Sub myvert_Paint(ByVal g As Graphics)
        Dim I, R As Single, MyLabel As String
        Dim F As Font = New Font("Arial", 8.0F)
        Dim Lsize As SizeF = New SizeF
        Dim hdiv, Vdiv As Single

        hdiv = myarea.Width / majHdiv
        Vdiv = myarea.Height / majVdiv
        R = myarea.Height
        For I = 0 To R Step Vdiv

            MyLabel = Format((minVval + (myarea.Height - I) * (maxVval - minVval) / myarea.Height), "##0.0")
            Lsize = g.MeasureString(MyLabel, F)
            g.DrawString(MyLabel, F, Brushes.Black, myvert.Left + myvert.Width - Lsize.Width, myvert.Top + I - Lsize.Height / 2) 'place label

        Next

        F.Dispose()
    End Sub

End Class
