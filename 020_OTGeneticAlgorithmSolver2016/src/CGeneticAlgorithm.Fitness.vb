' Turns raw per-record indicator data into bin numbers, scores each candidate rule (chromosome)
' against those bins, and keeps the rules that meet the enabled constraints. RescaleDataSet must
' run first: it builds the bin boundaries (mafGridLong or mafGridShort), rewrites the data set in
' place as bin indices, and fills manLookUp with the record numbers that fall in each gene's bins.
' CalculateFitness walks manLookUp to find the records each rule matches and turns their
' per-record metrics into averages and a penalized fitness. OrderByFitness then sorts
' matPopulation, replaces duplicate rules with randomized ones, and adds qualifying rules to
' matGoodRules and the saved rules table. DiscretizeData maps new records onto the stored
' boundaries, and each public method logs the exceptions that FilterNativeException accepts.
Imports System.Runtime.Serialization
Imports System.Runtime.InteropServices
Imports OTUtility2016
Imports DrasaDex
Imports OTReportingEngine2016

Partial Public Class CGeneticAlgorithm
    Implements ISerializable

    'saved local properties:

    'grid of discrete data values

    ' The current population of solutions.
    'save rules

    Public Sub CalculateFitness(ByVal anDataSet(,) As Single, ByVal afProfit() As Single, ByVal afAPR() As Single, ByVal anBarsInTrade() As Integer, ByVal afSNR() As Single, ByVal afExcursion() As Single, ByVal afWildersRisk() As Single, ByVal afVBATarget() As Single, ByVal adDates() As Date, ByVal lNumRecs As Long, ByVal nGenes As Integer)
        ' A rule that collects more than this many counted trades is reset and its remaining
        ' candidate records are skipped.
        Const cnTooMany As Integer = 1000
        Dim sDetails As String = String.Empty
        Try
            ' These per-trade arrays live across the whole population loop. Each write goes to
            ' index .Hits, so ReDim Preserve keeps each array at the current chromosome's trade
            ' count, and only the first .Hits entries are read in the standard deviation step.
            Dim afAPRTrades() As Single = Nothing
            Dim afProfitTrades() As Single = Nothing
            Dim afHitRateTrades() As Single = Nothing
            Dim afSNRTrades() As Single = Nothing
            Dim afExcursionTrades() As Single = Nothing
            Dim afVBATargetTrades() As Single = Nothing
            Dim afWildersRiskTrades() As Single = Nothing
            Dim afAlternateFitnessTrades() As Single = Nothing
            Dim bHit As Boolean
            Dim nHitCount As Integer
            Dim nRecNum As Integer
            Dim nPrevRecNum As Integer
            Dim nGene As Integer
            Dim adTrades As List(Of Date)
            Dim nGeneNumber As Integer
            Dim nVBATarget As Single
            Dim nMinAPRWeight As Single
            Dim nMinHitsWeight As Single
            Dim nMinHitRateWeight As Single
            Dim nMinProfitWeight As Single
            Dim nMinUniquenessWeight As Single
            Dim nAlternateFitness As Single

            ' The loop covers the working population and the rule slots (mnNoOfRules) as one
            ' array.
            For i As Integer = 0 To mnPopulationSize + mnNoOfRules - 1 '++20080718
                With matPopulation(i)
                    ' The metrics below are built up with +=, so the chromosome is reset before
                    ' any accumulation.
                    .Reset()
                    'initialize
                    nHitCount = 0
                    nGeneNumber = 0
                    nPrevRecNum = -2 'start at -2 since we add 1 to next record number, so add 1 to -2 = -1, which is an invalid record number used to test if recnum is valid by testing recnum-previous recnum=1 (e.g. we are on day 2 of a trade) =-1 only true if day 1 of trade)
                    'count active genes
                    For j As Integer = 0 To nGenes - 1
                        ' A gene value of -1 means the gene is not part of this rule. Any other
                        ' value is the bin the record must fall into.
                        If .Genes(j) <> -1 Then .NumActiveGenes += 1
                    Next
                    'qualify rule by checking numactivegenes>=numgenestotest
                    If Not (mbDontCare And .NumActiveGenes < mnConstraintMinNumActiveGenes) Then
                        ' The first active gene drives the search. Only records in its manLookUp
                        ' bin list are candidates, and the later genes are used as filters.
                        Do While nGeneNumber < nGenes
                            'stop at the first gene that is used in this rule
                            If .Genes(nGeneNumber) <> -1 Then
                                Exit Do
                            End If
                            nGeneNumber += 1
                        Loop
                        ' manLookUp(gene, bin) lists the record numbers whose value for that gene
                        ' fell into that bin. Iterating it avoids scanning every record.
                        For nCount As Integer = 0 To manLookUp(nGeneNumber, .Genes(nGeneNumber)).Count - 1
                            bHit = True
                            'check next gene only (to shorten the search by about 9/10 (we loop from 1 to num genes with a shortcircuit), but it still trades almost 10 times as many as it used to
                            If nGeneNumber < nGenes - 1 Then
                                For nGene = nGeneNumber + 1 To nGenes - 1
                                    'if the gene is -1 then it is not used in this rule, so don't test it
                                    If .Genes(nGene) <> -1 Then
                                        ' anDataSet is indexed (gene, record) and holds bin
                                        ' indices. Any active later gene whose bin differs from
                                        ' this record's bin rejects the record.
                                        If .Genes(nGene) <> anDataSet(nGene, CInt(manLookUp(nGeneNumber, .Genes(nGeneNumber))(nCount))) Then
                                            'its not a hit
                                            bHit = False
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                            If bHit Then
                                ' The first hit of a chromosome zeroes its metrics, the local
                                ' VBA-target sum and the trade-date list. Later hits only add to
                                ' them.
                                If .Hits = 0 Then
                                    .Fitness = 0
                                    .Profit = 0
                                    .APR = 0
                                    .HitRate = 0
                                    .SignalToNoiseRatio = 0
                                    .WildersRisk = 0
                                    .AvgBarsInTrade = 0
                                    .Excursion = 0
                                    nVBATarget = 0
                                    .Uniqueness = 0
                                    adTrades = New List(Of Date)
                                End If
                                nRecNum = CInt(manLookUp(nGeneNumber, .Genes(nGeneNumber))(nCount))
                                'we can't have two trades in a row for a given rule
                                If nRecNum <> nPrevRecNum + 1 Then
                                    ' Each metric is added to its running sum and also stored per
                                    ' trade at index .Hits, before .Hits is incremented.
                                    .Profit += afProfit(nRecNum)
                                    ReDim Preserve afProfitTrades(.Hits)
                                    afProfitTrades(.Hits) = afProfit(nRecNum)
                                    .APR += afAPR(nRecNum)
                                    ReDim Preserve afAPRTrades(.Hits)
                                    afAPRTrades(.Hits) = afAPR(nRecNum)
                                    'hit rate scaling to profit per trade
                                    ReDim Preserve afHitRateTrades(.Hits)
                                    ' A trade counts as a win when its profit reaches
                                    ' mfConstraintMinHRProfit (if the hit-rate constraint is
                                    ' enabled) or 0 otherwise. Storing 100 or 0 per trade makes
                                    ' the mean of afHitRateTrades equal the HitRate percentage.
                                    If afProfit(nRecNum) >= CSng(IIf(mbConstraintMinHitRateEnabled, mfConstraintMinHRProfit, 0)) Then
                                        nHitCount += 1
                                        afHitRateTrades(.Hits) = 100.0!
                                    Else
                                        afHitRateTrades(.Hits) = 0
                                    End If
                                    .SignalToNoiseRatio += afSNR(nRecNum)
                                    ReDim Preserve afSNRTrades(.Hits)
                                    afSNRTrades(.Hits) = afSNR(nRecNum)
                                    .Excursion += afExcursion(nRecNum)
                                    ReDim Preserve afExcursionTrades(.Hits)
                                    afExcursionTrades(.Hits) = afExcursion(nRecNum)
                                    .WildersRisk += afWildersRisk(nRecNum)
                                    ReDim Preserve afWildersRiskTrades(.Hits)
                                    afWildersRiskTrades(.Hits) = afWildersRisk(nRecNum)
                                    nVBATarget += afVBATarget(nRecNum)
                                    ReDim Preserve afVBATargetTrades(.Hits)
                                    afVBATargetTrades(.Hits) = afVBATarget(nRecNum)
                                    .Hits += 1
                                    ' AvgBarsInTrade holds the sum of bars here and becomes a mean
                                    ' after the loop.
                                    .AvgBarsInTrade += anBarsInTrade(nRecNum)
                                    ' Only distinct trade dates are kept, so several trades on one
                                    ' date count once toward Uniqueness.
                                    If Not adTrades.Contains(adDates(nRecNum)) Then
                                        adTrades.Add(adDates(nRecNum))
                                    End If
                                End If
                                ' This is updated for every matching record, even a skipped one,
                                ' so a run 5, 6, 7 counts only 5. It works because RescaleDataSet
                                ' adds record numbers to each lookup list in ascending order.
                                nPrevRecNum = nRecNum
                                'for Dynamic Testing Issue, if the number of trades exceeds the cnTooMany min, then trash the rule to save graph CPU
                                If .Hits > cnTooMany Then
                                    'reset all values
                                    .Reset()
                                    ' The loop stops at once, so no more trades are added to the
                                    ' discarded rule.
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                    'adjust metrics for # of hits
                    If .Hits > 0 Then
                        ' Sums become per-trade means. The .Hits > 0 guard keeps these divisions
                        ' from dividing by zero.
                        .APR /= .Hits
                        .Profit /= .Hits
                        .AvgBarsInTrade /= .Hits
                        ' For example, 3 winning trades out of 4 gives a HitRate of 75.
                        .HitRate = (nHitCount / .Hits) * 100
                        .SignalToNoiseRatio /= .Hits
                        .Excursion /= .Hits
                        .WildersRisk /= .Hits
                        nVBATarget /= .Hits
                        ' For example, 4 trades on 3 distinct dates give a Uniqueness of 75.
                        .Uniqueness = (adTrades.Count / .Hits) * 100
                        'optimize all optimizable constraints
                        If mbConstraintMinHitRateEnabled Then nMinHitRateWeight = CSng(IIf(mfConstraintMinHitRate > 0, Math.Max((mfConstraintMinHitRate - .HitRate) / mfConstraintMinHitRate, 0.0!), 0))
                        If mbConstraintMinAPREnabled Then nMinAPRWeight = CSng(IIf(mfConstraintMinAPR > 0, Math.Max((mfConstraintMinAPR - .APR) / mfConstraintMinAPR, 0.0), 0))
                        If mbConstraintMinHitsEnabled Then nMinHitsWeight = CSng(IIf(mnConstraintMinHits > 0, Math.Max((mnConstraintMinHits - .Hits) / mnConstraintMinHits, 0.0), 0))
                        If mbConstraintMinProfitEnabled Then nMinProfitWeight = CSng(IIf(mfConstraintMinProfit > 0, Math.Max((mfConstraintMinProfit - .Profit) / mfConstraintMinProfit, 0.0), 0))
                        If mbConstraintMinUniquenessEnabled Then nMinUniquenessWeight = CSng(IIf(mfConstraintMinUniqueness > 0, Math.Max((mfConstraintMinUniqueness - .Uniqueness) / mfConstraintMinUniqueness, 0.0!), 0))
                        ' Fitness is the chosen metric times (1 - 1.5 × mean penalty weight).
                        ' Profit, APR and HitRate leave out their own weight and divide by 4,
                        ' while the others use all five weights and divide by 5. For example,
                        ' Profit 2 with only an APR weight of 0.2 gives 2 × (1 - 1.5 × 0.2 / 4) =
                        ' 1.85. A mean weight above 2/3 makes the factor negative.
                        Select Case mnFitnessType
                            Case enuFitnessType.enuProfit
                                .Fitness = .Profit * (1 - 1.5 * (nMinAPRWeight + nMinHitsWeight + nMinHitRateWeight + nMinUniquenessWeight) / 4.0)
                                nAlternateFitness = .Profit
                                ' Assigning an array copies the reference, so the standard
                                ' deviation below reads the per-trade values of the same metric
                                ' that fitness uses.
                                afAlternateFitnessTrades = afProfitTrades
                            Case enuFitnessType.enuAPR
                                .Fitness = .APR * (1 - 1.5 * (nMinHitRateWeight + nMinHitsWeight + nMinProfitWeight + nMinUniquenessWeight) / 4.0)
                                nAlternateFitness = .APR
                                afAlternateFitnessTrades = afAPRTrades
                            Case enuFitnessType.enuHitRate
                                .Fitness = .HitRate * (1 - 1.5 * (nMinAPRWeight + nMinHitsWeight + nMinProfitWeight + nMinUniquenessWeight) / 4.0)
                                nAlternateFitness = .HitRate
                                afAlternateFitnessTrades = afHitRateTrades
                            Case enuFitnessType.enuSignalToNoise
                                .Fitness = .SignalToNoiseRatio * (1 - 1.5 * (nMinHitRateWeight + nMinAPRWeight + nMinHitsWeight + nMinProfitWeight + nMinUniquenessWeight) / 5.0)
                                nAlternateFitness = .SignalToNoiseRatio
                                afAlternateFitnessTrades = afSNRTrades
                            Case enuFitnessType.enuExcursion
                                .Fitness = .Excursion * (1 - 1.5 * (nMinHitRateWeight + nMinAPRWeight + nMinHitsWeight + nMinProfitWeight + nMinUniquenessWeight) / 5.0)
                                nAlternateFitness = .Excursion
                                afAlternateFitnessTrades = afExcursionTrades
                            Case enuFitnessType.enuWildersRisk
                                .Fitness = .WildersRisk * (1 - 1.5 * (nMinHitRateWeight + nMinAPRWeight + nMinHitsWeight + nMinProfitWeight + nMinUniquenessWeight) / 5.0)
                                nAlternateFitness = .WildersRisk
                                afAlternateFitnessTrades = afWildersRiskTrades
                            Case enuFitnessType.enuOmniLanguageFormula
                                .Fitness = nVBATarget * (1 - 1.5 * (nMinHitRateWeight + nMinAPRWeight + nMinHitsWeight + nMinProfitWeight + nMinUniquenessWeight) / 5.0)
                                nAlternateFitness = nVBATarget
                                afAlternateFitnessTrades = afVBATargetTrades
                        End Select
                        'caluclate standard deviation for those hits
                        For i1 As Integer = 0 To .Hits - 1
                            ' Squared deviations of each trade's value from the averaged metric
                            ' are summed here.
                            .StandardDeviation += (afAlternateFitnessTrades(i1) - nAlternateFitness) ^ 2
                        Next
                        'standard deviation
                        .StandardDeviation = (.StandardDeviation / .Hits) ^ 0.5
                    Else
                        ' A rule with no counted trades is reset, so its fitness does not carry
                        ' over.
                        .Reset()
                    End If
                End With
            Next i

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sDetails)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sDetails, False)
        End Try
        'end main function
    End Sub

    'All public methods go here...

    Public Function OrderByFitness(ByRef nRules As Integer, ByVal bLong As Boolean, ByVal dStartDate As Date, ByVal dEndDate As Date, ByVal nGenes As Integer, ByRef fHighestFitness As Single, ByVal abRequired() As Boolean) As Single
        Dim sDetails As String = String.Empty
        Try
            Dim chrTmp As CChromosome
            Dim matUniquePop() As CChromosome = Nothing
            Dim nNumTrades As Integer
            Dim bIsInList As Boolean
            Dim bValidRule As Boolean

            'Loop through the population. 
            For i As Integer = 0 To mnPopulationSize + mnNoOfRules - 2
                ' This exchange sort puts the population in descending fitness order in O(n²)
                ' comparisons, so index 0 holds the highest fitness afterwards.
                For j As Integer = i + 1 To mnPopulationSize + mnNoOfRules - 1
                    'Compare chromosomes. 
                    If matPopulation(i).Fitness < matPopulation(j).Fitness Then
                        'Swapping chromosomes 
                        chrTmp = matPopulation(j)
                        matPopulation(j) = matPopulation(i)
                        matPopulation(i) = chrTmp
                    End If

                Next j
            Next i
            ' The best fitness is returned through the ByRef argument before any duplicates are
            ' replaced.
            fHighestFitness = matPopulation(0).Fitness
            Dim count As Integer = 0
            ' An entry is kept only if no later entry compares equal to it. Because the array is
            ' sorted, each kept rule is the last, lowest-fitness copy of its group, and the kept
            ' rules stay in fitness order.
            For i As Integer = 0 To mnPopulationSize + mnNoOfRules - 2
                bIsInList = False
                For j As Integer = i + 1 To mnPopulationSize + mnNoOfRules - 1
                    If matPopulation(i).CompareTo(matPopulation(j)) Then
                        bIsInList = True
                        Exit For
                    End If
                Next j
                If Not bIsInList Then
                    ReDim Preserve matUniquePop(count)
                    matUniquePop(count) = matPopulation(i)
                    count += 1
                End If
            Next i
            ' When any unique rules were found, they fill the front of the population. Each slot
            ' past them gets a new chromosome set up from its current occupant, with re-randomized
            ' genes and reset metrics.
            If Not matUniquePop Is Nothing Then
                For i As Integer = 0 To mnPopulationSize + mnNoOfRules - 1
                    If i > UBound(matUniquePop) Then
                        chrTmp = New CChromosome
                        chrTmp.Initialize(matPopulation(i))
                        matPopulation(i) = chrTmp
                        For nGene As Integer = 0 To nGenes - 1
                            RandomizeGene(i, nGene, bLong, nGenes, abRequired(nGene))
                        Next
                        matPopulation(i).Reset()
                    Else
                        matPopulation(i) = matUniquePop(i)
                    End If
                Next
            End If

            nNumTrades = 0
            nRules = 0
            ' tmp holds the last index of the good rules collected so far, and new rules are
            ' appended after it.
            Dim tmp As Integer = UBound(matGoodRules)
            Dim bIsInList1 As Boolean = False
            For i As Integer = 0 To mnPopulationSize + mnNoOfRules - 1
                ' A rule is valid only if every enabled constraint holds, and disabled ones always
                ' pass. Excursion is checked as a maximum, and the hits minimum is raised to at
                ' least 1.
                bValidRule = CBool(IIf(mbConstraintMinProfitEnabled, matPopulation(i).Profit >= mfConstraintMinProfit, True)) And _
                    CBool(IIf(mbConstraintMinAPREnabled, matPopulation(i).APR >= mfConstraintMinAPR, True)) And _
                    CBool(IIf(mbConstraintMinHitRateEnabled, matPopulation(i).HitRate >= mfConstraintMinHitRate, True)) And _
                    CBool(IIf(mbConstraintMinHitsEnabled, matPopulation(i).Hits >= Math.Max(mnConstraintMinHits, 1), True)) And _
                    CBool(IIf(mbDontCare, matPopulation(i).NumActiveGenes >= mnConstraintMinNumActiveGenes, True)) And _
                    CBool(IIf(mbConstraintMaxExcursionEnabled, matPopulation(i).Excursion <= mfConstraintMaxExcursion, True)) And _
                    CBool(IIf(mbConstraintMinUniquenessEnabled, matPopulation(i).Uniqueness >= mfConstraintMinUniqueness, True))
                If bValidRule Then
                    ' Rules with zero fitness are never harvested, even when they pass every
                    ' constraint.
                    If matPopulation(i).Fitness <> 0 Then
                        bIsInList1 = False
                        ' A linear CompareTo scan over the stored rules stops the same rule from
                        ' being stored twice.
                        For j As Integer = 0 To tmp
                            bIsInList1 = matGoodRules(j).CompareTo(matPopulation(i))
                            If bIsInList1 Then
                                Exit For
                            End If
                        Next j
                        If Not bIsInList1 Then
                            tmp += 1
                            ReDim Preserve matGoodRules(tmp)
                            ' The good rule is stored as a separate CChromosome object, not as the
                            ' population entry itself.
                            matGoodRules(tmp) = New CChromosome
                            matGoodRules(tmp).Initialize(matPopulation(i))
                            'zero out offspring
                            If i > mnNoOfRules - 1 Then
                                For nGene As Integer = 0 To nGenes - 1
                                    RandomizeGene(i, nGene, bLong, nGenes, abRequired(nGene))
                                Next
                                matPopulation(i).Reset()
                            End If
                        End If
                    End If
                End If
            Next i

            ' The return value is the hit-weighted mean fitness over all good rules ever stored,
            ' not just this generation. For example, rules with (fitness 2, 10 hits) and (fitness
            ' 4, 30 hits) give (20 + 120) / 40 = 3.5.
            nRules = 0
            If Not matGoodRules Is Nothing Then
                For i As Integer = 0 To UBound(matGoodRules)
                    nRules += 1
                    OrderByFitness += (matGoodRules(i).Fitness * matGoodRules(i).Hits)
                    nNumTrades += matGoodRules(i).Hits
                Next
            End If
            If nRules > 0 Then
                OrderByFitness /= nNumTrades
            Else
                OrderByFitness = 0
            End If
            ' The rules table is created only when the first rules appear, and not in dynamic
            ' mode.
            If mnRulesFound = 0 And nRules <> 0 Then
                If Not mbDynamic Then
                    CreateRulesTable(bLong, nGenes)
                End If
            End If
            ' Rules are saved only when the count grew, and the previous count is passed along.
            ' mnRulesFound is then updated, so the next call compares against this count.
            If nRules > mnRulesFound Then SaveRules(bLong, mnRulesFound, nGenes, dEndDate, dStartDate)

            'save the current number of rules, use to identify at rules/set
            mnRulesFound = nRules
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sDetails)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sDetails, False)
        End Try
    End Function

    Public Sub DiscretizeData(ByVal lStartRec As Integer, ByVal lNumRec As Integer, ByVal afDataSet(,) As Single, ByRef anDiscreteData(,) As Integer, ByRef afBins(,) As Single, ByVal bLong As Boolean, ByVal nGenes As Integer, ByVal anSigTypes() As Integer, ByVal dDate As Date)
        Dim sDetails As String = String.Empty
        Try
            Dim nDiscrete As Integer
            Dim nGene As Integer
            Dim nRecNum As Integer
            Dim afGrid(,) As Single
            Dim anTypes() As enuGeneType

            ' VB gives And higher precedence than Or, so this reads (long and no long grid) or
            ' (short and no short grid). The grid is loaded only for the side that lacks one.
            If bLong And mafGridLong Is Nothing Or Not bLong And mafGridShort Is Nothing Then
                LoadGrid(msName, nGenes, bLong, dDate)
            End If

            If bLong Then
                afGrid = mafGridLong
                anTypes = manTypeLong
            Else
                afGrid = mafGridShort
                anTypes = manTypeShort
            End If
            ' lNumRec is an exclusive end index here, not a count from lStartRec.
            For nRecNum = lStartRec To lNumRec - 1
                nDiscrete = 0

                ' Source columns run 1 to mnNumGenes, so column 0 of afDataSet is not read. Only
                ' genes whose signal type suits this side are kept, and they are packed into
                ' consecutive output columns. For example, with types Longs, Shorts, Both and
                ' bLong, gene 1 goes to column 0 and gene 3 to column 1.
                For nGene = 1 To mnNumGenes
                    If anSigTypes(nGene) = enuSignalTypes.enuBoth Or (bLong And anSigTypes(nGene) = enuSignalTypes.enuLongs) Or (Not bLong And anSigTypes(nGene) = enuSignalTypes.enuShorts) Then
                        ' The output is indexed (record, gene), the reverse of the (gene, record)
                        ' layout CalculateFitness reads. Types and grid rows use the packed index.
                        anDiscreteData(nRecNum, nDiscrete) = DiscretizeSample(anTypes(nDiscrete), afDataSet(nGene, nRecNum), afGrid, nDiscrete)
                        nDiscrete += 1
                    End If
                Next
            Next

            ' The caller receives the grid used, so it can see the bin boundaries behind the
            ' discrete values.
            afBins = afGrid
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sDetails)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sDetails, False)
        End Try
    End Sub

    Public Function RescaleDataSet(ByVal nNumGenes As Integer, ByVal lNumRecs As Long, ByRef afDiscreteData(,) As Single, ByVal bLong As Boolean) As Boolean
        Dim sDetails As String = String.Empty
        Try

            Dim afSortData() As Single
            Dim afRSI() As Single
            Dim nRSIPercentile As Integer = 0
            Dim nGene As Integer
            Dim nRecs As Integer
            Dim fSortData(nNumGenes - 1) As Single
            Dim fFullSortData(nNumGenes - 1) As Single
            Dim nDiscreteValue As Integer
            Dim afGrid(,) As Single
            Dim anHist(,) As Integer
            Dim manTypes() As enuGeneType

            Try
                ' Each gene gets mnDiscretization - 1 boundaries, which gives mnDiscretization
                ' bins numbered 0 to mnDiscretization - 1.
                ReDim afGrid(nNumGenes - 1, mnDiscretization - 2)
                Dim i As Integer

                If bLong Then
                    ReDim mafGridLong(nNumGenes - 1, mnDiscretization - 2)
                    manTypes = manTypeLong
                Else
                    ReDim mafGridShort(nNumGenes - 1, mnDiscretization - 2)
                    manTypes = manTypeShort
                End If

                ' The lookup table is rebuilt on every call, with one list of record numbers per
                ' gene per bin.
                ReDim manLookUp(nNumGenes - 1, mnDiscretization - 1)

                'rescale
                If lNumRecs = 0 Then
                    ' With no records, the function returns False after the grid and lookup arrays
                    ' have been resized, and the lookup lists are left unset.
                    RescaleDataSet = False
                Else
                    ReDim afSortData(lNumRecs - 1)
                    ReDim afRSI(lNumRecs - 1)
                    For nGene = 0 To nNumGenes - 1
                        ' Only continuous genes get boundaries. Other gene types already hold bin
                        ' numbers, which DiscretizeSample passes through.
                        If manTypes(nGene) = enuGeneType.enuContinuous Then
                            'sort data
                            For nRecs = 0 To lNumRecs - 1
                                afRSI(nRecs) = afDiscreteData(nGene, nRecs)
                            Next
                            Array.Sort(afRSI)
                            fSortData(nGene) = afRSI(CInt(nRSIPercentile / 100 * lNumRecs))
                            fFullSortData(nGene) = afRSI(CInt((100 - nRSIPercentile) / 100 * lNumRecs) - 1)
                            For i = 0 To mnDiscretization - 2
                                ' Boundaries are taken at equal-count positions in the sorted
                                ' column. For example, 1000 records and 10 bins give a step of
                                ' CInt(99), so the boundaries are the sorted values at indices 99,
                                ' 198, …, 891.
                                afGrid(nGene, i) = afRSI(CInt(lNumRecs / mnDiscretization - 1) * (i + 1))
                                If bLong Then
                                    mafGridLong(nGene, i) = afGrid(nGene, i)
                                Else
                                    mafGridShort(nGene, i) = afGrid(nGene, i)
                                End If
                            Next
                        End If
                    Next

                    ' The first pass only counts how many records land in each bin, so each lookup
                    ' list can be created with its final capacity.
                    ReDim anHist(nNumGenes - 1, mnDiscretization - 1)
                    For nRecs = 0 To lNumRecs - 1
                        For nGene = 0 To nNumGenes - 1
                            nDiscreteValue = DiscretizeSample(manTypes(nGene), afDiscreteData(nGene, nRecs), afGrid, nGene)
                            anHist(nGene, nDiscreteValue) += 1
                        Next
                    Next
                    'create a lookup table for each bin value for each gene 
                    For nGene = 0 To nNumGenes - 1
                        For i = 0 To mnDiscretization - 1
                            manLookUp(nGene, i) = New ArrayList(anHist(nGene, i))
                            manLookUp(nGene, i).Capacity = anHist(nGene, i)
                        Next
                    Next

                    ' The second pass bins each value, overwrites the caller's array (passed
                    ' ByRef) with the bin index, and appends the record number. Records are
                    ' visited in ascending order, so each lookup list is sorted, which the
                    ' consecutive-trade check in CalculateFitness depends on.
                    For nRecs = 0 To lNumRecs - 1
                        For nGene = 0 To nNumGenes - 1
                            nDiscreteValue = DiscretizeSample(manTypes(nGene), afDiscreteData(nGene, nRecs), afGrid, nGene)
                            afDiscreteData(nGene, nRecs) = nDiscreteValue
                            manLookUp(nGene, nDiscreteValue).Add(nRecs)
                        Next
                    Next

                    RescaleDataSet = True
                End If
            Catch ex As OutOfMemoryException
                ' Running out of memory shows a translated advice box, then the error is thrown
                ' again wrapped in CException.
                MsgBox(TL("Try collecting fewer data samples (use a smaller data collection period and/or symbol list), ") & TL("or decreasing the number of genes or discretization intervals."), vbExclamation, TL("Insufficient memory"))
                Throw New CException(Err.Number, Err.Description, ex)
            End Try
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sDetails)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sDetails, False)
        End Try
    End Function

    ''' <summary>
    '''  Discretize a sample 'typed' from the data. 
    ''' </summary>
    Private Function DiscretizeSample(ByVal nType As enuGeneType, ByVal fDataSample As Single, ByVal afGrid(,) As Single, ByVal nGeneNumber As Integer) As Integer
        Dim nHistBin As Integer
        Dim nCount As Integer

        ' Values at or beyond the Single range, including infinities, go to bin 0. NaN fails these
        ' tests and every boundary test below, so it lands in the top bin.
        If fDataSample <= Single.MinValue OrElse fDataSample >= Single.MaxValue Then
            Return 0
        End If
        If nType = enuGeneType.enuContinuous Then
            'find correct bin
            For nCount = 0 To mnDiscretization - 2
                If fDataSample < afGrid(nGeneNumber, nCount) Then
                    Exit For
                End If
            Next
            nHistBin = nCount
        Else
            ' The value is converted implicitly to Integer, which rounds to the nearest whole
            ' number rather than truncating.
            nHistBin = fDataSample 'discretized data does not need to be discretized
        End If
        Return nHistBin
    End Function

End Class
