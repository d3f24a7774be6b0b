''' <summary>
''' A form that draws one set of plots to three targets: the on-screen PlotArea panel, a printed
''' page, and a 640x480 bitmap copied to the clipboard. Each target runs the same sequence: centre
''' the window title and Heading at the top, moving a running vertical offset down, then split the
''' remaining space by PlotType. In that space it calls Paintme on XY1-XY4 or PPlot1-PPlot2, and in
''' polar mode adds two caption lines built from the public gain and beamwidth fields. The caller
''' sets up the plot objects, PlotType, Heading and those fields. setsweep stores a private copy of
''' the sweep data, and the CSV export reads only that copy, so it must be called before exporting.
''' </summary>
Public Class genplot

    Public XY1 As New XYplot        'Used for X-Y plot and Polar Plot setup
    Public XY2 As New XYplot
    Public XY4 As New XYplot
    Public XY3 As New XYplot
    'I moved the polar plot to a user control object for simplicity
    Public PPlot1 As New PolarPlot
    Public PPlot2 As New PolarPlot
    ''' <summary>
    ''' Chooses the layout in every render path: 0 draws XY1-XY4 as a two by two grid, 1 stacks XY1
    ''' over XY2 at full width, and 2 puts PPlot1 and PPlot2 side by side with caption text below.
    ''' </summary>
    Public PlotType As Integer  '0 = X-Y, 1 = X-Y, 2 = Polar
    Public BeamE As Single = Single.Parse(0)
    Public BeamH As Single = Single.Parse(0)
    Public MaxGain As Single = Single.Parse(0)
    ''' <summary>
    ''' Only used in polar captions, where MGPoint * SSize gives the angle shown; for example
    ''' MGPoint 45 with SSize 2 prints 90 Degrees.
    ''' </summary>
    Public MGPoint As Single = Single.Parse(0)
    Public SSize As Single = Single.Parse(1)
    Public Freq As Single = Single.Parse(1)
    Public Heading As String = "Set the Heading" 'Used to set title for plot - set calling program
    ''' <summary>
    ''' Sizes mydata to the input's upper bounds and copies each Single one by one, so later changes
    ''' to the caller's array do not reach the export. An input with upper bounds of -1 leaves
    ''' mydata empty and the loops do nothing.
    ''' </summary>
    Public Sub setsweep(ByVal sweepin(,) As Single)
        Dim i, j As Integer
        ReDim mydata(sweepin.GetUpperBound(0), sweepin.GetUpperBound(1))

        For i = 0 To sweepin.GetUpperBound(0)
            For j = 0 To sweepin.GetUpperBound(1)
                mydata(i, j) = sweepin(i, j)
            Next
        Next
    End Sub
    ''' <summary>
    ''' The variable i is the running vertical position in pixels, starting at 0. Text is centred by
    ''' taking half the panel width minus half the measured text width; for example a 600 wide panel
    ''' and 200 wide text gives PlotArea.Left + 200.
    ''' </summary>
    Private Sub PlotArea_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PlotArea.Paint
        'This should have a common method to create the data and labels for all plot types - Later
        Dim myhght, mywidth, i As Integer
        Dim g As Graphics
        Dim myfont As New Font("Arial", 12)
        Dim msize As New Font("Arial", 10)
        Dim s As String = ""
        Dim msize2d As SizeF = New SizeF


        g = e.Graphics
        i = 0
        msize2d = g.MeasureString(MyBase.Text, myfont)      'Print the title at the top of the page
        g.DrawString(Text, myfont, System.Drawing.Brushes.Black, PlotArea.Left + CSng((PlotArea.Width / 2) - (msize2d.Width / 2)), i)
        ' The measured Single height plus a 1 pixel gap is rounded into the Integer offset, so the
        ' heading starts just below the title.
        i = i + msize2d.Height + 1
        msize2d = g.MeasureString(Heading, myfont)      'Print the heading below that 
        g.DrawString(Heading, myfont, System.Drawing.Brushes.Black, PlotArea.Left + CSng((PlotArea.Width / 2) - (msize2d.Width / 2)), i)
        i = i + msize2d.Height + 1


        Select Case PlotType 'Do the recalculates on a change of plot type
            Case 0
                ' Splits the height left under the titles into two rows, with each column half the
                ' width less 20. For a 600x440 panel with i = 40 this gives cells 200 high and 280
                ' wide, with tops at 40 and 240 and left edges at 10 and 310. Paintme always
                ' receives the vertical offset before the horizontal one.
                myhght = (PlotArea.Height - i) / 2
                mywidth = PlotArea.Width / 2 - 20
                XY1.Paintme(g, i, 10, myhght, mywidth)
                XY2.Paintme(g, myhght + i, 10, myhght, mywidth)
                XY3.Paintme(g, i, PlotArea.Width / 2 + 10, myhght, mywidth)
                XY4.Paintme(g, myhght + i, PlotArea.Width / 2 + 10, myhght, mywidth)
            Case 1 'xy gain and vswr
                'do the method calls
                myhght = (PlotArea.Height - i) / 2
                mywidth = PlotArea.Width - 10
                XY1.Paintme(g, i, PlotArea.Left, myhght, mywidth)
                XY2.Paintme(g, myhght + i, PlotArea.Left, myhght, mywidth)
            Case 2
                ' Polar cells are square, with the side set to half the panel width so that two
                ' fit across. Their size does not depend on the height left under the titles.
                myhght = PlotArea.Width / 2
                mywidth = myhght
                PPlot1.Paintme(g, i, PlotArea.Left, myhght, mywidth)  'Polar plot
                PPlot2.Paintme(g, i, PlotArea.Left + mywidth, myhght, mywidth)
                ' Moves the offset past the squares so the frequency and beamwidth line starts
                ' under the plots.
                i = i + myhght

                s = "Frequency = " & Format(Freq, "##0.##") & " MHz, " & " 3dB Beamwidths; E = " & Format(BeamE, "##0.#") & " Degrees, " & "H = " & Format(BeamH, "##0.#") & " Degrees"
                msize2d = g.MeasureString(s, msize)
                g.DrawString(s, msize, System.Drawing.Brushes.Black, PlotArea.Left + CSng((PlotArea.Width / 2) - (msize2d.Width / 2)), i)
                i = i + msize2d.Height + 1

                ' With gainopt 0 the maximum gain is shown in dBd by subtracting dBi2dBd from
                ' MaxGain. If MaxGain were 8.15 and dBi2dBd 2.15, the text would show 6 dBd. Any
                ' other gainopt shows MaxGain unchanged as dBi.
                If MyOptions.gainopt = 0 Then 'dbd by default
                    s = "Gain Relative to Maximum Gain of " & Format(MaxGain - dBi2dBd, "#0.##") & "dBd" & " at " & Format(MGPoint * SSize, "##0.#") & " Degrees"
                Else ' DBi
                    s = "Gain Relative to Maximum Gain of " & Format(MaxGain, "#0.##") & "dBi" & " at " & Format(MGPoint * SSize, "##0.#") & " Degrees"
                End If

                msize2d = g.MeasureString(s, msize)
                g.DrawString(s, msize, System.Drawing.Brushes.Black, PlotArea.Left + CSng((PlotArea.Width / 2) - (msize2d.Width / 2)), i)
        End Select


        ' The fonts are created on each paint and released here. The Graphics object is not
        ' disposed because it belongs to the paint event.
        myfont.Dispose() : msize.Dispose()
    End Sub
    ''' <summary>
    ''' Filled only by setsweep and read only by the CSV export; the plot objects are drawn from
    ''' their own state.
    ''' </summary>
    Private mydata(,) As Single
    Private Sub genplot_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim s As String = ""
        s = My.Application.Info.Title & " " _
            & My.Application.Info.Version.Major.ToString & "." & _
            My.Application.Info.Version.Minor.ToString & "." & _
            My.Application.Info.Version.Build.ToString

        s = s & "   " & My.Application.Info.Copyright
        Me.Text = s

    End Sub
    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        ' Sets OK before closing so a caller that opened the form with ShowDialog sees a normal
        ' close.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    ''' <summary>
    ''' Kept as a field so the same settings object is given to PrintDocument1 on each print.
    ''' </summary>
    Private PrintPageSettings As New _
      System.Drawing.Printing.PageSettings()

    Private PrintFont As New Font("Courier New", 12)
    Private Sub PrintToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintToolStripMenuItem.Click
        Try
            ' Assigned before the dialog so the dialog and the PrintPage handler both read the
            ' same page settings.
            PrintDocument1.DefaultPageSettings = PrintPageSettings

            ' Send the Document to the Dialog Box
            ' to select the printer and number of copies.
            PrintDialog1.Document = PrintDocument1

            ' When user clicks the Print Button in the Dialog Box
            ' then print.
            If PrintDialog1.ShowDialog() = _
                Windows.Forms.DialogResult.OK Then
                ' Trigger PrintPage
                PrintDocument1.Print()
            End If

        Catch ex As Exception
            ' Any failure while showing the dialog or printing is reported in a message box
            ' instead of leaving the handler.
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Works out the printable area as the paper size minus the margins, in the page settings'
    ''' units. It then uses the same layout as the screen, shifted by the left margin and started at
    ''' the top margin. HasMorePages is never set, so each print produces a single page.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Dim myhght, mywidth, i As Integer
        Dim g As Graphics
        Dim myfont As New Font("Arial", 12)
        Dim msize2d As SizeF = New SizeF
        Dim msize As New Font("Arial", 10)
        Dim s As String = ""
        Dim PageHeight As Integer
        Dim PageWidth As Integer
        Dim PageMargin As Integer
        Dim ym As Integer
        With PrintDocument1.DefaultPageSettings
            PageHeight = .PaperSize.Height - .Margins.Top - .Margins.Bottom
            PageWidth = .PaperSize.Width - .Margins.Left - .Margins.Right
            PageMargin = .Margins.Left

            ym = .Margins.Top
        End With
        ' In landscape the height and width are swapped so that the layout uses the long side as
        ' its width.
        If PrintDocument1.DefaultPageSettings.Landscape Then
            Dim Temp As Integer
            Temp = PageHeight
            PageHeight = PageWidth
            PageWidth = Temp
        End If

        g = e.Graphics
        ' Starts the text at the top margin instead of 0, so the titles sit inside the printable
        ' area.
        i = ym
        msize2d = g.MeasureString(MyBase.Text, myfont)
        g.DrawString(Text, myfont, System.Drawing.Brushes.Black, PageMargin + CSng((PageWidth / 2) - (msize2d.Width / 2)), i)
        i = i + msize2d.Height + 1
        msize2d = g.MeasureString(Heading, myfont)
        g.DrawString(Heading, myfont, System.Drawing.Brushes.Black, PageMargin + CSng((PageWidth / 2) - (msize2d.Width / 2)), i)
        i = i + msize2d.Height + 1


        Select Case PlotType 'Do the recalculates on a change of plot type
            Case 0
                myhght = (PageHeight - i) / 2
                mywidth = CSng(PageWidth / 2) - 20
                XY1.Paintme(g, i, PageMargin, myhght, mywidth)
                XY2.Paintme(g, myhght + i, PageMargin, myhght, mywidth)
                ' The right-hand column starts at half the printable width plus the left margin,
                ' matching the left column's margin offset.
                XY3.Paintme(g, i, CSng(PageWidth / 2) + PageMargin, myhght, mywidth)
                XY4.Paintme(g, myhght + i, CSng(PageWidth / 2) + PageMargin, myhght, mywidth)
            Case 1 'xy gain and vswr
                'do the method calls
                myhght = (PageHeight - i) / 2

                mywidth = PageWidth - 10
                XY1.Paintme(g, i, PageMargin, myhght, mywidth)
                XY2.Paintme(g, myhght + i, PageMargin, myhght, mywidth)
            Case 2
                ' Printed polar squares are half the printable width less 20, so two fit across
                ' the page.
                myhght = CSng(PageWidth / 2) - 20
                mywidth = myhght
                PPlot1.Paintme(g, i, PageMargin, myhght, mywidth)  'Polar plot
                PPlot2.Paintme(g, i, PageMargin + mywidth, myhght, mywidth)
                i = i + myhght
                s = "Frequency = " & Format(Freq, "##0.##") & " MHz, " & " 3dB Beamwidths; E = " & Format(BeamE, "##0.#") & " Degrees, " & "H = " & Format(BeamH, "##0.#") & " Degrees"
                msize2d = g.MeasureString(s, msize)
                g.DrawString(s, msize, System.Drawing.Brushes.Black, PageMargin + CSng((PageWidth / 2) - (msize2d.Width / 2)), i)
                i = i + msize2d.Height + 1

                If MyOptions.gainopt = 0 Then 'dbd by default
                    s = "Gain Relative to Maximum Gain of " & Format(MaxGain - dBi2dBd, "#0.##") & "dBd" & " at " & Format(MGPoint * SSize, "##0.#") & " Degrees"
                Else ' DBi
                    s = "Gain Relative to Maximum Gain of " & Format(MaxGain, "#0.##") & "dBi" & " at " & Format(MGPoint * SSize, "##0.#") & " Degrees"
                End If

                msize2d = g.MeasureString(s, msize)
                g.DrawString(s, msize, System.Drawing.Brushes.Black, PageMargin + CSng((PageWidth / 2) - (msize2d.Width / 2)), i)
                i = i + msize2d.Height + 1
        End Select
        'end of print routine
        myfont.Dispose() : msize.Dispose()
    End Sub
    ''' <summary>
    ''' Renders the screen layout into a fixed 640x480 bitmap using bitmap dimensions and a left
    ''' offset of 10. The result does not depend on the window size.
    ''' </summary>
    Private Sub CopyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToolStripMenuItem.Click
        'Created a duplicate of plot area in graphics and then Send the selected plot to the clipboard
        ' based on the plot type currently located in plottype,then copy that bitmap to the clipboard
        Dim myhght, mywidth, i As Integer
        'create a bitmap to send to the clipboarad and draw it there. 
        Dim mybmp As New Bitmap(640, 480, System.Drawing.Imaging.PixelFormat.Format32bppArgb)
        Dim g As Graphics
        Dim gr As Graphics = Graphics.FromImage(mybmp)
        Dim myfont As New Font("Arial", 12)
        Dim msize As New Font("Arial", 10)
        Dim s As String = ""
        Dim msize2d As SizeF = New SizeF

        ' Fills the bitmap with white first, because a new 32bpp ARGB bitmap is transparent and
        ' the black text would otherwise have no background.
        gr.FillRectangle(System.Drawing.Brushes.White, 0, 0, mybmp.Width, mybmp.Height)
        g = gr
        i = 0
        msize2d = g.MeasureString(MyBase.Text, myfont)      'Print the title at the top of the page
        g.DrawString(Text, myfont, System.Drawing.Brushes.Black, mybmp.Width / 2 - msize2d.Width / 2, i)
        i = i + msize2d.Height + 1
        msize2d = g.MeasureString(Heading, myfont)      'Print the heading below that
        g.DrawString(Heading, myfont, System.Drawing.Brushes.Black, mybmp.Width / 2 - msize2d.Width / 2, i)
        i = i + msize2d.Height + 1

        Select Case PlotType 'Do the recalculates on a change of plot type
            Case 0
                ' With i = 40 each row is 220 high and each column 300 wide, so the right column
                ' starts at 330.
                myhght = (mybmp.Height - i) / 2
                mywidth = CSng(mybmp.Width / 2) - 20
                XY1.Paintme(g, i, 10, myhght, mywidth)
                XY2.Paintme(g, myhght + i, 10, myhght, mywidth)
                XY3.Paintme(g, i, CSng(mybmp.Width / 2) + 10, myhght, mywidth)
                XY4.Paintme(g, myhght + i, CSng(mybmp.Width / 2) + 10, myhght, mywidth)
            Case 1 'xy gain and vswr

                myhght = (mybmp.Height - i) / 2
                mywidth = mybmp.Width - 10
                XY1.Paintme(g, i, 10, myhght, mywidth)
                XY2.Paintme(g, myhght + i, 10, myhght, mywidth)
            Case 2
                ' Each polar square is 640 / 2 - 20 = 300. The second one starts at x 310, so
                ' together they cover 10 to 610.
                myhght = (mybmp.Width / 2) - 20
                mywidth = myhght
                PPlot1.Paintme(g, i, 10, myhght, mywidth)  'Polar plot
                PPlot2.Paintme(g, i, 10 + mywidth, myhght, mywidth)
                i = i + myhght
                s = "Frequency = " & Format(Freq, "##0.##") & " MHz, " & " 3dB Beamwidths; E = " & Format(BeamE, "##0.#") & " Degrees, " & "H = " & Format(BeamH, "##0.#") & " Degrees"
                msize2d = g.MeasureString(s, msize)
                g.DrawString(s, msize, System.Drawing.Brushes.Black, mybmp.Width / 2 - msize2d.Width / 2, i)
                i = i + msize2d.Height + 1

                If MyOptions.gainopt = 0 Then 'dbd by default
                    s = "Gain Relative to Maximum Gain of " & Format(MaxGain - dBi2dBd, "#0.##") & "dBd" & " at " & Format(MGPoint * SSize, "##0.#") & " Degrees"
                Else ' DBi
                    s = "Gain Relative to Maximum Gain of " & Format(MaxGain, "#0.##") & "dBi" & " at " & Format(MGPoint * SSize, "##0.#") & " Degrees"
                End If

                msize2d = g.MeasureString(s, msize)
                g.DrawString(s, msize, System.Drawing.Brushes.Black, mybmp.Width / 2 - msize2d.Width / 2, i)
                i = i + msize2d.Height + 1
        End Select
        ' Passing True asks the clipboard to keep the image after the application exits.
        Clipboard.SetDataObject(mybmp, True)
        gr.Dispose() : myfont.Dispose() : msize.Dispose()
    End Sub
    ''' <summary>
    ''' An empty name from GetSaveToFile cancels the export. The header line and the mydata columns
    ''' written both depend on PlotType, and each row of mydata becomes one line.
    ''' </summary>
    Private Sub ExportMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportMenuItem.Click

        Dim myfile As String
        Dim mystr As String = ""

        myfile = GetSaveToFile("*.CSV", "Specify File to Create")
        If myfile = "" Then Exit Sub
        Try
            ' Always uses file number 1; the Catch block closes that same number.
            FileOpen(1, myfile, OpenMode.Output)
            Select Case PlotType
                Case 0  'RCF xy plots
                    mystr = "X , Gain, F/B , ZR , ZI"
                Case 1
                    mystr = "Freq , Gain, VSWR"
                Case 2
                    mystr = "Angle , E Gain, H Gain"
            End Select
            Printcr(1, mystr)
            For i = 0 To mydata.GetUpperBound(0)
                Select Case PlotType
                    Case 0  'RCF xy plots
                        mystr = C2D(mydata(i, 0).ToString) & "," & C2D(mydata(i, 1).ToString) & "," & C2D(mydata(i, 2).ToString) & "," _
                        & C2D(mydata(i, 3).ToString) & "," & C2D(mydata(i, 4).ToString)
                    Case 1
                        ' The VSWR field comes from column 6, not column 2, so sweep data for this
                        ' type needs at least seven columns.
                        mystr = C2D(mydata(i, 0).ToString) & "," & C2D(mydata(i, 1).ToString) & "," & C2D(mydata(i, 6).ToString)
                    Case 2
                        mystr = C2D(mydata(i, 0).ToString) & "," & C2D(mydata(i, 1).ToString) & "," & C2D(mydata(i, 2).ToString)
                End Select
                Printcr(1, mystr)
            Next
            FileClose(1)
        Catch ex As Exception
            ' Closing here as well releases the file when a write or a bounds error stops the loop
            ' partway through.
            FileClose(1)
            MsgBox(ex.Message)
        End Try


    End Sub
    ''' <summary>
    ''' Leaves the form alone while minimized and holds it to at least 630x440. It then repaints
    ''' PlotArea so the paint handler recomputes the layout from the new size. Setting Height or
    ''' Width here raises Resize again, and that second pass finds the size already in range.
    ''' </summary>
    Private Sub resizeme()

        If Me.WindowState = FormWindowState.Minimized Then Exit Sub

        If Me.Height < 440 Then Me.Height = 440          'minimum size
        If Me.Width < 630 Then Me.Width = 630

        PlotArea.Refresh()

    End Sub
    ''' <summary>
    ''' Every resize goes through resizeme, so the minimum size and the repaint apply to any size
    ''' change.
    ''' </summary>
    Private Sub genplot_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        resizeme()
    End Sub

End Class
