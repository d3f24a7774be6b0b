''' <summary>
''' Runs a genetic optimisation of the currently selected Yagi against one to three frequency ranges
''' and lets the user accept the best result. Load seeds the ranges around fin and marks every
''' element of the current Yagi as variable in genetics.CVarProf. Begin checks the inputs, copies
''' the ranges into ffrm, fto and acr, populates the world on the first run only, then hands off to
''' the DipBackWork worker, which judges and breeds NumGen generations. Each progress report updates
''' the fitness table and the finish estimate, completion re-enables the controls, and OK copies
''' genetics.YagiWorld(0) back into Globals.MyArray. Timer1 flashes the abort button while a run is
''' active.
''' </summary>
Public Class OWAform
    Dim StartTime As Date
    Dim MySpan As TimeSpan
    Dim togo As TimeSpan
    Dim AvgGenHrs As Double
    Dim EstHrs As Double
    Dim EstTime As Date
    Dim NumGen As Integer
    ''' <summary>
    ''' ffrm, fto and acr are declared with bound 3, so each has four slots; BeginBut_Click only
    ''' fills slots 0 to 2, slot 0 is always active and acr(3) is never set, so it stays False.
    ''' </summary>
    Dim ffrm(3) As Single
    Dim fto(3) As Single
    Dim acr(3) As Boolean
    ''' <summary>
    ''' Centre frequency that Yag6Algos.GetFreqFrom and GetFreqTo use to seed each range; the caller
    ''' can set it through myfreq before showing the form, otherwise it stays 144.
    ''' </summary>
    Dim fin As Single = 144
    Dim flasher As Boolean = False
    Property myfreq() As Single
        Get
            Return fin
        End Get
        Set(ByVal value As Single)
            fin = value
        End Set
    End Property

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        'send back result 
        Yag6Algos.copyYagi(genetics.YagiWorld(0), Globals.MyArray(Globals.CurAElidx).AYagi)
        ' The elements are sorted before nec2bcalc, so the calculation and
        ' Yagicad6.LoadItemsDirect both see the sorted copy.
        Yag6Algos.BubbleSortElems(Globals.MyArray(Globals.CurAElidx).AYagi)

        Yagicad6.unsaved(True)

        Yag6Algos.nec2bcalc(Globals.MyArray(Globals.CurAElidx).AYagi)
        Yagicad6.LoadItemsDirect()
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub OWAform_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Set the Title Copyright and display the Version
        Dim Title As String = ""

        Title += My.Application.Info.Title + " "
        Title += My.Application.Info.Version.Major.ToString + "."
        Title += My.Application.Info.Version.Minor.ToString + "."
        Title += My.Application.Info.Version.Build.ToString
        Title += "   " + My.Application.Info.Copyright()
        Me.Text = Title
        FFromTB1.Value = Yag6Algos.GetFreqFrom(fin)
        FToTB1.Value = Yag6Algos.GetFreqTo(fin)
        Result1.Text = " "
        Result2.Text = " "
        TimeToGo.Text = " "
        BeginBut.Text = "Begin"
        topten.Enabled = False
        AbortBut.Enabled = False
        showranges()
        genetics.NewGenLoad()
        ' Sizes CVarProf to one entry per element, indices 0 to Noel-1; with Noel of zero the
        ' array is empty and the loop below does nothing.
        ReDim genetics.CVarProf(0 To Globals.MyArray(Globals.CurAElidx).AYagi.Noel - 1)
        For i = 0 To Globals.MyArray(Globals.CurAElidx).AYagi.Noel - 1
            genetics.CVarProf(i).SetEV(True)
        Next
        GroupBox1.Enabled = True
        AbortBut.Enabled = False

    End Sub

    Private Sub BeginBut_Click(sender As Object, e As EventArgs) Handles BeginBut.Click


        ' Only a strictly lower To value is rejected, so equal From and To values pass as a
        ' single-frequency range.
        If FToTB1.Value < FFromTB1.Value Then
            MsgBox("The To Frequency must be higher than the From Frequency", vbCritical, "YagiCAD")
            Exit Sub
        End If
        If R2CB.Checked Then
            If FToTB2.Value < FFromTB2.Value Then
                MsgBox("In the Second Range the To Frequency must be higher than the From Frequency", vbCritical, "YagiCAD")
                Exit Sub
            End If
        End If
        If R3CB.Checked Then
            If FToTB3.Value < FFromTB3.Value Then
                MsgBox("In the Third Range the To Frequency must be higher than the From Frequency", vbCritical, "YagiCAD")
                Exit Sub
            End If
        End If
        If genetics.badyagi Then

            MsgBox("The Seed Yagi contains elements which are too close, or has a boom length greater than the current limit", vbCritical, "YagiCAD")
            Exit Sub
        End If

        fto(0) = FToTB1.Value
        ffrm(0) = FFromTB1.Value
        acr(0) = True
        ' When a range is unchecked, its old ffrm and fto values stay in place, and acr alone
        ' marks the range as unused.
        If R2CB.Checked Then
            acr(1) = True
            fto(1) = FToTB2.Value
            ffrm(1) = FFromTB2.Value
        Else
            acr(1) = False
        End If
        If R3CB.Checked Then
            acr(2) = True
            fto(2) = FToTB3.Value
            ffrm(2) = FFromTB3.Value
        Else
            acr(2) = False
        End If
        NumGen = NumGenNum.Value
        DoneBar.Maximum = NumGen
        DoneBar.Minimum = 0
        DoneBar.Step = 1
        DoneBar.Value = 0
        topten.Enabled = False
        GroupBox1.Enabled = False
        TimeToGo.Text = "Estimating time to finish..."
        AbortBut.Enabled = True
        Timer1.Enabled = True
        ' Only the first run populates the world. The label becomes Continue only after a run
        ' completes without cancel or error, and later runs breed on from the existing world.
        ' StartTime is set on each run, so the elapsed times and estimates count from this one.
        StartTime = Now
        If BeginBut.Text = "Begin" Then
            Result1.Text = " Doing Initial Calculations"
            Result2.Text = " This takes considerable time Please Wait..."
            genetics.PopulateWorld()
            If genetics.Cancer Then
                MsgBox("Something went wrong and this batch went cancerous, if repeated try different values", vbCritical, "YagiCAD")
                ShowWorking(False)
                GroupBox1.Enabled = True
                AbortBut.Enabled = False
                Exit Sub
            End If
            genetics.Startupflag = True

        End If
        ' The argument 0 is not read by DoWork; progress is reported as the generation number,
        ' which matches DoneBar.Maximum = NumGen.
        DipBackWork.RunWorkerAsync(0)
        ShowWorking(True)

    End Sub

    Private Sub topten_Click(sender As Object, e As EventArgs) Handles topten.Click
        genetics.SaveTopTen()

    End Sub

    Private Sub ConfigBut_Click(sender As Object, e As EventArgs) Handles ConfigBut.Click
        Dim GO As New GenOptions

        ' The options are saved only when GenOptions closes with OK; a cancelled dialog leaves the
        ' saved settings untouched.
        If GO.ShowDialog() = Windows.Forms.DialogResult.OK Then genetics.NewGenSave()

    End Sub

    Private Sub R2CB_CheckedChanged(sender As Object, e As EventArgs) Handles R2CB.CheckedChanged
        If R2CB.Checked Then
            ' Checking the box always reseeds the range from fin and overwrites earlier edits;
            ' unchecking only disables the boxes.
            FFromTB2.Value = Yag6Algos.GetFreqFrom(fin)
            FToTB2.Value = Yag6Algos.GetFreqTo(fin)
        End If
        showranges()

    End Sub
    Private Sub showranges()
        If R2CB.Checked Then
            FFromTB2.Enabled = True
            FToTB2.Enabled = True
        Else
            FFromTB2.Enabled = False
            FToTB2.Enabled = False
        End If
        If R3CB.Checked Then
            FFromTB3.Enabled = True
            FToTB3.Enabled = True
        Else
            FFromTB3.Enabled = False
            FToTB3.Enabled = False
        End If
    End Sub

    Private Sub R3CB_CheckedChanged(sender As Object, e As EventArgs) Handles R3CB.CheckedChanged
        If R3CB.Checked Then
            FFromTB3.Value = Yag6Algos.GetFreqFrom(fin)
            FToTB3.Value = Yag6Algos.GetFreqTo(fin)
        End If
        showranges()

    End Sub

    Private Sub DipBackWork_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles DipBackWork.DoWork
        Dim worker As System.ComponentModel.BackgroundWorker = CType(sender, System.ComponentModel.BackgroundWorker)

        Dim i As Integer
        ' do the work here

        i = 0
        ' Judges the world once with True before breeding; ReportProgress(0) then sends this step
        ' to the estimate branch in ProgressChanged.
        genetics.Judgement(fto, ffrm, acr, True)

        worker.ReportProgress(i)
        For i = 1 To NumGen
            ' Once cancellation is pending, each remaining pass only sets e.Cancel and skips
            ' breeding, so the loop runs out quickly and the worker completes as cancelled.
            If worker.CancellationPending = True Then
                e.Cancel = True
            Else
                genetics.BreedEm()
                If genetics.Cancer Then
                    MsgBox("Something went wrong and this batch went cancerous, if repeated try different values", vbCritical, "YagiCAD")
                    ' RunWorkerCompleted sees Cancer and sets the button back to Begin, so the
                    ' next run populates a new world.
                    Exit Sub
                End If

                genetics.Judgement(fto, ffrm, acr, False)

                worker.ReportProgress(i)
            End If
        Next i

    End Sub

    Private Sub DipBackWork_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles DipBackWork.ProgressChanged
        DoneBar.Value = e.ProgressPercentage
        ' The first report assumes the initial judgement costs one full-world pass and that each
        ' generation costs BreedSize/WorldSize of that. For example, 0.1 h with NumGen 50,
        ' BreedSize 20 and WorldSize 100 gives 0.1 × (1 + 50 × 20 / 100) = 1.1 h.
        If e.ProgressPercentage < 1 Then
            ' Startupflag goes True after PopulateWorld and back to False here, at the first
            ' report of a run that populated the world.
            genetics.Startupflag = False
            MySpan = Now.Subtract(StartTime)  'time to do 1 generation

            AvgGenHrs = MySpan.TotalHours
            EstHrs = AvgGenHrs * (1 + (NumGen * genetics.BreedSize / genetics.WorldSize))   'time for all generations
            EstTime = StartTime.AddHours(EstHrs) ' time to completion

            Result1.Text = "Initial Fitness = " & Format(genetics.YagiFit(0, 0), "###.####")
            Result2.Text = "Best Fitness = " & Format(genetics.MaxFitness, "###.####") & " At Generation " & Str(e.ProgressPercentage)
            heading.Text = " FIT    RL   GAIN  SLR    FB  MAXSL No.SL "
            ' The seven YagiFit(0, n) columns follow the order of the heading line, with each
            ' value formatted and then passed through Fit25.
            Details.Text = Yag6Algos.Fit25(genetics.YagiFit(0, 0).ToString("0.000 ")) + Yag6Algos.Fit25(genetics.YagiFit(0, 1).ToString("#0.00 ")) + Yag6Algos.Fit25(genetics.YagiFit(0, 2).ToString("#0.00 ")) + Yag6Algos.Fit25(genetics.YagiFit(0, 3).ToString("##0.0 ")) + Yag6Algos.Fit25(genetics.YagiFit(0, 4).ToString("#0.00 ")) + Yag6Algos.Fit25(genetics.YagiFit(0, 5).ToString("##0.0 ")) + Yag6Algos.Fit25(genetics.YagiFit(0, 6).ToString("  00  "))

            togo = EstTime.Subtract(Now)
            TimeToGo.Text = "Estimated Time to Go " & togo.TotalMinutes.ToString("###0.## Mins") & " Finishing at " & Format(EstTime, "")
        Else
            Result2.Text = " Best Fitness = " & Format(genetics.MaxFitness, "###.####") & " After Generation " & Str(e.ProgressPercentage)
            ' Later generations add one line at the end of Details by putting the caret at the end
            ' and replacing the empty selection, instead of rebuilding the whole text.
            Details.SelectionStart = Details.Text.Length
            Details.SelectedText = Environment.NewLine + Yag6Algos.Fit25(genetics.YagiFit(0, 0).ToString("0.000 ")) + Yag6Algos.Fit25(genetics.YagiFit(0, 1).ToString("#0.00 ")) + Yag6Algos.Fit25(genetics.YagiFit(0, 2).ToString("#0.00 ")) + Yag6Algos.Fit25(genetics.YagiFit(0, 3).ToString("##0.0 ")) + Yag6Algos.Fit25(genetics.YagiFit(0, 4).ToString("#0.00 ")) + Yag6Algos.Fit25(genetics.YagiFit(0, 5).ToString("##0.0 ")) + Yag6Algos.Fit25(genetics.YagiFit(0, 6).ToString("  00  "))
            Details.Focus()
            MySpan = Now.Subtract(StartTime)  'time to do generations so far
            ' Averages the elapsed time over the generations done so far and scales it to NumGen.
            ' For example, 0.5 h after generation 10 of 50 gives 0.05 × 50 = 2.5 h after
            ' StartTime; the average also includes the initial judgement.
            AvgGenHrs = MySpan.TotalHours / e.ProgressPercentage
            EstHrs = AvgGenHrs * (NumGen)
            EstTime = StartTime.AddHours(EstHrs)
            togo = EstTime.Subtract(Now)
            TimeToGo.Text = "Estimated Time to Go " & togo.TotalMinutes.ToString("###0.## Mins") & " Finishing at " & Format(EstTime, "")

        End If

    End Sub

    Private Sub DipBackWork_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles DipBackWork.RunWorkerCompleted
        ShowWorking(False)
        ' Checked in order: error, then cancel, then Cancer, then success. Only a clean finish
        ' relabels the button Continue, so a cancelled first run still repopulates next time, and
        ' a cancelled continued run still breeds on.
        If (e.Error IsNot Nothing) Then
            MessageBox.Show(e.Error.Message)
        ElseIf e.Cancelled Then
            TimeToGo.Text = " Cancelled at " & Now.Subtract(StartTime).TotalMinutes.ToString("###0.##") & " Minutes"
        ElseIf genetics.Cancer Then
            BeginBut.Text = "Begin"
        Else
            TimeToGo.Text = "Total Time Elapsed " & Now.Subtract(StartTime).TotalMinutes.ToString("###0.##") & " Minutes"
            BeginBut.Text = "Continue"
            DoneBar.Value = NumGen
        End If
        GroupBox1.Enabled = True
        ' Saving the top ten is enabled after every kind of completion, including errors and
        ' cancels.
        topten.Enabled = True
        AbortBut.Enabled = False


    End Sub

    Private Sub AbortBut_Click(sender As Object, e As EventArgs) Handles AbortBut.Click
        ' Disabling the button means CancelAsync is only requested once; the Waiting label stays
        ' until the completed handler calls ShowWorking(False).
        AbortBut.Enabled = False
        AbortBut.Text = "Waiting"
        DipBackWork.CancelAsync()

    End Sub

    Private Sub ShowWorking(ByVal state As Boolean)
        If state Then
            AbortBut.Text = "AbortRun"
            Timer1.Enabled = True
        Else
            AbortBut.Text = "Completed"
            ' Resets the colour because Timer1 may have stopped on its GreenYellow phase.
            AbortBut.BackColor = System.Windows.Forms.Control.DefaultBackColor
            Timer1.Enabled = False
        End If

    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick

        ' flasher holds the current phase, so each tick swaps the abort button between its default
        ' colour and GreenYellow.
        If flasher Then
            flasher = False
            AbortBut.BackColor = System.Windows.Forms.Control.DefaultBackColor
        Else
            flasher = True
            AbortBut.BackColor = Color.GreenYellow
        End If

    End Sub

    Private Sub VarDiagBut_Click(sender As Object, e As EventArgs) Handles VarDiagBut.Click
        ' VarDiag is opened modally, so the user cannot return to this form until it closes.
        VarDiag.ShowDialog()

    End Sub
End Class
