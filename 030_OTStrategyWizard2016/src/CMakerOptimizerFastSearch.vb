' Runs a genetic search over which choice each strategy block uses, trying one candidate per
' iteration and breeding a new generation once every slot has been scored. The population holds
' mnSurvivors kept candidates followed by mnPopulationSize children. The iteration number modulo
' that total picks the slot that DoNewBlocks copies into the blocks and that SetFitness later
' scores, so both must get the same iteration. Evolve sorts, keeps the best, crosses and mutates
' the rest and redraws duplicates. SaveSettings and LoadSettings store the settings and the whole
' population in the experiment file and read them back.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports DrasaDex.modOTError
Imports OTStrategyWizard2016.CStatistics.enuFitnessType

Public Class CMakerOptimizerFastSearch
    Inherits CMakerOptimizerBase

    ''' <summary>
    ''' One candidate: a gene per block, in the same order as aoBlock, holding its chosen strategy
    ''' and unique ID, plus its last score; Single.MinValue marks a rejected, mutated or redrawn
    ''' candidate.
    ''' </summary>
    Friend Structure TypeChromosome
        Dim aoGenes() As CBlock
        Dim fFitness As Single

        ''' <summary>
        ''' Equality test, not an ordering: True when every gene up to the first empty gene of
        ''' tChromosome has the same strategy and unique ID here, so a candidate with an empty gene
        ''' counts as a duplicate. It walks tChromosome's gene count, so this chromosome needs at
        ''' least that many genes.
        ''' </summary>
        Public Function CompareTo(ByVal tChromosome As TypeChromosome) As Boolean
            Dim nGene As Integer

            For nGene = 0 To tChromosome.aoGenes.Length - 1
                If tChromosome.aoGenes(nGene) Is Nothing Then
                    Return True
                End If

                If aoGenes(nGene).sCurrentStrategy <> tChromosome.aoGenes(nGene).sCurrentStrategy Then
                    Return False
                End If

                If aoGenes(nGene).sCurrentUniqueID <> tChromosome.aoGenes(nGene).sCurrentUniqueID Then
                    Return False
                End If
            Next

            Return True
        End Function
    End Structure

    ''' <summary>
    ''' Slots 0 to mnSurvivors - 1 hold the best candidates kept by Evolve; the next
    ''' mnPopulationSize slots hold their children.
    ''' </summary>
    Private matPopulation() As TypeChromosome
    Private mnPopulationSize As Integer
    ''' <summary>
    ''' Percent of the population not kept as survivors.
    ''' </summary>
    Private mnRandomization As Integer
    Private mnReinitialize As Integer
    ''' <summary>
    ''' Percent chance per child that Evolve redraws one gene.
    ''' </summary>
    Private mnMutationRate As Integer
    Private mnSurvivors As Integer

    ''' <summary>
    ''' When True, DoNewBlocks measures its stop point against the permutation count instead of
    ''' mnMaxIterations.
    ''' </summary>
    Private mbManualStop As Boolean
    Private mnMaxIterations As Integer
    ''' <summary>
    ''' Limits used by SetFitness; a candidate breaking any of them scores Single.MinValue.
    ''' </summary>
    Private mnMinNumTrades As Integer
    Private mfMaxDrawDown As Single
    Private mfMaxDeviation As Single
    Private mnFitnessType As CStatistics.enuFitnessType
    Private mnDeviationType As CStatistics.enuFitnessType

    ' The search settings as SaveSettings writes them to the experiment file; the survivors as InitializePopulation
    ' counts them, so a saved population is read back whole.
    Public Sub New(ByVal oIni As OTUtility2016.CIni)
        mnPopulationSize = oIni.LoadData("Strategy Maker", "Candidates", 25)
        mnRandomization = oIni.LoadData("Strategy Maker", "SearchRandomization", 80)
        mnMutationRate = oIni.LoadData("Strategy Maker", "Randomization", 10)
        mbManualStop = oIni.LoadData("Strategy Maker", "ManualStop", False)
        mnMaxIterations = oIni.LoadData("Strategy Maker", "MaxIterations", 10000)
        mnMinNumTrades = oIni.LoadData("Strategy Maker", "MinTrades", 10)
        mfMaxDrawDown = oIni.LoadData("Strategy Maker", "MaxDrawDown", 50)
        mfMaxDeviation = oIni.LoadData("Strategy Maker", "MaxDeviation", 100)
        mnReinitialize = oIni.LoadData("Strategy Maker", "Reinitialize", 5000)
        mnFitnessType = oIni.LoadData("Strategy Maker", "Function", CStatistics.enuFitnessType.enuProfitFactor)
        mnDeviationType = oIni.LoadData("Strategy Maker", "DeviationFunction", CStatistics.enuFitnessType.enuProfitFactor)
        ' Survivors are the kept share rounded by CInt, at least 1: Randomization 80 with 25
        ' candidates gives 0.2 * 25 = 5, Randomization 90 gives 2.5, which CInt rounds to the even
        ' 2, and 100 gives 0, raised to 1.
        mnSurvivors = CInt(Math.Max(1, ((100 - mnRandomization) / 100) * mnPopulationSize))
    End Sub

    ''' <summary>
    ''' Runs DoNewBlocks as iteration 0, which builds a random population, evolves it once and
    ''' applies slot 0; its return value is dropped. Only exceptions for which FilterNativeException
    ''' returns True are caught and logged; others reach the caller.
    ''' </summary>
    Public Overrides Sub Initialize(ByVal sStrategy As String, ByVal aoBlock() As CBlock, ByVal oStrategyMgr As OTVotingEngine2016.CStrategyManager)
        Dim sMsg As String = String.Empty
        Try
            DoNewBlocks(sStrategy, aoBlock, oStrategyMgr)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMsg, False)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True while the search should go on; after a logged exception the function keeps its
    ''' default, False.
    ''' </summary>
    Public Overrides Function SelectNewBlocks(ByVal sStrategy As String, ByVal aoBlock() As CBlock, ByVal oStrategyMgr As OTVotingEngine2016.CStrategyManager, ByVal nIteration As Integer, ByVal dblPermutations As Double) As Boolean
        Dim sMsg As String = String.Empty
        Try
            SelectNewBlocks = DoNewBlocks(sStrategy, aoBlock, oStrategyMgr, nIteration, dblPermutations)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMsg, False)
        End Try
    End Function

    ''' <summary>
    ''' The score goes into slot nIteration Mod (mnPopulationSize + mnSurvivors), so this must be
    ''' called with the iteration DoNewBlocks used for the same candidate.
    ''' </summary>
    Public Overrides Sub SetFitness(ByVal aoBlock() As CBlock, ByVal nIteration As Integer, ByVal oStatistics As CStatistics)
        Dim sMsg As String = String.Empty
        Try
            Dim nIndex As Integer

            With oStatistics
                Select Case mnFitnessType
                    Case CStatistics.enuFitnessType.enuROIWDD
                        oStatistics.mfFitness = .moBTEquityStatistics.fReturnDrawDownRatio
                    Case enuROI
                        oStatistics.mfFitness = .moBTEquityStatistics.fROI
                    Case enuPPT
                        oStatistics.mfFitness = .moBTEquityStatistics.fAvgGainPercent
                    Case enuHR
                        oStatistics.mfFitness = CSng(.moBTEquityStatistics.dblHR)
                    Case enuAvgWin
                        oStatistics.mfFitness = CSng(.moBTEquityStatistics.dblAvgWinDollar)
                    Case enuAvgWinAvgLoss
                        ' Average win over average loss, or 0 when the loss is 0; IIf computes the
                        ' division either way, but VB's / by 0 does not throw.
                        oStatistics.mfFitness = IIf(.moBTEquityStatistics.dblAveLossDollar <> 0, .moBTEquityStatistics.dblAvgWinDollar / .moBTEquityStatistics.dblAveLossDollar, 0)
                    Case enuProfitFactor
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
                        ' An unknown deviation type gives Single.MinValue, whose negation is
                        ' Single.MaxValue, so the check below rejects the candidate.
                        oStatistics.mfDeviation = Single.MinValue
                End Select

                ' The deviation is negated before the test: with MaxDeviation 100, a deviation of
                ' -120 gives 120 > 100 and is rejected, while -80 or any positive deviation
                ' passes.
                If oStatistics.moBTEquityStatistics.nNumberOfTrades < mnMinNumTrades OrElse oStatistics.moBTEquityStatistics.fMaxDrawDownPercent > mfMaxDrawDown OrElse (-1 * oStatistics.mfDeviation > mfMaxDeviation) Then
                    oStatistics.mfFitness = Single.MinValue
                End If
            End With

            ' With 25 candidates and 5 survivors, iteration 47 writes slot 47 Mod 30 = 17.
            nIndex = nIteration Mod (mnPopulationSize + mnSurvivors)
            matPopulation(nIndex).fFitness = oStatistics.mfFitness
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMsg, False)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the population from the keys SaveSettings writes, sized with the survivors counted
    ''' in the constructor; a missing key falls back to the block's current choice and a missing
    ''' score to Single.MinValue. The candidate for nIteration is copied into aoBlock but not
    ''' applied to the strategy manager.
    ''' </summary>
    Public Overrides Sub LoadSettings(ByVal oIni As OTUtility2016.CIni, ByVal aoBlock() As CBlock, ByVal nIteration As Integer)
        Dim sMsg As String = String.Empty
        Try
            Dim nGene As Integer
            Dim nCandidate As Integer
            Dim nIndex As Integer
            Dim nBlock As Integer

            With oIni
                ReDim matPopulation(mnPopulationSize + mnSurvivors - 1)

                For nCandidate = 0 To mnPopulationSize + mnSurvivors - 1
                    matPopulation(nCandidate) = New TypeChromosome
                    With matPopulation(nCandidate)
                        ReDim .aoGenes(aoBlock.Length - 1)

                        For nGene = 0 To aoBlock.Length - 1
                            .aoGenes(nGene) = New CBlock
                            .aoGenes(nGene).sCurrentStrategy = oIni.LoadData("Strategy Maker", "Candidate " & CStr(nCandidate) & " Strategy " & nGene, aoBlock(nGene).sCurrentStrategy)
                            .aoGenes(nGene).sCurrentUniqueID = oIni.LoadData("Strategy Maker", "Candidate " & CStr(nCandidate) & " Block " & nGene, aoBlock(nGene).sCurrentUniqueID)
                            .aoGenes(nGene).asStrategy = aoBlock(nGene).asStrategy
                            .aoGenes(nGene).asUniqueID = aoBlock(nGene).asUniqueID
                            .aoGenes(nGene).nNumBlocks = aoBlock(nGene).nNumBlocks
                            .aoGenes(nGene).sType = aoBlock(nGene).sType
                        Next

                        .fFitness = oIni.LoadData("Strategy Maker", "Candidate " & CStr(nCandidate) & " Function", Single.MinValue)
                    End With
                Next

                nIndex = nIteration Mod (mnPopulationSize + mnSurvivors)
                For nBlock = 0 To aoBlock.Length - 1
                    aoBlock(nBlock).sCurrentStrategy = matPopulation(nIndex).aoGenes(nBlock).sCurrentStrategy
                    aoBlock(nBlock).sCurrentUniqueID = matPopulation(nIndex).aoGenes(nBlock).sCurrentUniqueID
                Next

            End With
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMsg, False)
        End Try
    End Sub

    ''' <summary>
    ''' The settings are written even when no population exists yet; the population part is skipped
    ''' while matPopulation is Nothing.
    ''' </summary>
    Public Overrides Sub SaveSettings(ByVal oIni As OTUtility2016.CIni, ByVal aoBlock() As CBlock, ByVal nIteration As Integer)
        Dim sMsg As String = String.Empty
        Try
            Dim nGene As Integer
            Dim nCandidate As Integer

            With oIni
                .SaveData("Strategy Maker", "Candidates", mnPopulationSize)
                .SaveData("Strategy Maker", "SearchRandomization", mnRandomization)
                .SaveData("Strategy Maker", "Randomization", mnMutationRate)
                .SaveData("Strategy Maker", "ManualStop", mbManualStop)
                .SaveData("Strategy Maker", "MaxIterations", mnMaxIterations)
                .SaveData("Strategy Maker", "MinTrades", mnMinNumTrades)
                .SaveData("Strategy Maker", "MaxDrawDown", mfMaxDrawDown)
                .SaveData("Strategy Maker", "MaxDeviation", mfMaxDeviation)
                .SaveData("Strategy Maker", "Reinitialize", mnReinitialize)
                .SaveData("Strategy Maker", "Function", CInt(mnFitnessType))
                .SaveData("Strategy Maker", "DeviationFunction", CInt(mnDeviationType))

                If matPopulation Is Nothing Then
                    Exit Sub
                End If

                For nCandidate = 0 To matPopulation.Length - 1
                    With matPopulation(nCandidate)
                        For nGene = 0 To .aoGenes.Length - 1
                            oIni.SaveData("Strategy Maker", "Candidate " & CStr(nCandidate) & " Strategy " & nGene, matPopulation(nCandidate).aoGenes(nGene).sCurrentStrategy)
                            oIni.SaveData("Strategy Maker", "Candidate " & CStr(nCandidate) & " Block " & nGene, matPopulation(nCandidate).aoGenes(nGene).sCurrentUniqueID)
                        Next

                        oIni.SaveData("Strategy Maker", "Candidate " & CStr(nCandidate) & " Function", matPopulation(nCandidate).fFitness)
                    End With
                Next
            End With
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMsg, False)
        End Try
    End Sub

    ''' <summary>
    ''' Serves one iteration: rebuild the population when due, breed a generation at the start of
    ''' each pass over the slots, then copy the slot's candidate into aoBlock and apply it. This
    ''' order makes the population exist before Evolve and the copy at iteration 0.
    ''' </summary>
    Private Function DoNewBlocks(ByVal sStrategy As String, ByVal aoBlock() As CBlock, ByVal oStrategyMgr As OTVotingEngine2016.CStrategyManager, Optional ByVal nIteration As Integer = 0, Optional ByVal dblPermutations As Double = 0) As Boolean
        Dim nIndex As Integer
        Dim nGene As Integer

        ' IEEERemainder is 0 only at exact multiples of mnReinitialize, iteration 0 included: with
        ' 5000, iterations 0, 5000 and 10000 rebuild. A Reinitialize of 0 gives NaN, which never
        ' equals 0.
        If Math.IEEERemainder(nIteration, mnReinitialize) = 0 Then
            'Reinitialize the entire population
            InitializePopulation(aoBlock)
        End If

        ' With 30 slots, iterations 0, 30 and 60 evolve, so each slot is tried once between them;
        ' at iteration 0 every score is still 0.
        If (nIteration Mod (mnPopulationSize + mnSurvivors) = 0) Then
            Evolve(aoBlock, dblPermutations)
        End If

        nIndex = nIteration Mod (mnPopulationSize + mnSurvivors)
        For nGene = 0 To aoBlock.Length - 1
            aoBlock(nGene).sCurrentStrategy = matPopulation(nIndex).aoGenes(nGene).sCurrentStrategy
            aoBlock(nGene).sCurrentUniqueID = matPopulation(nIndex).aoGenes(nGene).sCurrentUniqueID
        Next

        ApplyBlocks(sStrategy, aoBlock, oStrategyMgr, False)

        ' False at iteration 0 and at each multiple of the limit, True otherwise: with
        ' MaxIterations 10000, iteration 10000 gives False and 10001 True. IIf evaluates both
        ' branches, so both Mod expressions run whatever the stop mode.
        DoNewBlocks = IIf(mbManualStop, IIf(nIteration <= 0 OrElse nIteration Mod dblPermutations = 0, False, True), _
                        IIf(nIteration <= 0 OrElse nIteration Mod mnMaxIterations = 0, False, True))
    End Function

    ''' <summary>
    ''' Recounts survivors with the constructor's formula and gives every gene of every slot a
    ''' random choice; each gene shares its block's choice arrays by reference. Randomize reseeds
    ''' Rnd from the system timer.
    ''' </summary>
    Private Sub InitializePopulation(ByVal aoBlock() As CBlock)
        Dim nCandidate As Integer
        Dim nBlock As Integer

        mnSurvivors = CInt(Math.Max(1, ((100 - mnRandomization) / 100) * mnPopulationSize))
        ReDim matPopulation(mnPopulationSize + mnSurvivors - 1)

        Randomize()

        For nCandidate = 0 To mnPopulationSize + mnSurvivors - 1
            matPopulation(nCandidate) = New TypeChromosome
            With matPopulation(nCandidate)
                ReDim .aoGenes(aoBlock.Length - 1)

                For nBlock = 0 To aoBlock.Length - 1
                    .aoGenes(nBlock) = New CBlock
                    Dim nRandom As Integer = RandomizeBlock(aoBlock(nBlock))
                    .aoGenes(nBlock).sCurrentStrategy = aoBlock(nBlock).asStrategy(nRandom)
                    .aoGenes(nBlock).sCurrentUniqueID = aoBlock(nBlock).asUniqueID(nRandom)
                    .aoGenes(nBlock).asStrategy = aoBlock(nBlock).asStrategy
                    .aoGenes(nBlock).asUniqueID = aoBlock(nBlock).asUniqueID
                    .aoGenes(nBlock).nNumBlocks = aoBlock(nBlock).nNumBlocks
                    .aoGenes(nBlock).sType = aoBlock(nBlock).sType
                Next
            End With
        Next
    End Sub

    ''' <summary>
    ''' Gives an index from 0 to NumSteps - 1, and 0 for a block with 0 or 1 steps. With 4 steps,
    ''' Rnd * 4 - 0.5 lies in [-0.5, 3.5) and CInt rounds it to 0 through 3; the clamp keeps the
    ''' result in range.
    ''' </summary>
    Private Function RandomizeBlock(ByVal oBlock As CBlock) As Integer
        If oBlock.NumSteps <= 1 Then
            RandomizeBlock = 0
            Exit Function
        End If

        RandomizeBlock = CInt(Rnd() * oBlock.NumSteps - 0.5)
        RandomizeBlock = CInt(Math.Max(Math.Min(oBlock.NumSteps - 1, RandomizeBlock), 0))
    End Function

    ''' <summary>
    ''' Puts a new CBlock in the gene instead of editing the old one, since after crossover one gene
    ''' object can belong to several candidates and an in-place edit would change them all.
    ''' </summary>
    Private Sub ResetIndividual(ByVal nIndividual As Integer, ByVal nGene As Integer, ByVal oBlock As CBlock)
        With matPopulation(nIndividual)
            .aoGenes(nGene) = New CBlock
            Dim nIndex As Integer = RandomizeBlock(oBlock)     'Randomizes it

            .aoGenes(nGene).nCurrentIndex = nIndex
            .aoGenes(nGene).sCurrentStrategy = oBlock.asStrategy(nIndex)
            .aoGenes(nGene).sCurrentUniqueID = oBlock.asUniqueID(nIndex)

            .aoGenes(nGene).asStrategy = oBlock.asStrategy
            .aoGenes(nGene).asUniqueID = oBlock.asUniqueID
            .aoGenes(nGene).nNumBlocks = oBlock.nNumBlocks
            .aoGenes(nGene).sType = oBlock.sType
        End With
    End Sub

    ''' <summary>
    ''' Children start with a score of 0 unless mutated or redrawn, and every slot, survivors
    ''' included, is scored again on the next pass.
    ''' </summary>
    Private Sub Evolve(ByVal aoBlock() As CBlock, ByVal dblPermutations As Double)
        Dim nIndividual As Integer
        Dim nIndividual2 As Integer
        Dim nBlock As Integer
        Dim nCrossOverPoint As Integer
        Dim mNewPopulation() As TypeChromosome
        Dim blnChildMatch As Boolean
        Dim nAttempts As Integer

        'Sort the individual list from highest fitnesss to almost lowest fitness
        For nIndividual = 0 To mnPopulationSize + mnSurvivors - 2
            For nIndividual2 = nIndividual + 1 To mnPopulationSize + mnSurvivors - 1
                ' Exchange sort, highest score first, so Single.MinValue candidates sink and slots
                ' 0 to mnSurvivors - 1 end up holding the best.
                If matPopulation(nIndividual).fFitness < matPopulation(nIndividual2).fFitness Then
                    Dim tTemp As TypeChromosome = matPopulation(nIndividual2)
                    matPopulation(nIndividual2) = matPopulation(nIndividual)
                    matPopulation(nIndividual) = tTemp
                End If
            Next
        Next

        'Discard the lowest numbers and replace with combinations of the top numbers
        ReDim mNewPopulation(mnPopulationSize - 1)
        For nIndividual = 0 To mnPopulationSize - 1
            mNewPopulation(nIndividual) = New TypeChromosome
            ReDim mNewPopulation(nIndividual).aoGenes(aoBlock.Length - 1)
        Next

        'Crossover - Pick any two idividuals and swap their genes from some random crossover point
        For nIndividual = 0 To Math.Floor(mnPopulationSize / 2 - 1)
            ' Pairs are sorted slots 2i and 2i+1. The point, rounded Rnd * (n - 1) + 0.5, runs 0
            ' to n - 1: with 3 blocks and point 1, child 2i keeps gene 0 and takes genes 1 and 2
            ' from its partner. With 25 candidates the loop runs 0 to 11, so child 24 keeps empty
            ' genes.
            nCrossOverPoint = CShort(Rnd() * (aoBlock.Length - 1) + 0.5) 'Give people a chance of being at a crossover point from one individual to the other
            For nBlock = 0 To aoBlock.Length - 1
                If nBlock < nCrossOverPoint Then
                    mNewPopulation(2 * nIndividual).aoGenes(nBlock) = matPopulation(2 * nIndividual).aoGenes(nBlock)        'Just copy genes up to the crossover point
                    mNewPopulation(2 * nIndividual + 1).aoGenes(nBlock) = matPopulation(2 * nIndividual + 1).aoGenes(nBlock)        'Just copy genes up to the crossover point
                Else
                    mNewPopulation(2 * nIndividual).aoGenes(nBlock) = matPopulation(2 * nIndividual + 1).aoGenes(nBlock)        'Copy juicy genes past the crossover point
                    mNewPopulation(2 * nIndividual + 1).aoGenes(nBlock) = matPopulation(2 * nIndividual).aoGenes(nBlock)        'Copy juicy genes past the crossover point
                End If
            Next
        Next

        'Move the children into the next generation
        For nIndividual = 0 To mnPopulationSize - 1
            ' The top mnSurvivors candidates stay in place; gene objects are copied by reference,
            ' not cloned.
            matPopulation(nIndividual + mnSurvivors) = mNewPopulation(nIndividual)    'Send the total population progeny into the next generation
        Next

        'Mutate - Every survival population is exempted from mutation.
        For nIndividual = mnSurvivors To mnPopulationSize + mnSurvivors - 1
            ' Rnd * 100 lies in [0, 100), so a rate of 10 mutates about one child in ten, 0 none
            ' and 100 all.
            If mnMutationRate > Rnd() * 100 Then        'Mutation Probability
                ' Gene index from 0 to the block count - 1; ResetIndividual gives it a new CBlock
                ' and the choice is then drawn again into it.
                nCrossOverPoint = CShort(Rnd() * aoBlock.Length - 0.5)                         'Point to switch
                ResetIndividual(nIndividual, nCrossOverPoint, aoBlock(nCrossOverPoint))

                nBlock = RandomizeBlock(aoBlock(nCrossOverPoint))

                matPopulation(nIndividual).aoGenes(nCrossOverPoint).nCurrentIndex = nBlock
                matPopulation(nIndividual).aoGenes(nCrossOverPoint).sCurrentStrategy = aoBlock(nCrossOverPoint).asStrategy(nBlock)
                matPopulation(nIndividual).aoGenes(nCrossOverPoint).sCurrentUniqueID = aoBlock(nCrossOverPoint).asUniqueID(nBlock)

                matPopulation(nIndividual).fFitness = Single.MinValue
            End If
        Next

        For nIndividual = 0 To mnPopulationSize + mnSurvivors - 1
            ' With a positive dblPermutations only slots below it are forced apart, as fewer
            ' distinct combinations than slots cannot all differ.
            If nIndividual >= dblPermutations AndAlso dblPermutations > 0 Then
                Exit For
            End If

            For nIndividual2 = nIndividual + 1 To mnPopulationSize + mnSurvivors - 1
                If nIndividual2 >= dblPermutations AndAlso dblPermutations > 0 Then
                    Exit For
                End If

                nAttempts = 0
                ' Redraw the whole candidate while it matches any earlier slot, at most 1001
                ' tries; an empty gene also counts as a match, so the leftover child is redrawn
                ' here.
                Do
                    blnChildMatch = False
                    For nBlock = 0 To nIndividual2 - 1
                        blnChildMatch = blnChildMatch Or matPopulation(nBlock).CompareTo(matPopulation(nIndividual2))
                    Next

                    If Not blnChildMatch Then
                        Exit Do
                    End If

                    For nBlock = 0 To aoBlock.Length - 1
                        ResetIndividual(nIndividual2, nBlock, aoBlock(nBlock))
                    Next
                    matPopulation(nIndividual2).fFitness = Single.MinValue

                    nAttempts += 1
                    If nAttempts > 1000 Then
                        Exit Do
                    End If
                Loop
            Next
        Next

        ' Fills any gene still empty, such as the leftover child's when the pass above did not
        ' reach it.
        For nIndividual = 0 To mnPopulationSize + mnSurvivors - 1
            For nBlock = 0 To aoBlock.Length - 1
                If matPopulation(nIndividual).aoGenes(nBlock) Is Nothing Then
                    ResetIndividual(nIndividual, nBlock, aoBlock(nBlock))
                End If
            Next
        Next
    End Sub
End Class
