' Evolves a population of Yagi designs by genetic search, seeded from the current array yagi in
' MyArray(CurAElidx). PopulateWorld fills YagiWorld with mutated copies. Judgement scores each
' member into YagiFit and sorts the world best-first. BreedEm then overwrites every slot from
' BreedSize upward with crossovers of the top BreedSize members, so Judgement must run before each
' BreedEm. The LVal switches, targets and weights are module-wide state, loaded by NewGenLoad,
' written by NewGenSave, and read throughout scoring and mutation. Element layouts that overlap
' are respaced by FixYagiSpacing.
Option Strict Off

Imports System.Math
Module genetics
    ''' <summary>
    ''' Upper index of the population arrays, so WorldSize must stay at or below 300 or indexing
    ''' YagiWorld and YagiFit fails.
    ''' </summary>
    Private Const MaxWorldSize As Integer = 300

    ''' <summary>
    ''' Population; slot 0 holds the unmutated current yagi after PopulateWorld, and after each sort
    ''' holds the best-scoring member.
    ''' </summary>
    Public YagiWorld(MaxWorldSize) As Yagi
    ''' <summary>
    ''' Per-member scores: column 0 is the weighted fitness; columns 1 to 6 hold averaged return
    ''' loss, gain, SLR, FB, max SL and NSL, in the order Judgement fills them.
    ''' </summary>
    Public YagiFit(MaxWorldSize, 6) As Single
    ''' <summary>
    ''' Reference values in the same column layout as YagiFit; slot 0 is always forced to 1, and
    ''' slots 1 to 6 feed the Judge functions as the baseline.
    ''' </summary>
    Public RefYagiFit(6) As Single

    Public WorldSize As Integer
    Public BreedSize As Integer
    Public MutLevel As Integer
    Public MutVar As Integer
    Public RLWeight As Single
    Public GainWeight As Single
    Public SLRWeight As Single
    Public MaxSLWeight As Single
    Public FBWeight As Single
    Public NSLWeight As Single
    Public MyZo As Single

    ''' <summary>
    ''' Highest allowed element position; it is enforced only while BLLVal is 0, both when mutating
    ''' positions and when respacing.
    ''' </summary>
    Public MyBoomLim As Single '29-6-2016 in this record, to save space.
    'new 27/7/2017
    Public GTarget As Single, FBTarget As Single, RLTarget As Single, MSLTarget As Single
    ''' <summary>
    ''' Each target pairs with an LVal switch below. In Judgement, a switch of 1 clips the measured
    ''' value at the target before averaging, and 0 zeroes fitness once the average passes the
    ''' target. Any other value leaves the target unused.
    ''' </summary>
    Public ASLTarget As Single, NSLTarget As Single
    '29/6/2016
    Public GLVal As Integer  'low = 0, high = 1, unimportant = 2
    Public FBLVal As Integer
    Public RLLVal As Integer
    Public MSLLVal As Integer
    Public ASLLVal As Integer
    Public NSLLVal As Integer
    ''' <summary>
    ''' Boom limit switch; only the value 0 makes MyBoomLim a hard cap on element positions.
    ''' </summary>
    Public BLLVal As Integer

    ''' <summary>
    ''' When True, JudgeGain and JudgeRL give a member that is below the reference a negative score
    ''' rather than a score just under 1. It also allows Judgement to copy the reference from member
    ''' 0.
    ''' </summary>
    Public NormToCurrent As Boolean = True
    ''' <summary>
    ''' Together with NormToCurrent, this lets Judgement take member 0's averaged results as the
    ''' reference values.
    ''' </summary>
    Public Startupflag As Boolean = True
    ''' <summary>
    ''' Set by BreedEm when a child still overlaps after repeated respacing; cleared at the start of
    ''' PopulateWorld.
    ''' </summary>
    Public Cancer As Boolean = False


    ''' <summary>
    ''' Best fitness seen since the last full Judgement; it is reset only when FullPart is True.
    ''' </summary>
    Public MaxFitness As Single
    ''' <summary>
    ''' Per-element flags saying which genes (length, position, P1, P2) may vary; sized from the
    ''' current yagi's element count when the module initialises.
    ''' </summary>
    Public CVarProf(MyArray(CurAElidx).AYagi.Noel - 1) As ElementVars

    ''' <summary>
    ''' Seeds the population: member 0 is an untouched copy of the current yagi, and members 1 to
    ''' WorldSize are copies whose variable genes are each mutated once. Slot 0 therefore acts as
    ''' the reference for Judgement.
    ''' </summary>
    Public Sub PopulateWorld()

        copyYagi(MyArray(CurAElidx).AYagi, YagiWorld(0))

        Cancer = False

        For Idx = 1 To WorldSize
            copyYagi(MyArray(CurAElidx).AYagi, YagiWorld(Idx))
            With YagiWorld(Idx)
                For ElIDX = 0 To .Noel - 1
                    Dim mindist As Single
                    mindist = 2 * .Elem(ElIDX).EDiam
                    ' Length mutation keeps the new value at or above twice the element diameter,
                    ' so a draw below that floor leaves the length unchanged.
                    If CVarProf(ElIDX).ElenV Then
                        .Elem(ElIDX).ELength = MMutate(.Elem(ElIDX).ELength, .FREQ, mindist)
                    End If
                    If CVarProf(ElIDX).EPosnV Then
                        ' The first element's position is pinned to 0 instead of mutated, which
                        ' keeps position 0 as the boom origin.
                        If ElIDX = 0 Then
                            .Elem(ElIDX).EPosn = 0
                        Else ' ElIDX <> 0 Then
                            Dim maxdist As Single
                            ' For the last element there is no upper neighbour, so the cap is the
                            ' boom limit minus the diameter only if it is already past the limit
                            ' under BLLVal 0. Otherwise the 100000 bound leaves it effectively
                            ' free.
                            If ElIDX + 1 >= .Noel Then
                                If (.Elem(ElIDX).EPosn > MyBoomLim) And (BLLVal = 0) Then
                                    maxdist = MyBoomLim - .Elem(ElIDX).EDiam
                                Else
                                    maxdist = 100000

                                End If
                            Else
                                ' Upper bound keeps this element one diameter short of the next
                                ' element's El edge, so a mutation cannot push it into its
                                ' neighbour.
                                maxdist = GetEdges(.Elem(ElIDX + 1)).El - .Elem(ElIDX + 1).EDiam
                            End If
                            ' Lower bound sits one diameter beyond the previous element's Eh edge;
                            ' a draw outside the window keeps the old position.
                            mindist = GetEdges(.Elem(ElIDX - 1)).Eh + .Elem(ElIDX - 1).EDiam
                            .Elem(ElIDX).EPosn = MMutate(.Elem(ElIDX).EPosn, .FREQ, mindist, maxdist)
                        End If
                    End If
                    ' mindist is reset here because the position branch above overwrote it with a
                    ' neighbour-based bound.
                    mindist = 2 * .Elem(ElIDX).EDiam
                    ' POpts decides how many extra parameters this element type carries: 1 mutates
                    ' P1 only, 2 mutates P1 and P2, and any other value mutates neither.
                    Select Case POpts(YagiWorld(Idx).Elem(ElIDX).EType)
                        Case 1
                            If CVarProf(ElIDX).P1V Then
                                YagiWorld(Idx).Elem(ElIDX).P1 = MMutate(.Elem(ElIDX).P1, .FREQ, mindist)

                            End If
                        Case 2
                            If CVarProf(ElIDX).P1V Then
                                YagiWorld(Idx).Elem(ElIDX).P1 = MMutate(.Elem(ElIDX).P1, .FREQ, mindist)
                            End If
                            If CVarProf(ElIDX).P2V Then
                                YagiWorld(Idx).Elem(ElIDX).P2 = MMutate(.Elem(ElIDX).P2, .FREQ, mindist)
                            End If
                    End Select
                Next
            End With
            ' Elements are reordered after mutation, before the overlap check, since badyagi2 and
            ' FixYagiSpacing work on neighbouring indices.
            BubbleSortElems(YagiWorld(Idx))
            'should check for rubbish yagis here and modify them before returning.

            If badyagi2(YagiWorld(Idx)) Then
                ' Only one respacing pass is made here, unlike BreedEm, which retries.
                YagiWorld(Idx) = FixYagiSpacing(YagiWorld(Idx))
            End If

        Next
    End Sub

    ''' <summary>
    ''' Returns the index of an element whose span overlaps element testel, or -1 if none does. When
    ''' several overlap, the last index checked wins. Callers only test whether the result is
    ''' non-negative.
    ''' </summary>
    Private Function BadPos(ByRef yagin As Yagi, ByVal testel As Integer) As Integer
        BadPos = -1
        Dim testz As WireEdges
        Dim testk As WireEdges
        testz = GetEdges(yagin.Elem(testel))
        For idx = 0 To yagin.Noel - 1
            If idx <> testel Then
                testk = GetEdges(yagin.Elem(idx))
                ' This is the standard span overlap test, with El and Eh as the ends of each span.
                ' For example, spans 1..3 and 2..5 overlap because 1 <= 5 and 3 >= 2, while 1..3
                ' and 4..5 do not because 3 < 4.
                If (testz.El <= testk.Eh) And (testz.Eh >= testk.El) Then BadPos = idx
            End If
        Next
        ' The tested element is clamped to MyBoomLim after the overlap scan, so the clamp does not
        ' affect this call's result.
        If (yagin.Elem(testel).EPosn > MyBoomLim) And BLLVal = 0 Then yagin.Elem(testel).EPosn = MyBoomLim

    End Function

    ''' <summary>
    ''' True when any element of the current array yagi overlaps another; the whole list is scanned,
    ''' with no early exit.
    ''' </summary>
    Public Function badyagi() As Boolean
        ' looks at current yagi to find bad elements that overlap or are below 0 m 
        badyagi = False

        For ElIDX = 0 To MyArray(CurAElidx).AYagi.Noel - 1
            If BadPos(MyArray(CurAElidx).AYagi, ElIDX) >= 0 Then
                badyagi = True
            End If
        Next

    End Function

    ''' <summary>
    ''' Same overlap scan as badyagi, but run on the yagi passed in; PopulateWorld and BreedEm use
    ''' it to decide when to respacing.
    ''' </summary>
    Public Function badyagi2(ByVal yagin As Yagi) As Boolean
        ' looks at current yagi to find bad elements that overlap or are below 0 m 
        badyagi2 = False

        For ElIDX = 0 To yagin.Noel - 1
            If BadPos(yagin, ElIDX) >= 0 Then badyagi2 = True


        Next

    End Function


    ''' <summary>
    ''' Scores members into YagiFit and sorts the world. With FullPart it scores everyone and resets
    ''' MaxFitness; otherwise it scores only the bred slots from BreedSize upward and keeps parent
    ''' scores. Each member's results are averaged over up to three active bands, clipped or vetoed
    ''' against targets, then combined as a weighted mean of the Judge ratios.
    ''' </summary>
    Public Sub Judgement(ByRef FHigh() As Single, ByRef FLow() As Single, ByRef active() As Boolean, ByRef FullPart As Boolean)
        'active is an array of active bands that are used in the judging, high and low between.
        Dim Idx, Jdx As Integer
        Dim Gain, FB, AvRL, SLR, MaxSL, NSL As Single
        Dim mynecgen() As GenericInfo = New GenericInfo(2) {}
        Dim FSteps As FRange

        Dim cfreq As Integer
        Dim myRL As Single


        Dim accum As Integer = 0
        Dim startat As Integer
        ' Partial judging relies on BreedEm having rewritten only slots BreedSize to WorldSize, so
        ' earlier scores are still valid.
        If FullPart Then
            startat = 0
            MaxFitness = 0
        Else
            startat = BreedSize
        End If
        'Target Frequency checking.


        FSteps.FFROM = FLow(0)
        FSteps.FTO = FHigh(0)
        FSteps.NSteps = 2
        FSteps.SSize = (FHigh(0) - FLow(0)) / (FSteps.NSteps)

        For Idx = startat To WorldSize
            With YagiWorld(Idx)
            End With

            For Jdx = 0 To 6
                YagiFit(Idx, Jdx) = 0
            Next

            accum = 0
            ' Up to three bands are tried. Each band is split into two steps, and getnec2gen
            ' returns three result entries, indexed 0 to 2.
            For cfreq = 0 To 2

                FSteps.FFROM = FLow(cfreq)
                FSteps.FTO = FHigh(cfreq)
                FSteps.NSteps = 2
                FSteps.SSize = (FHigh(cfreq) - FLow(cfreq)) / (FSteps.NSteps)
                ' Inactive bands, and bands whose getnec2gen call returns False, add nothing to
                ' the sums or to accum.
                If active(cfreq) Then

                    If (getnec2gen(YagiWorld(Idx), mynecgen, FSteps)) Then
                        ' doing fill out in the other routine, so doing the rest of the params here
                        For Jdx = 0 To 2
                            ' accum counts every result entry summed, so up to 9 per member. With
                            ' two bands succeeding, accum is 6 and each sum is divided by 6.
                            accum = accum + 1
                            Gain = mynecgen(Jdx).G
                            FB = mynecgen(Jdx).FB
                            ' MyRefCoCalc's result is turned into return loss in dB. For example,
                            ' a value of 0.1 gives -20 * log10(0.1) = 20.
                            myRL = MyRefCoCalc(mynecgen(Jdx).ZR, mynecgen(Jdx).ZI, MyZo)

                            AvRL = (-20 * Log10(myRL))
                            SLR = mynecgen(Jdx).SLR
                            MaxSL = mynecgen(Jdx).MaxSL
                            NSL = mynecgen(Jdx).NSL
                            '------------------------------------------------------------------------------
                            'Truncate parameters before summing up parameter values for each frequency.
                            '------------------------------------------------------------------------------

                            If (RLLVal = 1) And (AvRL > RLTarget) Then AvRL = RLTarget
                            ' With an LVal of 1, a value better than its target is capped at the
                            ' target, so going past the target earns no extra score. Gain, RL and
                            ' FB are capped from above; SLR, MaxSL and NSL are raised to the
                            ' target from below.
                            If (GLVal = 1) And (Gain > GTarget) Then Gain = GTarget
                            If (ASLLVal = 1) And (SLR < ASLTarget) Then SLR = ASLTarget
                            If (FBLVal = 1) And (FB > FBTarget) Then FB = FBTarget
                            If (MSLLVal = 1) And (MaxSL < MSLTarget) Then MaxSL = MSLTarget
                            If (NSLLVal = 1) And (NSL < NSLTarget) Then NSL = NSLTarget

                            '------------------------------------------------------------------------------
                            'Add up parameter values
                            '------------------------------------------------------------------------------
                            YagiFit(Idx, 1) += AvRL
                            YagiFit(Idx, 2) += Gain
                            YagiFit(Idx, 3) += SLR
                            YagiFit(Idx, 4) += FB
                            YagiFit(Idx, 5) += MaxSL
                            YagiFit(Idx, 6) += NSL

                        Next

                    End If
                End If
            Next

            ' If no band produced results, the sums stay at 0 and are not divided, so the member
            ' is later scored from zeros.
            If (accum > 0) Then
                For Jdx = 1 To 6
                    YagiFit(Idx, Jdx) = YagiFit(Idx, Jdx) / accum
                Next
            End If

            AvRL = YagiFit(Idx, 1)
            Gain = YagiFit(Idx, 2)
            SLR = YagiFit(Idx, 3)
            FB = YagiFit(Idx, 4)
            MaxSL = YagiFit(Idx, 5)
            NSL = YagiFit(Idx, 6)

            ' Member 0's averages become the reference only while Startupflag and NormToCurrent
            ' are both set; otherwise the existing RefYagiFit values are kept.
            If (Idx = 0) And Startupflag And NormToCurrent Then
                RefYagiFit(0) = 1
                RefYagiFit(1) = YagiFit(Idx, 1)
                RefYagiFit(2) = YagiFit(Idx, 2)
                RefYagiFit(3) = YagiFit(Idx, 3)
                RefYagiFit(4) = YagiFit(Idx, 4)
                RefYagiFit(5) = YagiFit(Idx, 5)
                RefYagiFit(6) = YagiFit(Idx, 6)
            End If

            ' Each Judge function returns about 1 when the member matches the reference. Fitness
            ' is their weighted sum divided by the total weight, so with the default weights (RL
            ' 1, gain 10, MaxSL 1) it is the weighted mean of three ratios.
            YagiFit(Idx, 0) = RLWeight * JudgeRL(AvRL, RefYagiFit(1))
            YagiFit(Idx, 0) += MaxSLWeight * JudgeMSL(MaxSL, RefYagiFit(5))
            YagiFit(Idx, 0) += GainWeight * JudgeGain(Gain, RefYagiFit(2))
            YagiFit(Idx, 0) += SLRWeight * JudgeSLR(SLR, RefYagiFit(3))

            YagiFit(Idx, 0) += NSLWeight * JudgeNSL(NSL, RefYagiFit(6))
            YagiFit(Idx, 0) += FBWeight * JudgeFB(FB, RefYagiFit(4))

            YagiFit(Idx, 0) /= (FBWeight + SLRWeight + NSLWeight + GainWeight + MaxSLWeight + RLWeight)

            ' Any of these vetoes sets fitness to 0: an average outside a fixed plausible range,
            ' or, with an LVal of 0, an average past its target. The vetoes are applied after
            ' weighting, so a member hit by a veto drops to the bottom of the sort.
            If (MaxSL > 20) Or (MaxSL < -100) Or (((MSLLVal = 0) And (MaxSL < MSLTarget))) Then YagiFit(Idx, 0) = 0
            If (Gain > 80) Or (Gain < -30) Or (((GLVal = 0) And (Gain > GTarget))) Then YagiFit(Idx, 0) = 0
            If (FB > 80) Or (FB < 0) Or (((FBLVal = 0) And (FB > FBTarget))) Then YagiFit(Idx, 0) = 0
            'I have a design so low that the SLR goes through -100 so I've lowered the limit here.
            If (SLR > 10) Or (SLR < -100) Or (((ASLLVal = 0) And (SLR < ASLTarget))) Then YagiFit(Idx, 0) = 0
            If (NSL > 30) Or (NSL < 1) Or (((NSLLVal = 0) And (NSL > NSLTarget))) Then YagiFit(Idx, 0) = 0
            If (AvRL > 100) Or (AvRL < 0) Or (((RLLVal = 0) And (AvRL > RLTarget))) Then YagiFit(Idx, 0) = 0
            ' MaxFitness only grows here; it is reset only by a full judgement.
            If YagiFit(Idx, 0) > MaxFitness Then MaxFitness = YagiFit(Idx, 0)
        Next
        ' The sort puts the best members in slots 0 to BreedSize-1, which BreedEm then uses as
        ' parents.
        BubbleSortYagiWorld()

    End Sub

    ''' <summary>
    ''' Scores gain against the reference so that higher is better. For a reference of 10, a gain of
    ''' 12 gives 1.2. A gain of 8 gives -0.2 when NormToCurrent is True and 0.8 when it is False.
    ''' </summary>
    Private Function JudgeGain(ByVal testin As Single, ByVal refin As Single) As Single
        Dim YagiFitour, YagiFitref As Single
        'Experimental, this puts gain according to the reference.

        YagiFitour = testin
        YagiFitref = refin

        If YagiFitref > 0 Then
            If (YagiFitour < YagiFitref) And NormToCurrent Then
                JudgeGain = (YagiFitour - YagiFitref) / YagiFitref
            Else : JudgeGain = 1 + (YagiFitour - YagiFitref) / YagiFitref
            End If
        ElseIf YagiFitref < 0 Then
            ' For a negative reference, subtracting the relative change keeps higher values
            ' scoring above 1. For example, reference -10 and value -5 give 1 - (5 / -10) = 1.5.
            JudgeGain = 1 - (YagiFitour - YagiFitref) / YagiFitref
        ElseIf YagiFitref = 0 Then
            'Interplated
            JudgeGain = 1 + YagiFitour
        End If

    End Function
    ''' <summary>
    ''' Same rule as JudgeGain, applied to return loss, so higher return loss scores higher.
    ''' </summary>
    Private Function JudgeRL(ByVal testin As Single, ByVal refin As Single) As Single
        Dim YagiFitour, YagiFitref As Single
        'Experimental, this puts rl according to the reference.

        YagiFitour = testin
        YagiFitref = refin

        If YagiFitref > 0 Then
            If (YagiFitour < YagiFitref) And NormToCurrent Then
                JudgeRL = (YagiFitour - YagiFitref) / YagiFitref
            Else : JudgeRL = 1 + (YagiFitour - YagiFitref) / YagiFitref
            End If
        ElseIf YagiFitref < 0 Then
            JudgeRL = 1 - (YagiFitour - YagiFitref) / YagiFitref
        ElseIf YagiFitref = 0 Then
            'Interplated
            JudgeRL = 1 + YagiFitour
        End If


    End Function
    ''' <summary>
    ''' Higher FB scores higher. Unlike gain and RL, there is no negative score below the reference.
    ''' For example, reference 20 and FB 15 give 0.75.
    ''' </summary>
    Private Function JudgeFB(ByVal testin As Single, ByVal refin As Single) As Single
        Dim YagiFitour, YagiFitref As Single
        'Experimental, this puts FB according to the reference.


        YagiFitour = testin
        YagiFitref = refin

        If YagiFitref > 0 Then
            JudgeFB = 1 + (YagiFitour - YagiFitref) / YagiFitref
        ElseIf YagiFitref < 0 Then
            JudgeFB = 1 - (YagiFitour - YagiFitref) / YagiFitref
        ElseIf YagiFitref = 0 Then
            'Interplated
            JudgeFB = 1 + YagiFitour
        End If

    End Function
    ''' <summary>
    ''' For SLR, lower values score higher. For example, reference -20 and SLR -25 give 1 + (-5 /
    ''' -20) = 1.25, while SLR -15 gives 0.75.
    ''' </summary>
    Private Function JudgeSLR(ByVal testin As Single, ByVal refin As Single) As Single
        Dim YagiFitour, YagiFitref As Single
        'Experimental, this puts SLR according to the reference.


        YagiFitour = testin
        YagiFitref = refin

        If YagiFitref > 0 Then
            JudgeSLR = 1 - (YagiFitour - YagiFitref) / YagiFitref
        ElseIf YagiFitref < 0 Then
            JudgeSLR = 1 + (YagiFitour - YagiFitref) / YagiFitref
        ElseIf YagiFitref = 0 Then
            'Interplated
            JudgeSLR = 1 - YagiFitour
        End If

    End Function
    ''' <summary>
    ''' Fewer sidelobes score higher. For example, reference 4 and NSL 2 give 1 - (-2 / 4) = 1.5;
    ''' with a zero reference the score is 1 - NSL.
    ''' </summary>
    Private Function JudgeNSL(ByVal testin As Single, ByVal refin As Single) As Single
        Dim YagiFitour, YagiFitref As Single
        'Experimental, this puts NSL according to the reference.


        YagiFitour = testin
        YagiFitref = refin

        If YagiFitref > 0 Then
            JudgeNSL = 1 - (YagiFitour - YagiFitref) / YagiFitref
        ElseIf YagiFitref < 0 Then
            JudgeNSL = 1 + (YagiFitour - YagiFitref) / YagiFitref
        ElseIf YagiFitref = 0 Then
            'Interpolated
            JudgeNSL = 1 - YagiFitour
        End If


    End Function
    ''' <summary>
    ''' Same lower-is-better rule as JudgeSLR, applied to the maximum sidelobe level.
    ''' </summary>
    Private Function JudgeMSL(ByVal testin As Single, ByVal refin As Single) As Single
        Dim YagiFitour, YagiFitref As Single
        'Experimental, this puts max SL according to the reference.


        YagiFitour = testin
        YagiFitref = refin

        If YagiFitref > 0 Then
            JudgeMSL = 1 - (YagiFitour - YagiFitref) / YagiFitref
        ElseIf YagiFitref < 0 Then
            JudgeMSL = 1 + (YagiFitour - YagiFitref) / YagiFitref
        ElseIf YagiFitref = 0 Then
            'Interpolated
            JudgeMSL = 1 - YagiFitour
        End If

    End Function
    ''' <summary>
    ''' Rebuilds every slot from BreedSize to WorldSize as a child of two random parents taken from
    ''' the sorted top BreedSize. Each gene comes from either parent with equal chance. A single
    ''' mutation counter runs across all children and is not reset per child, so mutations are
    ''' spread at intervals set by MutLevel, not once per yagi.
    ''' </summary>
    Public Sub BreedEm()
        Dim accum As Integer = 0
        Dim ParentA, ParentB As Integer
        Dim tempbit As Single

        accum = 0

        For Idx = BreedSize To WorldSize

            ' Both parents are drawn from 0 to BreedSize-1 independently, so the two can be the
            ' same member.
            ParentA = RandomIndividual(BreedSize)
            ParentB = RandomIndividual(BreedSize)

            ' The loop runs over the child's own element count and indexes parents with the same
            ' Jdx. This assumes every member has the same number of elements as the seed yagi.
            For Jdx = 0 To YagiWorld(Idx).Noel - 1
                accum = accum + 1
                Dim mindist As Single = 2 * YagiWorld(Idx).Elem(Jdx).EDiam
                If RandomBoolean Then
                    YagiWorld(Idx).Elem(Jdx).ELength = YagiWorld(ParentA).Elem(Jdx).ELength
                Else
                    YagiWorld(Idx).Elem(Jdx).ELength = YagiWorld(ParentB).Elem(Jdx).ELength
                End If

                ' accum advances at several points per element. Whichever check first finds it
                ' above MutLevel mutates that gene and resets the counter, so a larger MutLevel
                ' means rarer mutation.
                If (accum > MutLevel) Then
                    accum = 0
                    'give the poor guys a chance to mutate one element length
                    '2/11/2016
                    'Change to not mutate with immutable elements OK
                    If CVarProf(Jdx).ElenV Then  'OK
                        ' Length mutation here has no lower bound; any clipping is left to later
                        ' checks.
                        YagiWorld(Idx).Elem(Jdx).ELength = MMutate(YagiWorld(Idx).Elem(Jdx).ELength, YagiWorld(Idx).FREQ)
                    End If
                End If


                accum = accum + 1
                If RandomBoolean Then
                    YagiWorld(Idx).Elem(Jdx).EPosn = YagiWorld(ParentA).Elem(Jdx).EPosn
                Else
                    YagiWorld(Idx).Elem(Jdx).EPosn = YagiWorld(ParentB).Elem(Jdx).EPosn
                End If


                ' The position bounds are taken from the child's neighbours as they currently
                ' stand, and some of those may already have inherited new values in this pass.
                If (accum > MutLevel) Then
                    Dim maxdist As Single
                    If Jdx + 1 >= YagiWorld(Idx).Noel Then
                        If (YagiWorld(Idx).Elem(Jdx).EPosn > MyBoomLim) And (BLLVal = 0) Then
                            maxdist = MyBoomLim - YagiWorld(Idx).Elem(Jdx).EDiam
                        Else
                            maxdist = 100000

                        End If
                    Else
                        maxdist = GetEdges(YagiWorld(Idx).Elem(Jdx + 1)).El - YagiWorld(Idx).Elem(Jdx + 1).EDiam
                    End If
                    ' The first element may move anywhere at or above 0 here, whereas
                    ' PopulateWorld pins it to 0; FixYagiSpacing later resets it to 0 if the yagi
                    ' overlaps.
                    If Jdx = 0 Then
                        mindist = 0
                    Else
                        mindist = GetEdges(YagiWorld(Idx).Elem(Jdx - 1)).Eh + YagiWorld(Idx).Elem(Jdx - 1).EDiam
                    End If
                    accum = 0
                    'give the poor guys a chance to mutate as well
                    '2/11/2016
                    'change to not mutate if immutable elements.
                    tempbit = YagiWorld(Idx).Elem(Jdx).EPosn
                    If CVarProf(Jdx).EPosnV Then
                        YagiWorld(Idx).Elem(Jdx).EPosn = MMutate(tempbit, YagiWorld(Idx).FREQ, mindist, maxdist)

                    End If
                End If


                accum = accum + 1

                mindist = 2 * YagiWorld(Idx).Elem(Jdx).EDiam
                ' An inherited P1 or P2 is accepted only if it exceeds twice the diameter.
                ' Otherwise a variable gene keeps the child's previous value, mutated with that
                ' floor, and a fixed gene takes the inherited value anyway.
                Select Case POpts(YagiWorld(Idx).Elem(Jdx).EType)
                    Case 1
                        If RandomBoolean Then
                            tempbit = YagiWorld(ParentA).Elem(Jdx).P1
                        Else
                            tempbit = YagiWorld(ParentB).Elem(Jdx).P1
                        End If
                        'Now we want to sanity check and only pass good variables here

                        If tempbit > 2 * YagiWorld(Idx).Elem(Jdx).EDiam Then
                            YagiWorld(Idx).Elem(Jdx).P1 = tempbit
                        Else
                            'this may change current values.which is a bit harsh
                            '2/11/2016
                            'Change to not mutate if immutable OK
                            If CVarProf(Jdx).P1V Then
                                YagiWorld(Idx).Elem(Jdx).P1 = MMutate(YagiWorld(Idx).Elem(Jdx).P1, YagiWorld(Idx).FREQ, mindist)
                            Else
                                YagiWorld(Idx).Elem(Jdx).P1 = tempbit
                            End If
                        End If


                        If (accum > MutLevel) Then
                            accum = 0


                            'give the poor guys a chance to mutate

                            '2/11/2016
                            'change to be immutable if immutable element.
                            If CVarProf(Jdx).P1V Then
                                YagiWorld(Idx).Elem(Jdx).P1 = MMutate(YagiWorld(Idx).Elem(Jdx).P1, YagiWorld(Idx).FREQ, mindist)
                            End If
                        End If
                        accum = accum + 1
                    Case 2

                        If RandomBoolean Then
                            tempbit = YagiWorld(ParentA).Elem(Jdx).P1
                        Else
                            tempbit = YagiWorld(ParentB).Elem(Jdx).P1
                        End If

                        'Now we want to sanity check and only pass good variables here

                        If tempbit > 2 * YagiWorld(Idx).Elem(Jdx).EDiam Then
                            YagiWorld(Idx).Elem(Jdx).P1 = tempbit
                        Else
                            'this may change current values.which is a bit harsh
                            '2/11/2016
                            'Change to not mutate if immutable OK
                            If CVarProf(Jdx).P1V Then
                                YagiWorld(Idx).Elem(Jdx).P1 = MMutate(YagiWorld(Idx).Elem(Jdx).P1, YagiWorld(Idx).FREQ, mindist)
                            Else
                                YagiWorld(Idx).Elem(Jdx).P1 = tempbit
                            End If

                        End If


                        If (accum > MutLevel) Then
                            accum = 0


                            'give the poor guys a chance to mutate
                            '2/11/2016
                            'Change to not mutate if immutable OK
                            If CVarProf(Jdx).P1V Then
                                YagiWorld(Idx).Elem(Jdx).P1 = MMutate(YagiWorld(Idx).Elem(Jdx).P1, YagiWorld(Idx).FREQ, mindist)
                            End If
                        End If
                        accum = accum + 1
                        If RandomBoolean Then
                            tempbit = YagiWorld(ParentA).Elem(Jdx).P2
                        Else
                            tempbit = YagiWorld(ParentB).Elem(Jdx).P2
                        End If

                        If tempbit > 2 * YagiWorld(Idx).Elem(Jdx).EDiam Then
                            YagiWorld(Idx).Elem(Jdx).P2 = tempbit
                        Else
                            '2/11/2016
                            'Change to not mutate OK
                            If CVarProf(Jdx).P2V Then
                                YagiWorld(Idx).Elem(Jdx).P2 = MMutate(YagiWorld(Idx).Elem(Jdx).P2, YagiWorld(Idx).FREQ, mindist)
                            Else
                                YagiWorld(Idx).Elem(Jdx).P2 = tempbit
                            End If
                        End If
                        'this may change current values, which is a bit harsh.

                        If (accum > MutLevel) Then
                            accum = 0
                            'give the poor guys a chance to mutate
                            '2/11/2016
                            'Change to not mutate OK
                            If CVarProf(Jdx).P2V Then
                                YagiWorld(Idx).Elem(Jdx).P2 = MMutate(YagiWorld(Idx).Elem(Jdx).P2, YagiWorld(Idx).FREQ, mindist)
                            End If

                        End If
                        accum = accum + 1
                End Select

            Next
            ' The respacing loop below runs FixYagiSpacing at most 11 times. If the yagi still
            ' overlaps on the next check, Cancer is set and the child is kept as it is.
            BubbleSortElems(YagiWorld(Idx))
            'should check for rubbish yagis here and modify them before returning.
            Dim attempts As Integer = 0
            While badyagi2(YagiWorld(Idx))
                If attempts > 10 Then
                    Cancer = True
                    Exit While
                End If
                YagiWorld(Idx) = FixYagiSpacing(YagiWorld(Idx))
                attempts += 1
            End While

        Next
    End Sub

    ''' <summary>
    ''' Respaces a yagi evenly. Element 0 goes to position 0, and each later element is placed one
    ''' step past the previous element's Eh edge, the step being the boom length divided by the
    ''' gaps. For example, 5 elements on a 2.0 boom step 0.5 beyond each predecessor.
    ''' </summary>
    Public Function FixYagiSpacing(ByVal Yagin As Yagi) As Yagi

        'Put element 0 at zero
        Yagin.Elem(0).EPosn = 0
        'Get boom length
        Dim noels, jdx As Integer
        noels = Yagin.Noel
        Dim boomlength As Single

        ' The boom length is read before any element moves, and it relies on the last element
        ' holding the largest position.
        boomlength = Yagin.Elem(noels - 1).EPosn

        'Spacing out the elements so that they do not crash.

        If (boomlength > MyBoomLim) And (BLLVal = 0) Then
            ' Capping the length only under BLLVal 0 keeps the even step inside the limit; later
            ' positions are still clamped one by one below.
            boomlength = MyBoomLim
        End If


        For jdx = 1 To noels - 1
            ' Place each element one spacing further out than the previous one.
            Yagin.Elem(jdx).EPosn = GetEdges(Yagin.Elem(jdx - 1)).Eh + boomlength / (noels - 1)
            If (Yagin.Elem(jdx).EPosn > MyBoomLim) And (BLLVal = 0) Then
                Yagin.Elem(jdx).EPosn = MyBoomLim

            End If

        Next
        Return Yagin

    End Function


    ''' <summary>
    ''' Bubble sort of the population into descending fitness. All seven YagiFit columns are swapped
    ''' along with the yagi itself, so each row stays paired with its member.
    ''' </summary>
    Public Sub BubbleSortYagiWorld()
        Dim MaxOfs, Idx, Jdx, l As Integer, Kdx As Short
        Dim temp As Single
        Dim Yagitemp As Yagi

        Yagitemp = New Yagi
        MaxOfs = WorldSize
        Idx = 0
        ' MaxOfs records the last swap position, so each pass stops where the previous one last
        ' swapped. The loop ends after a pass with no swap.
        Do Until MaxOfs = 0
            Jdx = MaxOfs - 1
            MaxOfs = 0
            For l = Idx To Jdx
                If (YagiFit(l, 0) < YagiFit(l + 1, 0)) Then
                    For Kdx = 0 To 6
                        temp = YagiFit(l, Kdx)
                        YagiFit(l, Kdx) = YagiFit(l + 1, Kdx)
                        YagiFit(l + 1, Kdx) = temp
                    Next
                    copyYagi(YagiWorld(l), Yagitemp)
                    copyYagi(YagiWorld(l + 1), YagiWorld(l))
                    copyYagi(Yagitemp, YagiWorld(l + 1))
                    MaxOfs = l
                End If
            Next
        Loop
    End Sub

    ''' <summary>
    ''' Returns True or False with equal chance. Randomize reseeds from the system timer on every
    ''' call before drawing.
    ''' </summary>
    Public Function RandomBoolean() As Boolean

        Dim temp As Single
        Randomize()
        temp = Rnd()
        If temp < 0.5 Then
            RandomBoolean = True
        Else
            RandomBoolean = False
        End If
    End Function

    Public Function RandomIndividual(ByVal Popsize As Integer) As Integer
        Dim temp As Single
        Randomize()
        temp = Rnd()
        ' Rnd is in [0,1) and Int rounds down, so the result runs from 0 to Popsize - 1. With
        ' Popsize 50, a draw of 0.995 gives 49.75 and returns 49.
        RandomIndividual = Int(temp * Popsize)
    End Function

    ''' <summary>
    ''' Exports to a chosen CSV file: a header, a row for the current array yagi with RefYagiFit,
    ''' then the first ten members, which after sorting are the best ten. An empty path from the
    ''' dialog means the user cancelled, and nothing is written.
    ''' </summary>
    Public Sub SaveTopTen()
        Dim testp As String
        Dim idx, jdx As Integer
        Dim linein As String
        testp = GetSaveToFile("CSV (*.CSV)|*.CSV", "Select file to Export to")
        If (testp = "") Then Exit Sub
        FileOpen(2, testp, OpenMode.Output)
        linein = "Yagi No , Freq , NoEl , Fitness, Return Loss, Gain , SideLobeRatio , Front/Back , Max SL Down, No SL"
        ' The per-element columns are sized from member 0's element count, so rows for yagis with
        ' more elements would run past the header.
        For jdx = 1 To YagiWorld(0).Noel
            linein += " , El" & Str(jdx) & " Length , El" & Str(jdx) & " Spacing , El" & Str(jdx) & " P1 , El" & Str(jdx) & " P2"
        Next
        PrintLine(2, linein)
        linein = "Ref , " +
        C2D(Str(MyArray(CurAElidx).AYagi.FREQ)) + " , " +
        Str(MyArray(CurAElidx).AYagi.Noel) + " , " +
        C2D(Str(RefYagiFit(0))) + " , " +
        C2D(Str(RefYagiFit(1))) + " , " +
        C2D(Str(RefYagiFit(2))) + " , " +
        C2D(Str(RefYagiFit(3))) + " , " +
        C2D(Str(RefYagiFit(4))) + " , " +
        C2D(Str(RefYagiFit(5))) + " , " +
        C2D(Str(RefYagiFit(6)))

        For jdx = 0 To MyArray(CurAElidx).AYagi.Noel - 1

            linein += " , " + C2D(MyArray(CurAElidx).AYagi.Elem(jdx).ELength.ToString) + " , " +
            C2D(MyArray(CurAElidx).AYagi.Elem(jdx).EPosn.ToString) + " , " +
            C2D(MyArray(CurAElidx).AYagi.Elem(jdx).P1.ToString) + " , " +
            C2D(MyArray(CurAElidx).AYagi.Elem(jdx).P2.ToString)
        Next
        PrintLine(2, linein)
        ' Ten rows are written regardless of WorldSize, which therefore needs to be at least 9.
        For idx = 0 To 9

            linein = Str((idx)) + " , " +
            C2D(Str(YagiWorld(idx).FREQ)) + " , " +
            Str(YagiWorld(idx).Noel) + " , " +
            C2D(Str(YagiFit(idx, 0))) + " , " +
            C2D(Str(YagiFit(idx, 1))) + " , " +
            C2D(Str(YagiFit(idx, 2))) + " , " +
            C2D(Str(YagiFit(idx, 3))) + " , " +
            C2D(Str(YagiFit(idx, 4))) + " , " +
            C2D(Str(YagiFit(idx, 5))) + " , " +
            C2D(Str(YagiFit(idx, 6)))

            For jdx = 0 To YagiWorld(0).Noel - 1

                linein += " , " + C2D(YagiWorld(idx).Elem(jdx).ELength.ToString) + " , " +
                C2D(YagiWorld(idx).Elem(jdx).EPosn.ToString) + " , " +
                C2D(YagiWorld(idx).Elem(jdx).P1.ToString) + " , " +
                C2D(YagiWorld(idx).Elem(jdx).P2.ToString)

            Next
            PrintLine(2, linein)

        Next
        FileClose(2)
    End Sub
    ''' <summary>
    ''' Sets the default parameters, then overrides them from yagicad.gen next to the executable if
    ''' that file exists. Values are read in a fixed order that must match NewGenSave. After
    ''' loading, the reference values become the targets, not a measured yagi.
    ''' </summary>
    Public Sub NewGenLoad()
        WorldSize = 150
        BreedSize = 50
        MutLevel = 50
        MutVar = 10
        RLWeight = 1
        GainWeight = 10
        SLRWeight = 0
        MaxSLWeight = 1
        FBWeight = 0
        NSLWeight = 0
        MyZo = 50
        MyBoomLim = 100.0
        'IT HAS BEEN noted that for getting cancer we just need a few resonable levels and allow lots of room to move?
        GLVal = 2
        FBLVal = 2
        RLLVal = 1
        MSLLVal = 2
        ASLLVal = 2
        NSLLVal = 2
        BLLVal = 0
        GTarget = 10.0
        FBTarget = 20.0
        RLTarget = 30.0
        MSLTarget = -20.0
        ASLTarget = -20.0
        NSLTarget = 4.0
        'This variable determines whether relative performance is judged
        'in reference to the current yagi or simply relative to a target yagi.
        NormToCurrent = True

        ' With no settings file, the defaults above stay in force and RefYagiFit is left
        ' unchanged.
        If System.IO.File.Exists(System.IO.Path.Combine(Application.StartupPath, "yagicad.gen")) Then
            Try


                FileOpen(1, System.IO.Path.Combine(Application.StartupPath, "yagicad.gen"), OpenMode.Input)
                'SInput 2-12-2015 now input and output single as string using culture invariant Vb numeric rutines
                Input(1, WorldSize)
                Input(1, BreedSize)
                Input(1, MutLevel)
                Input(1, MutVar)
                SInput(1, RLWeight)
                SInput(1, GainWeight)
                SInput(1, SLRWeight)
                SInput(1, FBWeight)
                SInput(1, MaxSLWeight)
                SInput(1, NSLWeight)
                SInput(1, MyZo)
                SInput(1, RefYagiFit(0))
                SInput(1, RLTarget)
                SInput(1, GTarget)
                SInput(1, ASLTarget)
                SInput(1, FBTarget)
                SInput(1, MSLTarget)
                SInput(1, NSLTarget)
                Input(1, NormToCurrent)
                SInput(1, MyBoomLim)
                'Fix 17 November 2019, if boom limit is less than current yagi boom length, just set limit to equal current yagi boom length.
                If MyBoomLim < MyArray(CurAElidx).AYagi.Elem(MyArray(CurAElidx).AYagi.Noel - 1).EPosn Then
                    MessageBox.Show("Boom Length Limit can not be less than Boom of current Yagi, limit set to current Yagi boom length, check with config")
                    ' The boom limit is raised to the current yagi's last element position, so the
                    ' seed design is never already beyond the limit.
                    MyBoomLim = MyArray(CurAElidx).AYagi.Elem(MyArray(CurAElidx).AYagi.Noel - 1).EPosn
                End If
                Input(1, RLLVal)
                Input(1, GLVal)
                Input(1, ASLLVal)
                Input(1, FBLVal)
                Input(1, MSLLVal)
                Input(1, NSLLVal)
                Input(1, BLLVal)
                ' Whatever was stored in the reference slot, slot 0 is forced back to 1 as
                ' Judgement expects.
                If RefYagiFit(0) <> 1 Then
                    RefYagiFit(0) = 1
                End If
                ' The targets are copied into the reference slots so the Judge ratios measure
                ' members against the targets.
                RefYagiFit(1) = RLTarget
                RefYagiFit(2) = GTarget
                RefYagiFit(3) = ASLTarget
                RefYagiFit(4) = FBTarget
                RefYagiFit(5) = MSLTarget
                RefYagiFit(6) = NSLTarget

            Catch ex As Exception
                MsgBox("Bad Genetic Options File, Check Config. to recreate ", MsgBoxStyle.Critical)

            End Try
            ' The file is closed outside the Try, so it is released even when a read fails partway
            ' through.
            FileClose(1)
        End If
    End Sub
    ''' <summary>
    ''' Writes the settings in exactly the order NewGenLoad reads them. It writes only when
    ''' yagicad.gen already exists, so it never creates the file.
    ''' </summary>
    Public Sub NewGenSave()

        If System.IO.File.Exists(System.IO.Path.Combine(Application.StartupPath, "yagicad.gen")) Then
            Try
                FileOpen(1, System.IO.Path.Combine(Application.StartupPath, "yagicad.gen"), OpenMode.Output)
                Printcr(1, WorldSize.ToString)
                Printcr(1, BreedSize.ToString)
                Printcr(1, MutLevel.ToString)
                Printcr(1, MutVar.ToString)
                Printcr(1, C2D(RLWeight.ToString))
                Printcr(1, C2D(GainWeight.ToString))
                Printcr(1, C2D(SLRWeight.ToString))
                Printcr(1, C2D(FBWeight.ToString))
                Printcr(1, C2D(MaxSLWeight.ToString))
                Printcr(1, C2D(NSLWeight.ToString))
                Printcr(1, C2D(MyZo.ToString))
                ' The reference slot is always stored as 1, matching the value NewGenLoad forces.
                Printcr(1, C2D("1".ToString))
                Printcr(1, C2D(RLTarget.ToString))
                Printcr(1, C2D(GTarget.ToString))
                Printcr(1, C2D(ASLTarget.ToString))
                Printcr(1, C2D(FBTarget.ToString))
                Printcr(1, C2D(MSLTarget.ToString))
                Printcr(1, C2D(NSLTarget.ToString))
                Printcr(1, NormToCurrent.ToString)
                Printcr(1, C2D(MyBoomLim.ToString))
                Printcr(1, RLLVal.ToString)
                Printcr(1, GLVal.ToString)
                Printcr(1, ASLLVal.ToString)
                Printcr(1, FBLVal.ToString)
                Printcr(1, MSLLVal.ToString)
                Printcr(1, NSLLVal.ToString)
                Printcr(1, BLLVal.ToString)
            Catch ex As Exception
                MsgBox("Bad Genetic Options File " + System.IO.Path.Combine(Application.StartupPath, "yagicad.gen"), MsgBoxStyle.Critical)
            End Try
            FileClose(1)
        End If

    End Sub
    ''' <summary>
    ''' Adds a uniform random offset in the range from -mutspan to +mutspan to BaseVal. If the
    ''' result falls outside MinVal..MaxVal, BaseVal is returned unchanged rather than clamped. For
    ''' example, base 1.0 with span 0.1 and a draw of 0.75 gives 1.05, which is rejected if MaxVal
    ''' is 1.02.
    ''' </summary>
    Public Function MMutate(ByVal BaseVal As Single, ByVal AFreq As Single, ByVal MinVal As Single, ByVal MaxVal As Single) As Single
        'Correctng the mutation value so it will be a bit bigger rather than limiting
        Dim mutspan As Single
        ' The mutation span grows with MutVar and shrinks as AFreq rises. With MutVar 10 it is SoL
        ' / (20 * AFreq).
        mutspan = SoL * MutVar / (200 * AFreq)

        Randomize()

        Dim temp As Single
        temp = Rnd()
        ' This maps Rnd's range [0, 1) onto [-1, 1), so the offset is symmetric about BaseVal.
        temp = 2 * temp - 1
        temp = temp * mutspan
        temp = BaseVal + temp
        If temp >= MinVal Then
            If (temp > MaxVal) Then
                MMutate = BaseVal
            Else : MMutate = temp
            End If
        Else : MMutate = BaseVal
        End If

    End Function


    ''' <summary>
    ''' Same draw as the bounded overload, but with only a lower limit; a result below MinVal
    ''' returns BaseVal.
    ''' </summary>
    Public Function MMutate(ByVal BaseVal As Single, ByVal AFreq As Single, ByVal MinVal As Single) As Single
        'Correctng the mutation value so it will be a bit bigger rather than limiting
        Dim mutspan As Single
        mutspan = SoL * MutVar / (200 * AFreq)

        Randomize()
        Dim temp As Single
        temp = Rnd()
        temp = 2 * temp - 1
        temp = temp * mutspan
        temp = BaseVal + temp
        If temp >= MinVal Then

            MMutate = temp
        Else : MMutate = BaseVal
        End If

    End Function

    ''' <summary>
    ''' Unbounded overload: the offset result is always returned, even if it is negative.
    ''' </summary>
    Public Function MMutate(ByVal BaseVal As Single, ByVal AFreq As Single) As Single
        'Correctng the mutation value so it will be a bit bigger rather than limiting
        Dim mutspan As Single
        mutspan = SoL * MutVar / (200 * AFreq)
        Dim temp As Single

        Randomize()
        'Will be clipped later


        temp = Rnd()
        temp = 2 * temp - 1
        temp = temp * mutspan
        temp = BaseVal + temp
        MMutate = temp

    End Function

End Module
