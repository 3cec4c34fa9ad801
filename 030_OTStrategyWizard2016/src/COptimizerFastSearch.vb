' Searches the parameter space with a population of candidate parameter sets. SelectNewParameters
' tries each one in turn, SetFitness scores it, and Evolve breeds a new generation each time the
' slot index wraps to 0. The slot for an iteration is nIteration Mod (mnPopulationSize +
' mnSurvivors), so SelectNewParameters and SetFitness must get the same nIteration for one run.
' InitializePopulation seeds random candidates at iteration 0 and at each multiple of
' mnReinitialize, and it also sets mnSurvivors. SaveSettings and LoadSettings keep the search
' settings and the whole population in the INI file so a run can resume.
Imports DrasaDex

Public Class COptimizerFastSearch
    Inherits COptimizerBase

    Friend Structure TypeChromosome
        Public aoGenes() As CParam
        Public fFitness As Single

        ''' <summary>
        ''' Loops over tChromosome's genes and returns True only when each fValue matches this
        ''' one's. The first Nothing gene in tChromosome ends the check with True, so Evolve treats
        ''' an incomplete chromosome as a duplicate and re-randomizes it.
        ''' </summary>
        Public Function CompareTo(tChromosome As TypeChromosome) As Boolean
            Dim i As Integer
            'Determines if two chromosomes are identical.

            'Returns True if the two chromosomes have the same parameter values (identical chromosomes)
            'Returns False if the two chromosomes have one or more different parameter values (different chromosomes)

            For i = 0 To tChromosome.aoGenes.Length - 1
                If tChromosome.aoGenes(i) Is Nothing Then
                    Return True
                ElseIf aoGenes(i).fValue <> tChromosome.aoGenes(i).fValue Then
                    Return False
                End If
            Next i

            Return True
        End Function

    End Structure

    ''' <summary>
    ''' One chromosome per slot, mnPopulationSize + mnSurvivors slots. After Evolve the first
    ''' mnSurvivors slots hold the best of the last round and the rest hold offspring.
    ''' </summary>
    Private matPopulation() As TypeChromosome

    Private mnPopulationSize As Integer
    ''' <summary>
    ''' Percent of the population not carried over; InitializePopulation turns it into mnSurvivors.
    ''' </summary>
    Private mnRandomization As Integer
    Private mnReinitialize As Integer
    ''' <summary>
    ''' Chance in percent that an offspring gets one gene redrawn.
    ''' </summary>
    Private mnMutationRate As Integer
    ''' <summary>
    ''' Set only by InitializePopulation and 0 until then.
    ''' </summary>
    Private mnSurvivors As Integer
    ''' <summary>
    ''' True stops the run at multiples of the permutation count, False at multiples of
    ''' mnMaxIterations.
    ''' </summary>
    Private mbManualStop As Boolean
    Private mnMaxIterations As Integer
    Private mnMinNumTrades As Integer
    Private mfMaxDrawDown As Single
    Private mfMaxDeviation As Single
    Private mnFitnessType As CStatistics.enuFitnessType
    Private mnDeviationType As CStatistics.enuFitnessType


    ' The search settings as SaveSettings writes them to the experiment file.
    Public Sub New(ByVal oIni As OTUtility2016.CIni)
        mnPopulationSize = oIni.LoadData("Strategy Wizard", "Candidates", 25)
        mnRandomization = oIni.LoadData("Strategy Wizard", "SearchRandomization", 80)
        ' The "Randomization" key holds the mutation rate, while "SearchRandomization" holds
        ' mnRandomization.
        mnMutationRate = oIni.LoadData("Strategy Wizard", "Randomization", 10)
        mbManualStop = oIni.LoadData("Strategy Wizard", "ManualStop", False)
        mnMaxIterations = oIni.LoadData("Strategy Wizard", "MaxIterations", 10000)
        mnMinNumTrades = oIni.LoadData("Strategy Wizard", "MinTrades", 10)
        mfMaxDrawDown = oIni.LoadData("Strategy Wizard", "MaxDrawDown", 50)
        mfMaxDeviation = oIni.LoadData("Strategy Wizard", "MaxDeviation", 100)
        mnReinitialize = oIni.LoadData("Strategy Wizard", "Reinitialize", 5000)
        mnFitnessType = oIni.LoadData("Strategy Wizard", "Function", CStatistics.enuFitnessType.enuProfitFactor)
        mnDeviationType = oIni.LoadData("Strategy Wizard", "DeviationFunction", CStatistics.enuFitnessType.enuProfitFactor)
    End Sub

    ''' <summary>
    ''' Iteration 0 makes DoNewParameters build a fresh population, breed it and load slot 0 before
    ''' the first run.
    ''' </summary>
    Public Overrides Sub Initialize(aoParam() As CParam, oStrategyMgr As OTVotingEngine2016.CStrategyManager)
        Dim sProjectStack As String = String.Empty

        Try

            Call DoNewParameters(aoParam, oStrategyMgr, 0, 0)

        Catch ex As System.Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sProjectStack)

            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProjectStack, False)

        End Try
    End Sub

    Public Overrides Function SelectNewParameters(aoParam() As CParam, oStrategyMgr As OTVotingEngine2016.CStrategyManager, nIteration As Integer, ByVal dblPermutations As Double) As Boolean
        Dim sProjectStack As String = String.Empty

        Try

            SelectNewParameters = DoNewParameters(aoParam, oStrategyMgr, nIteration, dblPermutations)

        Catch ex As System.Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sProjectStack)

            ' An exception the filter accepts is logged and swallowed, and SelectNewParameters
            ' then returns its default False.
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProjectStack, False)

        End Try
    End Function

    ''' <summary>
    ''' Takes the metric chosen by mnFitnessType as fitness and the one chosen by mnDeviationType as
    ''' deviation, then applies the trade, drawdown and deviation limits. The result goes into the
    ''' slot DoNewParameters loaded for the same nIteration.
    ''' </summary>
    Public Overrides Sub SetFitness(aoParam() As CParam, nIteration As Integer, oStatistics As CStatistics)
        Dim sProjectStack As String = String.Empty

        Try

            Dim nIndex As Integer

            With oStatistics
                Select Case mnFitnessType
                    Case CStatistics.enuFitnessType.enuROIWDD
                        oStatistics.mfFitness = .moBTEquityStatistics.fReturnDrawDownRatio
                    Case CStatistics.enuFitnessType.enuROI
                        oStatistics.mfFitness = .moBTEquityStatistics.fROI
                    Case CStatistics.enuFitnessType.enuPPT
                        oStatistics.mfFitness = .moBTEquityStatistics.fAvgGainPercent
                    Case CStatistics.enuFitnessType.enuHR
                        oStatistics.mfFitness = CSng(.moBTEquityStatistics.dblHR)
                    Case CStatistics.enuFitnessType.enuAvgWin
                        oStatistics.mfFitness = CSng(.moBTEquityStatistics.dblAvgWinDollar)
                    Case CStatistics.enuFitnessType.enuAvgWinAvgLoss
                        ' A zero average loss gives fitness 0 instead of a quotient.
                        oStatistics.mfFitness = CSng(IIf(.moBTEquityStatistics.dblAveLossDollar <> 0, .moBTEquityStatistics.dblAvgWinDollar / .moBTEquityStatistics.dblAveLossDollar, 0))
                    Case CStatistics.enuFitnessType.enuProfitFactor
                        oStatistics.mfFitness = .moBTEquityStatistics.fProfitFactor
                    Case Else
                        oStatistics.mfFitness = Single.MinValue
                End Select

                Select Case mnDeviationType
                    Case CStatistics.enuFitnessType.enuROIWDD
                        oStatistics.mfDeviation = oStatistics.mfDeviationROIWDD
                    Case CStatistics.enuFitnessType.enuROI
                        oStatistics.mfDeviation = oStatistics.mfDeviationROI
                    Case CStatistics.enuFitnessType.enuPPT
                        oStatistics.mfDeviation = oStatistics.mfDeviationPPT
                    Case CStatistics.enuFitnessType.enuHR
                        oStatistics.mfDeviation = oStatistics.mfDeviationHR
                    Case CStatistics.enuFitnessType.enuAvgWin
                        oStatistics.mfDeviation = oStatistics.mfDeviationAvgWin
                    Case CStatistics.enuFitnessType.enuAvgWinAvgLoss
                        oStatistics.mfDeviation = oStatistics.mfDeviationAvgWinAvgLoss
                    Case CStatistics.enuFitnessType.enuProfitFactor
                        oStatistics.mfDeviation = oStatistics.mfDeviationProfitFactor
                    Case Else
                        oStatistics.mfDeviation = Single.MinValue
                End Select

                ' A run failing any limit gets Single.MinValue, so Evolve's sort puts it last. The
                ' deviation is negated before the test: with mfMaxDeviation 100, a deviation of
                ' -120 rejects the run, while -80 or any positive value passes.
                If (oStatistics.moBTEquityStatistics.nNumberOfTrades < mnMinNumTrades) OrElse _
                   (oStatistics.moBTEquityStatistics.fMaxDrawDownPercent > mfMaxDrawDown) OrElse _
                   (-1 * oStatistics.mfDeviation > mfMaxDeviation) Then
                    oStatistics.mfFitness = Single.MinValue
                End If
            End With

            nIndex = nIteration Mod (mnPopulationSize + mnSurvivors)
            matPopulation(nIndex).fFitness = oStatistics.mfFitness

        Catch ex As System.Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sProjectStack)

            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProjectStack, False)

        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the population from the saved candidate keys. A missing gene key falls back to the
    ''' parameter's current value and a missing fitness to Single.MinValue. The candidate for
    ''' nIteration is then copied into aoParam so the run resumes on it.
    ''' </summary>
    Public Overrides Sub LoadSettings(oIni As OTUtility2016.CIni, aoParam() As CParam, nIteration As Integer)
        Dim sProjectStack As String = String.Empty

        Try

            Dim i As Integer
            Dim j As Integer
            Dim nIndex As Integer


            If aoParam Is Nothing Then Exit Sub

            ' mnSurvivors is set only by InitializePopulation, so on a fresh instance this sizes
            ' the array to mnPopulationSize alone.
            ReDim matPopulation(mnPopulationSize + mnSurvivors - 1)
            For i = 0 To mnPopulationSize + mnSurvivors - 1
                matPopulation(i) = New TypeChromosome
                With matPopulation(i)
                    ReDim .aoGenes(aoParam.Length - 1)
                    For j = 0 To aoParam.Length - 1
                        .aoGenes(j) = New CParam
                        .aoGenes(j).fValue = oIni.LoadData("Strategy Wizard", "Candidate " & i & " Param " & j, aoParam(j).fValue)
                        ' Name and type come from the matching parameter; candidates differ only
                        ' in fValue.
                        .aoGenes(j).asParam = aoParam(j).asParam
                        .aoGenes(j).nType = aoParam(j).nType
                    Next j

                    .fFitness = oIni.LoadData("Strategy Wizard", "Candidate " & i & " Function", Single.MinValue)
                End With
            Next i

            nIndex = nIteration Mod (mnPopulationSize + mnSurvivors)
            For i = 0 To aoParam.Length - 1
                aoParam(i).fValue = matPopulation(nIndex).aoGenes(i).fValue
            Next i

        Catch ex As System.Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sProjectStack)

            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProjectStack, False)

        End Try
    End Sub

    ''' <summary>
    ''' Writes the settings the constructor reads, then each candidate's gene values and fitness
    ''' under the keys LoadSettings reads.
    ''' </summary>
    Public Overrides Sub SaveSettings(oIni As OTUtility2016.CIni, aoParam() As CParam, nIteration As Integer)
        Dim sProjectStack As String = String.Empty

        Try

            Dim i As Integer
            Dim j As Integer

            oIni.SaveData("Strategy Wizard", "Candidates", mnPopulationSize)
            oIni.SaveData("Strategy Wizard", "SearchRandomization", mnRandomization)
            oIni.SaveData("Strategy Wizard", "Randomization", mnMutationRate)
            oIni.SaveData("Strategy Wizard", "ManualStop", mbManualStop)
            oIni.SaveData("Strategy Wizard", "MaxIterations", mnMaxIterations)
            oIni.SaveData("Strategy Wizard", "MinTrades", mnMinNumTrades)
            oIni.SaveData("Strategy Wizard", "MaxDrawDown", mfMaxDrawDown)
            oIni.SaveData("Strategy Wizard", "MaxDeviation", mfMaxDeviation)
            oIni.SaveData("Strategy Wizard", "Reinitialize", mnReinitialize)
            ' The enumerations are stored as integers.
            oIni.SaveData("Strategy Wizard", "Function", CInt(mnFitnessType))
            oIni.SaveData("Strategy Wizard", "DeviationFunction", CInt(mnDeviationType))

            ' Before any population exists only the settings are written.
            If matPopulation Is Nothing Then Exit Sub
            For i = 0 To matPopulation.Length - 1
                For j = 0 To matPopulation(i).aoGenes.Length - 1
                    oIni.SaveData("Strategy Wizard", "Candidate " & i & " Param " & j, matPopulation(i).aoGenes(j).fValue)
                Next j
                oIni.SaveData("Strategy Wizard", "Candidate " & i & " Function", matPopulation(i).fFitness)
            Next i
        Catch ex As System.Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sProjectStack)

            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProjectStack, False)

        End Try
    End Sub

    ''' <summary>
    ''' Shared by Initialize and SelectNewParameters. Reseeding runs first because it sets
    ''' mnSurvivors, which the modulus below depends on. Breeding runs whenever the slot index is 0,
    ''' and then that slot's genes go into aoParam. Example with 25 candidates and 5 survivors:
    ''' iterations 0, 30 and 60 breed, and iteration 31 runs slot 1.
    ''' </summary>
    Private Function DoNewParameters(aoParam() As CParam, oStrategyMgr As OTVotingEngine2016.CStrategyManager, nIteration As Integer, ByVal dblPermutations As Double) As Boolean
        Dim nIndex As Integer
        Dim i As Integer

        ' IEEERemainder is 0 only at exact multiples, iteration 0 included.
        If Math.IEEERemainder(nIteration, mnReinitialize) = 0 Then InitializePopulation(aoParam)
        If (nIteration Mod (mnPopulationSize + mnSurvivors)) = 0 Then Evolve(aoParam, dblPermutations)

        'Select own parameters...
        nIndex = nIteration Mod (mnPopulationSize + mnSurvivors)
        For i = 0 To aoParam.Length - 1
            aoParam(i).fValue = matPopulation(nIndex).aoGenes(i).fValue
        Next i

        'Apply user parameters...
        ApplyParameters(aoParam, oStrategyMgr)

        ' Gives False at iteration 0 and at each multiple of the limit, and True otherwise. The
        ' limit is dblPermutations with manual stop, otherwise mnMaxIterations. With 10000,
        ' iteration 9999 gives True and 10000 gives False.
        DoNewParameters = IIf(mbManualStop = True, nIteration > 0 AndAlso nIteration Mod dblPermutations <> 0, nIteration > 0 AndAlso nIteration Mod mnMaxIterations <> 0)
    End Function

    ''' <summary>
    ''' Fills every slot with random genes, discarding earlier candidates and their fitness; fitness
    ''' starts at the Structure default 0.
    ''' </summary>
    Private Sub InitializePopulation(aoParam() As CParam)
        Dim i As Integer
        Dim j As Integer


        'Calculate the number of survivors from last iteration...
        mnSurvivors = CInt(Math.Max(1, (100 - mnRandomization) / 100 * mnPopulationSize))

        ReDim matPopulation(mnPopulationSize + mnSurvivors - 1)

        ' Reseeds Rnd from the system timer so each reinitialization draws different candidates.
        Randomize()
        For i = 0 To mnPopulationSize + mnSurvivors - 1
            matPopulation(i) = New TypeChromosome
            With matPopulation(i)
                ReDim .aoGenes(aoParam.Length - 1)
                For j = 0 To aoParam.Length - 1
                    .aoGenes(j) = New CParam
                    .aoGenes(j).fValue = RandomizeParameter(aoParam(j))
                    .aoGenes(j).asParam = aoParam(j).asParam
                    .aoGenes(j).nType = aoParam(j).nType
                Next j
            End With
        Next i
    End Sub

    ''' <summary>
    ''' Rnd() * (NumSteps + 1) - 0.5 lies in [-0.5, NumSteps + 0.5), and CLng rounds it to a step
    ''' from 0 to NumSteps. For example, NumSteps 4 and Rnd 0.7 give 3.0, so the value is fMin + 3 *
    ''' fIncrement. A custom parameter uses that value as an index into its comma-separated list.
    ''' With NumSteps 0 the current fValue is returned.
    ''' </summary>
    Private Function RandomizeParameter(oParameter As CParam) As Single
        Dim fValue As Single

        If oParameter.NumSteps > 0 Then
            'Randomize... add a little error to allow diversity.
            fValue = oParameter.fMin + CLng(Rnd() * (oParameter.NumSteps + 1) - 0.5) * oParameter.fIncrement
            If oParameter.nMethod = enuOptimizationMethod.enuCustom Then
                RandomizeParameter = CSng(oParameter.sCustomValues.Split(",".ToCharArray())(CInt(fValue)))
            Else
                RandomizeParameter = fValue
            End If
        Else
            RandomizeParameter = oParameter.fValue
        End If
    End Function

    ''' <summary>
    ''' Puts in a new CParam instead of editing the old one. Crossover copies gene references, so
    ''' one gene object can belong to several chromosomes, and the new object confines the change to
    ''' this one.
    ''' </summary>
    Private Sub ResetIndividual(nIndividual As Integer, nGene As Integer, oParam As CParam)
        matPopulation(nIndividual).aoGenes(nGene) = New CParam
        matPopulation(nIndividual).aoGenes(nGene).fValue = RandomizeParameter(oParam)
        matPopulation(nIndividual).aoGenes(nGene).asParam = oParam.asParam
        matPopulation(nIndividual).aoGenes(nGene).nType = oParam.nType
    End Sub

    ''' <summary>
    ''' Breeds in place in five passes: sort by fitness, crossover into the offspring slots,
    ''' mutation, duplicate removal, then repair of empty genes.
    ''' </summary>
    Private Sub Evolve(aoParam() As CParam, ByVal dblPermutations As Double)
        Dim i As Integer
        Dim j As Integer
        Dim z As Integer
        Dim nOrphan As Integer
        Dim nUnique As Integer
        Dim bIdentical As Boolean
        Dim tTemp As TypeChromosome
        Dim maoNextGeneration() As TypeChromosome

        'NOTE:  The original optimization algorithm (prior to splitting into classes) did
        'all the combinatorial mixing first and then mutated until all possible combinations were
        'exhausted.  
        'There is a problem with this technique, the earlier mutations represent a severe handicap
        'to subsequent mutations and thus reduce the evolution to finding the best possible 
        'permutation of the original best breed before beginning the strategy wizard evolution.
        'Thus, since the variables are already initialized with the best possible parameter values
        'at the beginning of an evolution, we will also keep the best parameters at the beginning of
        'this evolution.
        'This approach was selected because, unlike beginning the evolution with a random population
        'as in Genetic algorithm, the strategy wizard already knows the best potential values for
        'all parameters so the problem is vastly reduced to filling in the blanks that the user
        'didn't have time to fill in during the setup.. hence the name "Strategy Wizard".


        'Sort the population according to fitness...
        For i = 0 To mnPopulationSize + mnSurvivors - 2
            ' Exchange sort with the best fitness first, so runs marked Single.MinValue sink to
            ' the end.
            For j = i + 1 To mnPopulationSize + mnSurvivors - 1
                If matPopulation(i).fFitness < matPopulation(j).fFitness Then
                    tTemp = matPopulation(j)
                    matPopulation(j) = matPopulation(i)
                    matPopulation(i) = tTemp
                End If
            Next j
        Next i

        'Mix the top genes and pass them to the off-spring...
        ReDim maoNextGeneration(mnPopulationSize - 1)
        ' Offspring start with fitness 0 and empty gene slots.
        For i = 0 To mnPopulationSize - 1
            maoNextGeneration(i) = New TypeChromosome
            ReDim maoNextGeneration(i).aoGenes(aoParam.Length - 1)
        Next i
        ' Pairs neighbours in the ranking (0 and 1, 2 and 3, and so on), and each pair trades its
        ' genes from a random crossover point onward. With 25 candidates, Floor(11.5) = 11 gives
        ' 12 pairs and 24 children, so child 24 keeps empty genes for the later passes to fill.
        For i = 0 To Math.Floor(mnPopulationSize / 2 - 1)
            ' Rounds to a crossover point from 0 to Length - 1. At 0 every gene is traded, so each
            ' child is a copy of the other parent.
            nOrphan = CShort(Rnd() * (aoParam.Length - 1) + 0.5)
            For j = 0 To aoParam.Length - 1
                If j < nOrphan Then
                    maoNextGeneration(2 * i).aoGenes(j) = matPopulation(2 * i).aoGenes(j)
                    maoNextGeneration(2 * i + 1).aoGenes(j) = matPopulation(2 * i + 1).aoGenes(j)
                Else
                    maoNextGeneration(2 * i).aoGenes(j) = matPopulation(2 * i + 1).aoGenes(j)
                    maoNextGeneration(2 * i + 1).aoGenes(j) = matPopulation(2 * i).aoGenes(j)
                End If
            Next j
        Next i
        ' Children overwrite every slot after the first mnSurvivors, so the top-ranked chromosomes
        ' carry over with their fitness. Parents were read into maoNextGeneration first because
        ' these slots are among them.
        For i = 0 To mnPopulationSize - 1
            matPopulation(i + mnSurvivors) = maoNextGeneration(i)
        Next i

        'Mutate the population...
        For i = mnSurvivors To mnPopulationSize + mnSurvivors - 1
            If mnMutationRate > Rnd() * 100 Then
                'Mutate one gene in this chromosome...
                'Changed to a random mutation rate so that complete population
                'convergence becomes less likely.
                nOrphan = CShort(Rnd() * aoParam.Length - 0.5)
                ResetIndividual(i, nOrphan, aoParam(nOrphan))
                matPopulation(i).fFitness = Single.MinValue
            End If
        Next i

        'Remove identical chromosomes from the population
        '(Clone or identical parent problem)...
        For i = 0 To mnPopulationSize + mnSurvivors - 1
            'quit if maximum permutations reached...
            If (i >= dblPermutations) AndAlso (dblPermutations > 0) Then Exit For
            For j = i + 1 To mnPopulationSize + mnSurvivors - 1
                'quit if maximum permutations reached...
                If (j >= dblPermutations) AndAlso (dblPermutations > 0) Then Exit For
                nUnique = 0
                Do
                    bIdentical = False
                    ' OR over all earlier slots, so a match with any one counts.
                    For z = 0 To j - 1
                        bIdentical = bIdentical Or matPopulation(z).CompareTo(matPopulation(j))
                    Next z

                    If Not bIdentical Then
                        'Chromosomes are unique...
                        Exit Do
                    End If

                    'Chromosomes are identical...
                    For z = 0 To aoParam.Length - 1
                        ResetIndividual(j, z, aoParam(z))
                    Next z
                    ' Single.MinValue marks the redrawn chromosome as unscored. After 1001 redraws
                    ' the loop gives up and keeps the last draw.
                    matPopulation(j).fFitness = Single.MinValue

                    'Discovered a quick fix for locked evolution.
                    'Try mutating the identical chromosome... if it's not right, 
                    'evolution will handle it appropriately...
                    nUnique += 1
                    'Insert safety here, if the chromosomes stay identical for 1000 loops then exit.
                    If nUnique > 1000 Then Exit Do
                Loop
            Next j
        Next i

        'Check for incomplete chromosomes...
        For j = 0 To mnPopulationSize + mnSurvivors - 1
            For i = 0 To aoParam.Length - 1
                If matPopulation(j).aoGenes(i) Is Nothing Then ResetIndividual(j, i, aoParam(i))
            Next i
        Next j
    End Sub


End Class
