' Draws a labelled schematic of an antenna feed-point matching network onto a caller-supplied
' Graphics, with the computed values added when requested. The Match string chooses which
' schematic is drawn. All geometry is written in a fixed logical space 5115 units wide and 3075
' high. actX and actY scale that space into the Width by Height rectangle placed at Left and Top,
' so every drawing helper (PicLine, PicCircle, DrawArrow45, PicPrint) takes logical coordinates.
' Text goes through a shared cursor, currentX and currentY: paintme sets it before each label, and
' PicPrint moves it down one text line after drawing. paintme reads impedance, frequency and
' dimensions from MyArray(CurAElidx).AYagi, and reads the VSWR, BestXA, Results and AutoAdj values
' that the caller sets on this object beforehand.
Imports System.Drawing.Drawing2D
Public Class matchpic
    ''' <summary>
    ''' Selects the branch in paintme. It must equal one of the Case strings exactly, otherwise
    ''' paintme draws nothing at all.
    ''' </summary>
    Private mymatch As String = "GAMMA"
    ''' <summary>
    ''' Put in front of the title text that every schematic prints at the logical origin.
    ''' </summary>
    Private mylabel As String = "YagiCAD6 N0CALL"
    ''' <summary>
    ''' When True, paintme adds the numeric result blocks above and below the drawing; the diagram
    ''' itself is drawn either way.
    ''' </summary>
    Private myresults As Boolean = False
    ''' <summary>
    ''' When False, the suggested antenna reactance line is printed, but only in the CAP, IND,
    ''' HAIRPIN, TEENOC and GAMMANOC branches; the other branches never read this flag.
    ''' </summary>
    Private myautoadj As Boolean = False
    ''' <summary>
    ''' Device-unit offset of the drawing rectangle, added after scaling in actX and actY, so it
    ''' shifts the picture without resizing it.
    ''' </summary>
    Private mytop As Integer = 0
    Private myleft As Integer = 0
    ''' <summary>
    ''' Device-unit size that the 3075-high, 5115-wide logical space is stretched into. Height is
    ''' also a divisor in PicPrint's line advance, so it must not be zero.
    ''' </summary>
    Private myHeight As Integer = 100
    Private mywidth As Integer = 100
    ''' <summary>
    ''' Displayed exactly as the caller sets it; nothing in this class computes it.
    ''' </summary>
    Private myvswr As Single = 1.0
    Private mybestXA As Single = 0.0

    ''' <summary>
    ''' Text cursor in logical units, shared by paintme and PicPrint. Apart from explicit
    ''' assignments in paintme, only PicPrint's downward advance changes currentY, and nothing
    ''' advances currentX.
    ''' </summary>
    Private currentX As Integer
    Private currentY As Integer
    ''' <summary>
    ''' One font object is reused for every label and every MeasureString, so the measured line
    ''' advance always matches the drawn text.
    ''' </summary>
    Private myfont As New Font("Arial", 8)

    Property Match() As String
        Get
            Return mymatch
        End Get

        Set(ByVal Value As String)
            mymatch = Value
        End Set
    End Property

    Property Label() As String
        Get
            Return mylabel
        End Get

        Set(ByVal Value As String)
            mylabel = Value
        End Set
    End Property
    Property Results() As Boolean
        Get
            Return myresults
        End Get

        Set(ByVal Value As Boolean)
            myresults = Value
        End Set
    End Property
    Property AutoAdj() As Boolean
        Get
            Return myautoadj
        End Get

        Set(ByVal Value As Boolean)
            myautoadj = Value
        End Set
    End Property
    ''' <summary>
    ''' Top, Left, Height and Width describe the target rectangle in the Graphics' own units, not
    ''' the logical 5115 by 3075 space used by the drawing code.
    ''' </summary>
    Property Top() As Integer
        Get
            Return mytop
        End Get

        Set(ByVal Value As Integer)
            mytop = Value
        End Set
    End Property
    Property Left() As Integer
        Get
            Return myleft
        End Get

        Set(ByVal Value As Integer)
            myleft = Value
        End Set
    End Property
    Property Height() As Integer
        Get
            Return myHeight
        End Get

        Set(ByVal Value As Integer)
            myHeight = Value
        End Set
    End Property
    Property Width() As Integer
        Get
            Return mywidth
        End Get

        Set(ByVal Value As Integer)
            mywidth = Value
        End Set
    End Property
    ''' <summary>
    ''' Formatted in paintme with "##.0##", so 1.25 prints as 1.25 and 0.9 prints as .9 with no
    ''' leading zero.
    ''' </summary>
    Property VSWR() As Single
        Get
            Return myvswr
        End Get

        Set(ByVal Value As Single)
            myvswr = Value
        End Set
    End Property
    ''' <summary>
    ''' Printed through Str, which reserves a leading space for the sign of non-negative values, so
    ''' 12.5 appears as " 12.5".
    ''' </summary>
    Property BestXA() As Single
        Get
            Return mybestXA
        End Get

        Set(ByVal Value As Single)
            mybestXA = Value
        End Set
    End Property

    ''' <summary>
    ''' Maps a logical X, where 0 to 5115 spans the full width, to a device X. With Width 500 and
    ''' Left 10, x = 2150 gives 2150*500/5115 = 210.2, which becomes 210 when narrowed to Integer,
    ''' plus 10 = 220. The / operator divides in floating point, and the result is rounded only when
    ''' it is returned as Integer.
    ''' </summary>
    Private Function actX(ByVal x As Integer) As Integer
        Return x * mywidth / 5115 + myleft
    End Function
    ''' <summary>
    ''' Same mapping vertically over 3075 units: with Height 300 and Top 0, y = 1000 gives 97.56,
    ''' which rounds to 98.
    ''' </summary>
    Private Function actY(ByVal y As Integer) As Integer
        Return y * myHeight / 3075 + mytop
    End Function
    ''' <summary>
    ''' Draws the text with its top-left corner at the cursor. It then moves the cursor down by the
    ''' measured text height, converted back into logical units, so consecutive calls stack as lines
    ''' without the caller touching currentY. currentX is left unchanged.
    ''' </summary>
    Private Sub PicPrint(ByRef g As Graphics, ByVal mytext As String)
        'print text in the right place 
        'text at x,y
        'myfont is font/size required arial 8
        Dim mysize As New SizeF(0.0F, 0.0F)

        g.DrawString(mytext, myfont, Brushes.Black, actX(currentX), actY(currentY))
        'work out next line position
        mysize = g.MeasureString(mytext, myfont)
        ' Inverse of actY's scale; Top is not added because this is a distance, not a position.
        ' Example: text 13 units high on a 300-high picture advances currentY by 13*3075/300 =
        ' 133.25, stored as 133.
        currentY = currentY + (mysize.Height * 3075 / myHeight)
    End Sub

    ''' <summary>
    ''' LType picks the primitive. "B" outlines the rectangle with corners (X1,Y1) and (X2,Y2). "BF"
    ''' outlines it and then fills a gray inner rectangle. Any other string, including "", draws a
    ''' straight line. Box width and height are end minus start, and every box call in paintme
    ''' passes the top-left corner first.
    ''' </summary>
    Private Sub PicLine(ByRef g As Graphics, ByVal X1 As Integer, ByVal Y1 As Integer, ByVal X2 As Integer, ByVal Y2 As Integer, ByVal LType As String)
        'create a black pen
        Dim myPen As New Pen(Color.Black, 1.0F)
        Select Case LType
            Case "B"
                'draw black unfilled box
                g.DrawRectangle(myPen, actX(X1), actY(Y1), actX(X2) - actX(X1), actY(Y2) - actY(Y1))
            Case "BF"
                'draw gray filled box with black outline
                g.DrawRectangle(myPen, actX(X1), actY(Y1), actX(X2) - actX(X1), actY(Y2) - actY(Y1))

                ' The fill is inset 2 logical units on each side so the outline shows. At a
                ' 5115-wide picture that is 2 device units. At Width 500 it is about 0.2, so
                ' actX(X1 + 2) can round to the same value as actX(X1). The fill, drawn second,
                ' then starts on the outline's own pixels and paints over them.
                g.FillRectangle(Brushes.Gray, actX(X1 + 2), actY(Y1 + 2), actX(X2 - 2) - actX(X1 + 2), actY(Y2 - 2) - actY(Y1 + 2))
            Case Else
                'draw line
                g.DrawLine(myPen, actX(X1), actY(Y1), actX(X2), actY(Y2))
        End Select

        ' Each helper creates its own pen and disposes it before returning, so no pen outlives a
        ' call.
        myPen.Dispose()
    End Sub
    ''' <summary>
    ''' Every arrowhead is 75 logical units. Case 1 points the head at (x2,y2), and case 2 swaps the
    ''' ends so the head points at (x1,y1). Any other value calls DrawArrow45 both ways, which draws
    ''' the shaft twice. paintme uses 3 for two-headed dimension arrows and 1 for the single heads
    ''' that mark an arm's edges.
    ''' </summary>
    Private Sub doarrow(ByRef g As Graphics, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal e As Integer)
        'do an arrow between points
        'e = 0 is just a line, 1 or 2 is an arrow at one end, else an arrow at each end
        Dim myPen As New Pen(Color.Black, 1.0F)

        Select Case e
            Case 0
                'just a line
                g.DrawLine(myPen, actX(x1), actY(y1), actX(x2), actY(y2))
            Case 1
                DrawArrow45(g, x1, y1, x2, y2, 75)
            Case 2
                DrawArrow45(g, x2, y2, x1, y1, 75)
            Case Else
                DrawArrow45(g, x1, y1, x2, y2, 75)
                DrawArrow45(g, x2, y2, x1, y1, 75)
        End Select



        myPen.Dispose()
    End Sub
    ''' <summary>
    ''' Draws the shaft, then two barbs from (x2,y2). The unit direction (dx,dy) is turned by plus
    ''' and minus 135 degrees. The unscaled forms (-dx-dy, dx-dy) and (dy-dx, -dx-dy) are those
    ''' rotations times the square root of 2. Each barb is therefore about 1.414 times length,
    ''' angled 45 degrees off the shaft and pointing back along it.
    ''' </summary>
    Private Sub DrawArrow45(ByRef g As Graphics, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal length As Integer)
        Dim myPen As New Pen(Color.Black, 1.0F)
        g.DrawLine(myPen, actX(x1), actY(y1), actX(x2), actY(y2))


        ' Compute the arrow's direction vector.
        Dim dx As Single = x2 - x1
        Dim dy As Single = y2 - y1
        ' The endpoints must differ: equal points give mag 0, and the divisions below then produce
        ' non-finite values.
        Dim mag As Single = Math.Sqrt(dx * dx + dy * dy)
        dx /= mag
        dy /= mag

        ' Draw the arrowhead line segments.
        Dim arrow_x, arrow_y As Single

        ' For a shaft pointing right, dx = 1 and dy = 0, so this barb ends at (x2 - 75, y2 + 75)
        ' and the second at (x2 - 75, y2 - 75).
        arrow_x = -dy - dx
        arrow_y = dx - dy
        arrow_x *= length
        arrow_y *= length
        ' Barbs are computed in logical units and scaled afterwards. X scales by Width/5115 and Y
        ' by Height/3075, so the 45 degree angle only holds on screen when Width:Height is close
        ' to 1.66:1.
        g.DrawLine(myPen, actX(x2), actY(y2), actX(CInt(x2 + arrow_x)), actY(CInt(y2 + arrow_y)))

        arrow_x = (dy - dx) * length
        arrow_y = (-dx - dy) * length
        g.DrawLine(myPen, actX(x2), actY(y2), actX(CInt(x2 + arrow_x)), actY(CInt(y2 + arrow_y)))


        myPen.Dispose()
    End Sub
    ''' <summary>
    ''' Draws part of the circle centred at (X1,Y1) with logical radius R, using the scaled bounding
    ''' square of that circle. froma is the start angle and toa is passed to DrawArc as the sweep,
    ''' both in degrees measured clockwise from the positive X axis. With unequal X and Y scaling
    ''' the circle becomes an ellipse.
    ''' </summary>
    Private Sub PicCircle(ByRef g As Graphics, ByVal X1 As Integer, ByVal Y1 As Integer, ByVal R As Integer, ByVal froma As Single, ByVal toa As Single)

        'create a black pen
        Dim myPen As New Pen(Color.Black, 1.0F)

        Dim x As Integer = actX(X1 - R)
        Dim y As Integer = actY(Y1 - R)
        Dim arcwidth As Integer = actX(X1 + R) - x
        Dim archeight As Integer = actY(Y1 + R) - y

        ' paintme passes 0 and -180: start at the rightmost point and sweep 180 degrees
        ' counterclockwise. On the y-down screen that is the upper half.
        g.DrawArc(myPen, x, y, arcwidth, archeight, froma, toa)

        myPen.Dispose()
    End Sub

    ''' <summary>
    ''' Draws the whole picture in one pass: the result text when Results is True, then the title at
    ''' the origin, the antenna impedance Za, and the element and match geometry for Match. Each
    ''' text item sets currentX and currentY itself, so the blocks can be reordered without moving
    ''' anything. Only labels printed back to back rely on PicPrint's advance.
    ''' </summary>
    Public Sub paintme(ByRef g As Graphics)
        Dim myPen As New Pen(System.Drawing.Color.LimeGreen, 1.0F)
        Dim k As String

        With MyArray(CurAElidx).AYagi
            k = Me.mymatch

            ' The branches share one layout. The element bars lie at logical Y 1000 to 1250 within
            ' X 300 to 4300, and the feed terminals are at X 2150 and 2450. The ZLine label sits
            ' below the terminals, and Za is printed at (2670,780), right of the feed gap.
            Select Case k
                Case "CAP"
                    ' The upper values start at Y 205, one line under the title, and stack
                    ' downward through PicPrint's advance. The lower block is placed near the
                    ' bottom at Y 2350.
                    If myresults Then
                        currentX = 0
                        currentY = 205
                        PicPrint(g, "   Zline = " & Format(.ZREQ, "##0.0") & " (Ohms)")
                        PicPrint(g, "   Freq = " & Format(.FREQ, "###0.0##") & " (Mhz)")
                        ' finddrv is given the same AYagi and its result indexes .Elem. That
                        ' element's EDiam passes through int2ext and is shown with up to four
                        ' decimals.
                        PicPrint(g, "   Diam = " & Format(int2ext(.Elem(finddrv(MyArray(CurAElidx).AYagi)).EDiam), "0.0###"))
                        currentX = 0
                        currentY = 2350
                        PicPrint(g, "   C = " & Format(.MCAP, "###0.0##") & " (pF)")
                        PicPrint(g, "   VSWR = " & Format(VSWR, "##.0##"))
                        If Not AutoAdj Then PicPrint(g, "   Suggested Antenna Reactance: " & Str(BestXA))
                    End If
                    currentX = 0
                    currentY = 0
                    PicPrint(g, Label & " Capacitor Match ")

                    'top droop
                    currentX = 2670
                    currentY = 780
                    ' Math.Sign returns -1 only for a negative reactance, which prints as "- J"
                    ' with the magnitude; zero and positive values take the "+ J" branch. Example:
                    ' REALZ 25 and IMAGZ -12.5 print "Za = 25.0 - J 12.5 OHMS".
                    If Math.Sign(.IMAGZ) = -1 Then
                        PicPrint(g, "Za = " & Format(.REALZ, "###0.0#") & " - J " & Format(Math.Abs(.IMAGZ), "###0.##") & " OHMS")
                    Else
                        PicPrint(g, "Za = " & Format(.REALZ, "###0.0#") & " + J " & Format(.IMAGZ, "###0.##") & " OHMS")
                    End If

                    'top line
                    PicLine(g, 300, 1000, 2150, 1250, "BF")
                    ' Together with the box before it, the element is drawn as two gray bars with
                    ' a 300-unit gap between X 2150 and 2450 where the feed joins.
                    PicLine(g, 2450, 1000, 4300, 1250, "BF")
                    'top + cap
                    PicLine(g, 2150, 2000, 2150, 750, "")
                    ' The series capacitor sits above the element. The left lead rises at X 2150
                    ' to Y 750 and crosses to the first plate at 2250, and the right lead leaves
                    ' the second plate at 2350. The plates are 25 units thick and 50 units apart.
                    PicLine(g, 2150, 750, 2250, 750, "")
                    PicLine(g, 2250, 650, 2275, 850, "BF")
                    currentX = 2250
                    currentY = 450
                    ' Caption over the plates, printed at a fixed position above their top edge at
                    ' Y 650.
                    PicPrint(g, "C(pF)")
                    PicLine(g, 2325, 650, 2350, 850, "BF")
                    PicLine(g, 2350, 750, 2450, 750, "")
                    PicLine(g, 2450, 2000, 2450, 750, "")
                    'ZLine
                    currentX = 2150
                    currentY = 2100
                    'labels
                    PicPrint(g, "ZLine")
                    currentX = 2150
                    ' Set explicitly rather than taken from the advance, so the units line lands a
                    ' fixed 200 logical units below ZLine whatever the font height.
                    currentY = 2300
                    PicPrint(g, "(Ohms)")

                Case "IND"
                    ' Same text layout as CAP; the value printed after "L =" is read from .MCAP.
                    If myresults Then
                        currentX = 0
                        currentY = 205
                        PicPrint(g, "   Zline = " & Format(.ZREQ, "##0.0") & " (Ohms)")
                        PicPrint(g, "   Freq = " & Format(.FREQ, "###0.0##") & " (Mhz)")
                        PicPrint(g, "   Diam = " & Format(int2ext(.Elem(finddrv(MyArray(CurAElidx).AYagi)).EDiam), "0.0###"))
                        currentX = 0
                        currentY = 2350
                        PicPrint(g, "   L = " & Format(.MCAP, "###0.0##") & " (uH)")
                        PicPrint(g, "   VSWR = " & Format(VSWR, "##.0##"))
                        If Not AutoAdj Then PicPrint(g, "   Suggested Antenna Reactance: " & Str(BestXA))
                    End If
                    currentX = 0
                    currentY = 0
                    PicPrint(g, Label & "  Inductor Match ")

                    'top droop
                    currentX = 2670
                    currentY = 780
                    If Math.Sign(.IMAGZ) = -1 Then
                        PicPrint(g, "Za = " & Format(.REALZ, "###0.0#") & " - J " & Format(Math.Abs(.IMAGZ), "###0.##") & " OHMS")
                    Else
                        PicPrint(g, "Za = " & Format(.REALZ, "###0.0#") & " + J " & Format(.IMAGZ, "###0.##") & " OHMS")
                    End If

                    'top line
                    PicLine(g, 300, 1000, 2150, 1250, "BF")
                    PicLine(g, 2450, 1000, 4300, 1250, "BF")
                    'top + ind
                    PicLine(g, 2150, 2000, 2150, 740, "")
                    currentX = 2250
                    currentY = 450
                    PicPrint(g, "L(uH)")
                    ' Three upper semicircles of radius 50, centred 100 apart, span X 2150 to 2450
                    ' and join the two feed leads as a coil. The leads stop at Y 740 and the arcs
                    ' rest on Y 750.
                    PicCircle(g, 2200, 750, 50, 0, -180)
                    PicCircle(g, 2300, 750, 50, 0, -180)
                    PicCircle(g, 2400, 750, 50, 0, -180)
                    PicLine(g, 2450, 2000, 2450, 740, "")
                    'ZLine
                    currentX = 2150
                    currentY = 2100
                    'labels
                    PicPrint(g, "ZLine")
                    currentX = 2150
                    currentY = 2300
                    PicPrint(g, "(Ohms)")


                Case "HAIRPIN"
                    ' Besides the shared values, the lower block lists rod diameter, spacing and
                    ' length from MDIAM, MSPACE and MLENGTH, each passed through int2ext. It
                    ' starts higher, at Y 1950, because it can hold up to five lines.
                    If myresults Then
                        currentX = 0
                        currentY = 205
                        PicPrint(g, "   Zline = " & Format(.ZREQ, "##0.0") & " (Ohms)")
                        PicPrint(g, "   Freq = " & Format(.FREQ, "###0.0##") & " (Mhz)")
                        PicPrint(g, "   Diam = " & Format(int2ext(.Elem(finddrv(MyArray(CurAElidx).AYagi)).EDiam), "0.0###"))
                        currentX = 0
                        currentY = 1950
                        PicPrint(g, "   Diam D rod = " & Format(int2ext(.MDIAM), "0.0###"))
                        PicPrint(g, "   Space S = " & Format(int2ext(.MSPACE), "0.0##"))
                        PicPrint(g, "   Length L = " & Format(int2ext(.MLENGTH), "#0.0##"))
                        PicPrint(g, "   VSWR = " & Format(VSWR, "##.0##"))
                        If Not AutoAdj Then PicPrint(g, "   Suggested Antenna Reactance: " & Str(BestXA))
                    End If
                    currentX = 0
                    currentY = 0
                    PicPrint(g, Label & "  Hairpin Match ")

                    'top droop
                    currentX = 2670
                    currentY = 780
                    If Math.Sign(.IMAGZ) = -1 Then
                        PicPrint(g, "Za = " & Format(.REALZ, "###0.0#") & " - J " & Format(Math.Abs(.IMAGZ), "###0.##") & " OHMS")
                    Else
                        PicPrint(g, "Za = " & Format(.REALZ, "###0.0#") & " + J " & Format(.IMAGZ, "###0.##") & " OHMS")
                    End If

                    'top line
                    PicLine(g, 300, 1000, 2150, 1250, "BF")
                    PicLine(g, 2450, 1000, 4300, 1250, "BF")
                    'top + hairpin
                    PicLine(g, 2150, 2000, 2150, 735, "")
                    ' The hairpin is drawn as a loop. It leaves the left terminal for (2850,300),
                    ' runs across to 3150, and comes back down to the right terminal.
                    PicLine(g, 2150, 740, 2850, 300, "")
                    ' The L dimension arrow is the loop's left leg shifted 500 units left, with
                    ' heads at both ends.
                    doarrow(g, 1650, 740, 2350, 300, 3)
                    currentX = 1665
                    currentY = 350
                    PicPrint(g, "L")
                    PicLine(g, 2850, 300, 3150, 300, "")
                    ' Two-headed arrow for the spacing S, drawn at Y 150, above the top of the
                    ' loop.
                    doarrow(g, 3050, 150, 3350, 150, 3)
                    currentX = 3360
                    currentY = 0
                    PicPrint(g, "S")
                    PicLine(g, 3150, 300, 2450, 740, "")
                    currentX = 2800
                    currentY = 500
                    PicPrint(g, "Diam rod")
                    PicLine(g, 2450, 2000, 2450, 735, "")

                    'ZLine
                    currentX = 2150
                    currentY = 2100
                    'labels
                    PicPrint(g, "ZLine")
                    currentX = 2150
                    currentY = 2300
                    PicPrint(g, "(Ohms)")

                Case "FOLDED"
                    ' This lower block has no VSWR or reactance line, as in TEE, GAMMA and OMEGA;
                    ' it starts at Y 1920.
                    If myresults Then
                        currentX = 0
                        currentY = 205
                        PicPrint(g, "   Zline = " & Format(.ZREQ, "##0.0") & " (Ohms)")
                        PicPrint(g, "   Freq = " & Format(.FREQ, "###0.0##") & " (Mhz)")
                        PicPrint(g, "   Diam = " & Format(int2ext(.Elem(finddrv(MyArray(CurAElidx).AYagi)).EDiam), "0.0###"))
                        currentX = 0
                        currentY = 1920
                        PicPrint(g, "   Arm Diam = " & Format(int2ext(.MDIAM), "0.0###"))
                        PicPrint(g, "   Space S = " & Format(int2ext(.MSPACE), "0.0##"))
                        PicPrint(g, "   C = " & Format(.MCAP, "###0.0##") & " (pF)")
                    End If
                    currentX = 0
                    currentY = 0
                    PicPrint(g, Label & "  Folded Dipole Match ")

                    'top droop
                    currentX = 2670
                    currentY = 780
                    If Math.Sign(.IMAGZ) = -1 Then
                        PicPrint(g, "Za = " & Format(.REALZ, "###0.0#") & " - J " & Format(Math.Abs(.IMAGZ), "###0.##") & " OHMS")
                    Else
                        PicPrint(g, "Za = " & Format(.REALZ, "###0.0#") & " + J " & Format(.IMAGZ, "###0.##") & " OHMS")
                    End If

                    'top line
                    PicLine(g, 300, 1000, 4300, 1250, "BF")
                    ' Under the full-length element, two arm bars at Y 1500 to 1600 run from each
                    ' element end to the feed gap. The narrow B boxes at X 300 and 4275 are the
                    ' straps joining arm to element at the outer ends.
                    PicLine(g, 300, 1500, 2150, 1600, "BF")
                    PicLine(g, 300, 1250, 325, 1500, "B")
                    PicLine(g, 2450, 1500, 4300, 1600, "BF")
                    ' The dimension marks here set the pattern that TEE, GAMMA, OMEGA and the NOC
                    ' variants repeat. L arm is a two-headed arrow along Y 2200. D arm is two
                    ' single heads pointing at the arm's top edge (1500) and bottom edge (1600). S
                    ' runs at X 4450 from the element centreline (1125) to the arm centreline
                    ' (1550).
                    doarrow(g, 2450, 2200, 4300, 2200, 3)
                    currentX = 3300
                    currentY = 2200
                    PicPrint(g, "L arm")
                    doarrow(g, 3800, 1350, 3800, 1500, 1)
                    doarrow(g, 3800, 1750, 3800, 1600, 1)
                    currentX = 3600
                    currentY = 1800
                    PicPrint(g, "D arm")
                    PicLine(g, 4275, 1250, 4300, 1500, "B")
                    doarrow(g, 4450, 1125, 4450, 1550, 3)
                    currentX = 4500
                    currentY = 1300
                    PicPrint(g, " S")

                    ' top + fold
                    PicLine(g, 2150, 1700, 2150, 1500, "")
                    ' Each feed lead is broken between Y 1700 and 1750 for a two-plate capacitor,
                    ' one per lead. The plates sit at 1700 to 1725 and 1750 to 1775 and are 200
                    ' units wide.
                    PicLine(g, 2150, 2250, 2150, 1750, "")
                    PicLine(g, 2450, 1700, 2450, 1500, "")
                    PicLine(g, 2450, 2250, 2450, 1750, "")
                    PicLine(g, 2050, 1700, 2250, 1725, "BF")
                    PicLine(g, 2050, 1750, 2250, 1775, "BF")
                    currentX = 1500
                    currentY = 1700
                    PicPrint(g, "C(pF)")
                    PicLine(g, 2350, 1700, 2550, 1725, "BF")
                    PicLine(g, 2350, 1750, 2550, 1775, "BF")
                    currentX = 2600
                    currentY = 1700
                    PicPrint(g, "C(pF)")

                    'ZLine
                    currentX = 2150
                    currentY = 2200
                    'labels
                    PicPrint(g, "ZLine")
                    ' Printed straight after ZLine, so its position comes from PicPrint's advance
                    ' rather than an explicit currentY.
                    PicPrint(g, "(Ohms)")

                Case "TEE"
                    If myresults Then
                        currentX = 0
                        currentY = 205
                        PicPrint(g, "   Zline = " & Format(.ZREQ, "##0.0") & " (Ohms)")
                        PicPrint(g, "   Freq = " & Format(.FREQ, "###0.0##") & " (Mhz)")
                        PicPrint(g, "   Ant. Diam = " & Format(int2ext(.Elem(finddrv(MyArray(CurAElidx).AYagi)).EDiam), "0.0###"))
                        currentX = 0
                        currentY = 1920
                        PicPrint(g, "   Arm Diam = " & Format(int2ext(.MDIAM), "0.0###"))
                        PicPrint(g, "   Space S = " & Format(int2ext(.MSPACE), "0.0##"))
                        PicPrint(g, "   Length L = " & Format(int2ext(.MLENGTH), "#0.0##"))
                        PicPrint(g, "   C = " & Format(.MCAP, "###0.0##") & " (pF)")
                    End If
                    currentX = 0
                    currentY = 0
                    PicPrint(g, Label & " TEE Match ")

                    'top droop
                    currentX = 2670
                    currentY = 780
                    If Math.Sign(.IMAGZ) = -1 Then
                        PicPrint(g, "Za = " & Format(.REALZ, "###0.0#") & " - J " & Format(Math.Abs(.IMAGZ), "###0.##") & " OHMS")
                    Else
                        PicPrint(g, "Za = " & Format(.REALZ, "###0.0#") & " + J " & Format(.IMAGZ, "###0.##") & " OHMS")
                    End If

                    'top line
                    PicLine(g, 300, 1000, 4300, 1250, "BF")
                    ' The tee arms start at X 500 and stop at 4100, short of the element ends,
                    ' with straps at 500 and 4075.
                    PicLine(g, 500, 1500, 2150, 1600, "BF")
                    PicLine(g, 500, 1250, 525, 1500, "B")
                    PicLine(g, 2450, 1500, 4100, 1600, "BF")
                    currentX = 3300
                    currentY = 2200
                    PicPrint(g, "L arm")
                    doarrow(g, 2450, 2200, 4100, 2200, 3)
                    doarrow(g, 3800, 1350, 3800, 1500, 1)
                    doarrow(g, 3800, 1750, 3800, 1600, 1)
                    currentX = 3600
                    currentY = 1800
                    PicPrint(g, "D arm")
                    PicLine(g, 4075, 1250, 4100, 1500, "B")
                    doarrow(g, 4450, 1125, 4450, 1550, 3)
                    currentX = 4500
                    currentY = 1300
                    PicPrint(g, " S")

                    ' top + tee
                    PicLine(g, 2150, 1700, 2150, 1500, "")
                    PicLine(g, 2150, 2250, 2150, 1750, "")
                    PicLine(g, 2450, 1700, 2450, 1500, "")
                    PicLine(g, 2450, 2250, 2450, 1750, "")
                    PicLine(g, 2050, 1700, 2250, 1725, "BF")
                    PicLine(g, 2050, 1750, 2250, 1775, "BF")
                    currentX = 1500
                    currentY = 1700
                    PicPrint(g, "C(pF)")
                    PicLine(g, 2350, 1700, 2550, 1725, "BF")
                    PicLine(g, 2350, 1750, 2550, 1775, "BF")
                    currentX = 2600
                    currentY = 1700
                    PicPrint(g, "C(pF)")

                    'ZLine
                    currentX = 2150
                    currentY = 2200
                    'labels
                    PicPrint(g, "ZLine")
                    PicPrint(g, "(Ohms)")

                Case "GAMMA"
                    If myresults Then
                        currentX = 0
                        currentY = 205
                        PicPrint(g, "   Zline = " & Format(.ZREQ, "##0.0") & " (Ohms)")
                        PicPrint(g, "   Freq = " & Format(.FREQ, "###0.0##") & " (Mhz)")
                        PicPrint(g, "   Ant. Diam = " & Format(int2ext(.Elem(finddrv(MyArray(CurAElidx).AYagi)).EDiam), "0.0###"))
                        currentX = 0
                        currentY = 1920
                        PicPrint(g, "   Arm Diam = " & Format(int2ext(.MDIAM), "0.0###"))
                        PicPrint(g, "   Space S = " & Format(int2ext(.MSPACE), "0.0##"))
                        PicPrint(g, "   Length L = " & Format(int2ext(.MLENGTH), "#0.0##"))
                        PicPrint(g, "   C = " & Format(.MCAP, "###0.0##") & " (pF)")
                    End If
                    currentX = 0
                    currentY = 0
                    PicPrint(g, Label & "  Gamma Match ")

                    'top droop
                    currentX = 2670
                    currentY = 780
                    If Math.Sign(.IMAGZ) = -1 Then
                        PicPrint(g, "Za = " & Format(.REALZ, "###0.0#") & " - J " & Format(Math.Abs(.IMAGZ), "###0.##") & " OHMS")
                    Else
                        PicPrint(g, "Za = " & Format(.REALZ, "###0.0#") & " + J " & Format(.IMAGZ, "###0.##") & " OHMS")
                    End If

                    'top line
                    PicLine(g, 300, 1000, 4300, 1250, "BF")
                    ' Only one arm is drawn, on the right, from the feed gap to the strap at X
                    ' 4075.
                    PicLine(g, 2450, 1500, 4100, 1600, "BF")
                    doarrow(g, 2450, 2200, 4100, 2200, 3)
                    currentX = 3300
                    currentY = 2200
                    PicPrint(g, "L arm")
                    doarrow(g, 3800, 1350, 3800, 1500, 1)
                    doarrow(g, 3800, 1750, 3800, 1600, 1)
                    currentX = 3600
                    currentY = 1800
                    PicPrint(g, "D arm")
                    PicLine(g, 4075, 1250, 4100, 1500, "B")
                    doarrow(g, 4450, 1125, 4450, 1550, 3)
                    currentX = 4500
                    currentY = 1300
                    PicPrint(g, " S")

                    ' top + gamma
                    PicLine(g, 2300, 2250, 2300, 1250, "")
                    ' The left terminal at X 2300 runs straight up to the element's underside at Y
                    ' 1250. The right terminal reaches the arm through the capacitor.
                    PicLine(g, 2450, 1700, 2450, 1500, "")
                    PicLine(g, 2450, 2250, 2450, 1750, "")
                    PicLine(g, 2350, 1700, 2550, 1725, "BF")
                    PicLine(g, 2350, 1750, 2550, 1775, "BF")
                    currentX = 2600
                    currentY = 1700
                    PicPrint(g, "C(pF)")

                    'ZLine
                    currentX = 2150
                    currentY = 2200
                    'labels
                    PicPrint(g, "ZLine")
                    PicPrint(g, "(Ohms)")
                Case "OMEGA"
                    If myresults Then
                        currentX = 0
                        currentY = 205
                        PicPrint(g, "   Zline = " & Format(.ZREQ, "##0.0") & " (Ohms)")
                        PicPrint(g, "   Freq = " & Format(.FREQ, "###0.0##") & " (Mhz)")
                        PicPrint(g, "   Ant. Diam = " & Format(int2ext(.Elem(finddrv(MyArray(CurAElidx).AYagi)).EDiam), "0.0###"))
                        currentX = 0
                        currentY = 1920
                        PicPrint(g, "   Arm Diam = " & Format(int2ext(.MDIAM), "0.0###"))
                        PicPrint(g, "   Space S = " & Format(int2ext(.MSPACE), "0.0##"))
                        PicPrint(g, "   Length L = " & Format(int2ext(.MLENGTH), "#0.0##"))
                        PicPrint(g, "   C1 = " & Format(.MCAP, "###0.0##") & " (pF)")
                        ' Only this branch reads MCAP2.
                        PicPrint(g, "   C2 = " & Format(.MCAP2, "###0.0##") & " (pF)")
                    End If
                    currentX = 0
                    currentY = 0
                    PicPrint(g, Label & " Omega Match ")

                    'top droop
                    currentX = 2670
                    currentY = 780
                    If Math.Sign(.IMAGZ) = -1 Then
                        PicPrint(g, "Za = " & Format(.REALZ, "###0.0#") & " - J " & Format(Math.Abs(.IMAGZ), "###0.##") & " OHMS")
                    Else
                        PicPrint(g, "Za = " & Format(.REALZ, "###0.0#") & " + J " & Format(.IMAGZ, "###0.##") & " OHMS")
                    End If

                    'top line
                    PicLine(g, 300, 1000, 4300, 1250, "BF")
                    ' top + omega
                    PicLine(g, 2450, 1250, 2450, 1330, "")
                    ' The second capacitor C2 joins the element underside at Y 1250 to the arm top
                    ' at Y 1500, at X 2450. Its leads are broken between 1330 and 1420 for plates
                    ' 30 units thick with a 30-unit gap.
                    PicLine(g, 2450, 1500, 2450, 1420, "")
                    PicLine(g, 2350, 1330, 2550, 1360, "BF")
                    PicLine(g, 2350, 1390, 2550, 1420, "BF")
                    currentX = 2600
                    currentY = 1300
                    PicPrint(g, "C2(pF)")

                    PicLine(g, 2450, 1500, 4100, 1600, "BF")
                    currentX = 3300
                    currentY = 2200
                    PicPrint(g, "L arm")
                    doarrow(g, 2450, 2200, 4100, 2200, 3)
                    doarrow(g, 3800, 1350, 3800, 1500, 1)
                    doarrow(g, 3800, 1750, 3800, 1600, 1)
                    currentX = 3600
                    currentY = 1800
                    PicPrint(g, "D arm")
                    PicLine(g, 4075, 1250, 4100, 1500, "B")
                    doarrow(g, 4450, 1125, 4450, 1550, 3)
                    currentX = 4500
                    currentY = 1300
                    PicPrint(g, " S")

                    'omega + C1
                    PicLine(g, 2300, 2250, 2300, 1250, "")
                    ' From here down the drawing matches GAMMA: C1 in the right lead, and the left
                    ' lead rising to the element at X 2300.
                    PicLine(g, 2450, 1700, 2450, 1500, "")
                    PicLine(g, 2450, 2250, 2450, 1750, "")
                    PicLine(g, 2350, 1700, 2550, 1725, "BF")
                    PicLine(g, 2350, 1750, 2550, 1775, "BF")
                    currentX = 2600
                    currentY = 1700
                    PicPrint(g, "C1(pF)")

                    'ZLine
                    currentX = 2150
                    currentY = 2200
                    'labels
                    PicPrint(g, "ZLine")
                    PicPrint(g, "(Ohms)")
                Case "DIRECT"

                    ' This branch prints VSWR but never the suggested reactance, whatever AutoAdj
                    ' is.
                    If myresults Then
                        currentX = 0
                        currentY = 205
                        PicPrint(g, "   Zline = " & Format(.ZREQ, "##0.0") & " (Ohms)")
                        PicPrint(g, "   Freq = " & Format(.FREQ, "###0.0##") & " (Mhz)")
                        PicPrint(g, "   Diam = " & Format(int2ext(.Elem(finddrv(MyArray(CurAElidx).AYagi)).EDiam), "0.0###"))
                        currentX = 0
                        currentY = 2350
                        PicPrint(g, "   VSWR = " & Format(VSWR, "##.0##"))
                    End If
                    currentX = 0
                    currentY = 0
                    PicPrint(g, Label & " Direct Connection ")

                    'top droop
                    currentX = 2670
                    currentY = 780
                    If Math.Sign(.IMAGZ) = -1 Then
                        PicPrint(g, "Za = " & Format(.REALZ, "###0.0#") & " - J " & Format(Math.Abs(.IMAGZ), "###0.##") & " OHMS")
                    Else
                        PicPrint(g, "Za = " & Format(.REALZ, "###0.0#") & " + J " & Format(.IMAGZ, "###0.##") & " OHMS")
                    End If

                    'top line
                    PicLine(g, 300, 1000, 2150, 1250, "BF")
                    PicLine(g, 2450, 1000, 4300, 1250, "BF")
                    'top + direct
                    PicLine(g, 2150, 2000, 2150, 1000, "")
                    ' Both leads run straight up through the split element bars to Y 1000, with no
                    ' matching part drawn.
                    PicLine(g, 2450, 2000, 2450, 1000, "")
                    'ZLine
                    currentX = 2150
                    currentY = 2100
                    'labels
                    PicPrint(g, "ZLine")
                    currentX = 2150
                    currentY = 2300
                    PicPrint(g, "(Ohms)")

                Case "TEENOC"
                    If myresults Then
                        currentX = 0
                        currentY = 205
                        PicPrint(g, "   Zline = " & Format(.ZREQ, "##0.0") & " (Ohms)")
                        PicPrint(g, "   Freq = " & Format(.FREQ, "###0.0##") & " (Mhz)")
                        PicPrint(g, "   Ant. Diam = " & Format(int2ext(.Elem(finddrv(MyArray(CurAElidx).AYagi)).EDiam), "0.0###"))
                        currentX = 0
                        currentY = 1920
                        PicPrint(g, "   Arm Diam = " & Format(int2ext(.MDIAM), "0.0###"))
                        PicPrint(g, "   Space S = " & Format(int2ext(.MSPACE), "0.0##"))
                        PicPrint(g, "   Length L = " & Format(int2ext(.MLENGTH), "#0.0##"))
                        PicPrint(g, "   VSWR = " & Format(VSWR, "##.0##"))
                        If Not AutoAdj Then PicPrint(g, "   Suggested Antenna Reactance: " & Str(BestXA))
                    End If
                    currentX = 0
                    currentY = 0
                    PicPrint(g, Label & " TEE No C Match ")

                    'top droop
                    currentX = 2670
                    currentY = 780
                    If Math.Sign(.IMAGZ) = -1 Then
                        PicPrint(g, "Za = " & Format(.REALZ, "###0.0#") & " - J " & Format(Math.Abs(.IMAGZ), "###0.##") & " OHMS")
                    Else
                        PicPrint(g, "Za = " & Format(.REALZ, "###0.0#") & " + J " & Format(.IMAGZ, "###0.##") & " OHMS")
                    End If

                    'top line
                    PicLine(g, 300, 1000, 4300, 1250, "BF")
                    PicLine(g, 500, 1500, 2150, 1600, "BF")
                    PicLine(g, 500, 1250, 525, 1500, "B")
                    PicLine(g, 2450, 1500, 4100, 1600, "BF")
                    currentX = 3300
                    currentY = 2200
                    PicPrint(g, "L arm")
                    doarrow(g, 2450, 2200, 4100, 2200, 3)
                    doarrow(g, 3800, 1350, 3800, 1500, 1)
                    doarrow(g, 3800, 1750, 3800, 1600, 1)
                    currentX = 3600
                    currentY = 1800
                    PicPrint(g, "D arm")
                    PicLine(g, 4075, 1250, 4100, 1500, "B")
                    doarrow(g, 4450, 1125, 4450, 1550, 3)
                    currentX = 4500
                    currentY = 1300
                    PicPrint(g, " S")

                    ' top + No C tee
                    PicLine(g, 2150, 1700, 2150, 1500, "")
                    ' Without capacitors each lead is continuous, drawn as two segments that meet
                    ' at Y 1700.
                    PicLine(g, 2150, 2250, 2150, 1700, "")
                    PicLine(g, 2450, 1700, 2450, 1500, "")
                    PicLine(g, 2450, 2250, 2450, 1700, "")

                    'ZLine
                    currentX = 2150
                    currentY = 2200
                    'labels
                    PicPrint(g, "ZLine")
                    PicPrint(g, "(Ohms)")

                Case "GAMMANOC"
                    If myresults Then
                        currentX = 0
                        currentY = 205
                        PicPrint(g, "   Zline = " & Format(.ZREQ, "##0.0") & " (Ohms)")
                        PicPrint(g, "   Freq = " & Format(.FREQ, "###0.0##") & " (Mhz)")
                        PicPrint(g, "   Ant. Diam = " & Format(int2ext(.Elem(finddrv(MyArray(CurAElidx).AYagi)).EDiam), "0.0###"))
                        currentX = 0
                        currentY = 1920
                        PicPrint(g, "   Arm Diam = " & Format(int2ext(.MDIAM), "0.0###"))
                        PicPrint(g, "   Space S = " & Format(int2ext(.MSPACE), "0.0##"))
                        PicPrint(g, "   Length L = " & Format(int2ext(.MLENGTH), "#0.0##"))
                        PicPrint(g, "   VSWR = " & Format(VSWR, "##.0##"))
                        If Not AutoAdj Then PicPrint(g, "   Suggested Antenna Reactance: " & Str(BestXA))
                    End If
                    currentX = 0
                    currentY = 0
                    PicPrint(g, Label & " Gamma No C Match ")

                    'top droop
                    currentX = 2670
                    currentY = 780
                    If Math.Sign(.IMAGZ) = -1 Then
                        PicPrint(g, "Za = " & Format(.REALZ, "###0.0#") & " - J " & Format(Math.Abs(.IMAGZ), "###0.##") & " OHMS")
                    Else
                        PicPrint(g, "Za = " & Format(.REALZ, "###0.0#") & " + J " & Format(.IMAGZ, "###0.##") & " OHMS")
                    End If

                    'top line
                    PicLine(g, 300, 1000, 4300, 1250, "BF")
                    PicLine(g, 2450, 1500, 4100, 1600, "BF")

                    currentX = 3300
                    currentY = 2200
                    PicPrint(g, "L arm")
                    doarrow(g, 2450, 2200, 4100, 2200, 3)
                    doarrow(g, 3800, 1350, 3800, 1500, 1)
                    doarrow(g, 3800, 1750, 3800, 1600, 1)
                    currentX = 3600
                    currentY = 1800
                    PicPrint(g, "D arm")
                    PicLine(g, 4075, 1250, 4100, 1500, "B")
                    doarrow(g, 4450, 1125, 4450, 1550, 3)
                    currentX = 4500
                    currentY = 1300
                    PicPrint(g, " S")

                    ' top + No C gamma
                    PicLine(g, 2300, 2250, 2300, 1250, "")
                    ' Same leads as GAMMA, with no capacitor plates and no break.
                    PicLine(g, 2450, 1700, 2450, 1500, "")
                    PicLine(g, 2450, 2250, 2450, 1700, "")

                    'ZLine
                    currentX = 2150
                    currentY = 2200
                    'labels
                    PicPrint(g, "ZLine")
                    PicPrint(g, "(Ohms)")

                ' Any other Match string draws nothing, not even the title.
                Case Else
                    'do nothing yet
            End Select
        End With
        myPen.Dispose()
    End Sub
End Class
