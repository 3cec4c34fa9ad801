' Holds the settings and working population of a genetic search over rule chromosomes, kept
' separately for a long side and a short side. GetObjectData and the protected constructor persist
' the settings, gene-type arrays and grids under matching keys. InitializeSettings derives
' defaults from Genes, and SetGeneType fills the per-gene type arrays that RandomizeGene reads.
' InitializePopulation then fills matPopulation, and each Evolve call does crossover, mutation and
' duplicate replacement on it. matPopulation always spans mnPopulationSize + mnNoOfRules slots,
' and Evolve writes offspring only after the first mnNoOfRules slots.
Option Strict Off
Option Explicit On

Imports DrasaDex
<Serializable()>
Partial Public Class CGeneticAlgorithm
    Implements System.Runtime.Serialization.ISerializable

    ''' <summary>
    ''' Name suffixes for tables: one for data, plus a long and a short variant each for rules, grid
    ''' and info.
    ''' </summary>
    Public Const DATA_TABLE As String = "_Data"
    Public Const LONG_RULES_TABLE As String = "_Rules-L"
    Public Const SHORT_RULES_TABLE As String = "_Rules-S"
    Public Const LONG_GRID_TABLE As String = "_Grid-L"
    Public Const SHORT_GRID_TABLE As String = "_Grid-S"
    Public Const LONG_INFO_TABLE As String = "_Info-L"
    Public Const SHORT_INFO_TABLE As String = "_Info-S"

    Private mbManual As Boolean
    Private mnNumGenes As Short
    Private mlNumRecs As Integer
    Private mnNoOfRules As Short
    ''' <summary>
    ''' Number of levels a continuous gene can take; RandomizeGene draws values 0 to
    ''' mnDiscretization - 1 for such genes.
    ''' </summary>
    Private mnDiscretization As Short
    ''' <summary>
    ''' Number of offspring each Evolve produces; matPopulation holds this many slots plus
    ''' mnNoOfRules.
    ''' </summary>
    Private mnPopulationSize As Short
    Private mnIterations As Integer
    Private mnReinitialize As Integer

    ''' <summary>
    ''' Filter thresholds, each paired with an Enabled flag below; GetObjectData and the
    ''' deserializing constructor save and restore them.
    ''' </summary>
    Private mfFilterProfit As Single
    Private mfFilterAPR As Single
    Private mnFilterHits As Integer
    Private mfFilterHitRate As Single
    Private mfFilterStdDev As Single
    Private mnFilterRuleNumber As Integer
    Private mnFilterMinNumActiveGenes As Integer
    Private mfFilterMinExcursion As Single
    Private mfFilterMinWildersRisk As Single
    Private mfFilterMinSNR As Single
    Private mfFilterMaxBarsInTrade As Single
    Private mfFilterMinUniqueness As Single
    Private mfDesiredSignals As Single

    Private mbFilterProfitEnabled As Boolean
    Private mbFilterAPREnabled As Boolean
    Private mbFilterHitsEnabled As Boolean
    Private mbFilterHitRateEnabled As Boolean
    Private mbFilterStdDevEnabled As Boolean
    Private mbFilterRuleNumberEnabled As Boolean
    Private mbFilterMinNumActiveGenesEnabled As Boolean
    Private mbFilterMinExcursionEnabled As Boolean
    Private mbFilterMinWildersRiskEnabled As Boolean
    Private mbFilterMinSNREnabled As Boolean
    Private mbFilterMaxBarsInTradeEnabled As Boolean
    Private mbFilterMinUniquenessEnabled As Boolean
    Private mbAutomaticAdjustment As Boolean
    Private mnAutomaticMetric As CGeneticAlgorithm.enuGALookupType
    Private mfAdjustedFilterValue As Single

    ''' <summary>
    ''' Constraint minima and maxima, each switched on by its matching Enabled flag;
    ''' InitializeSettings gives them defaults when called with bConstraints.
    ''' </summary>
    Private mfConstraintMinProfit As Single
    Private mfConstraintMinAPR As Single
    Private mnConstraintMinHits As Integer
    Private mfConstraintMinHitRate As Single
    Private mfConstraintMinUniqueness As Single
    Private mfConstraintMaxExcursion As Single
    Private mfConstraintMinRewardRisk As Single
    Private mnConstraintMinNumActiveGenes As Integer
    Private mfConstraintMinHRProfit As Single
    Private mbConstraintMinProfitEnabled As Boolean
    Private mbConstraintMinAPREnabled As Boolean
    Private mbConstraintMinHitsEnabled As Boolean
    Private mbConstraintMinUniquenessEnabled As Boolean
    Private mbConstraintMinHitRateEnabled As Boolean
    Private mbConstraintMaxExcursionEnabled As Boolean
    ''' <summary>
    ''' Two-dimensional grids for the long and short sides, written and read whole during
    ''' serialization.
    ''' </summary>
    Private mafGridLong(,) As Single
    Private mafGridShort(,) As Single
    Private manLookUp(,) As ArrayList
    ''' <summary>
    ''' Gene type per gene index, one array per side; SetGeneType grows and fills them, and
    ''' RandomizeGene picks one by bLong.
    ''' </summary>
    Private manTypeLong() As enuGeneType
    Private manTypeShort() As enuGeneType
    Private msPath As String
    Private msName As String
    Private mnRunFor As enuRunFor
    Private mbDynamic As Boolean
    Private mnDynamicStep As enuDynamicStepType
    Private mbAutomatic As Boolean
    ''' <summary>
    ''' When True, genes that are not required may be drawn as -1; InitializeSettings sets it only
    ''' for more than 5 genes.
    ''' </summary>
    Private mbDontCare As Boolean
    Private mbDataPeriod As Boolean
    Private mnBarsPriorTo As Integer
    Private mdLastDate As Date
    Private mnMutationRate As Short
    ''' <summary>
    ''' Chromosomes in slots 0 to mnPopulationSize + mnNoOfRules - 1; Evolve reads parents from the
    ''' low slots and writes offspring from slot mnNoOfRules upward.
    ''' </summary>
    Private matPopulation() As CChromosome
    ''' <summary>
    ''' Emptied to a zero-length array, with mnRulesFound reset to 0, when InitializePopulation is
    ''' called with bResetRules.
    ''' </summary>
    Private matGoodRules() As CChromosome
    Private mnRulesFound As Integer
    Private mnFitnessType As enuFitnessType
    Private mbRerun As Boolean

    ''' <summary>
    ''' Writes each persisted field under a key equal to its field name. The constructor below must
    ''' read the same keys with the same declared types, so a new field needs an entry in both
    ''' places. Population and rule arrays are not written, so a restored instance needs
    ''' InitializePopulation before Evolve.
    ''' </summary>
    <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)>
    Protected Sub GetObjectData(oData As System.Runtime.Serialization.SerializationInfo, oContext As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        oData.AddValue("mnNumGenes", mnNumGenes, GetType(Short))
        oData.AddValue("mafGridLong", mafGridLong, GetType(Single(,)))
        oData.AddValue("mafGridShort", mafGridShort, GetType(Single(,)))
        oData.AddValue("manTypeLong", manTypeLong, GetType(CGeneticAlgorithm.enuGeneType()))
        oData.AddValue("manTypeShort", manTypeShort, GetType(CGeneticAlgorithm.enuGeneType()))
        oData.AddValue("mnDiscretization", mnDiscretization, GetType(Short))
        oData.AddValue("mbManual", mbManual, GetType(Boolean))
        oData.AddValue("mnNoOfRules", mnNoOfRules, GetType(Short))
        oData.AddValue("mnPopulationSize", mnPopulationSize, GetType(Short))
        oData.AddValue("mnIterations", mnIterations, GetType(Integer))
        oData.AddValue("mnReinitialize", mnReinitialize, GetType(Integer))
        oData.AddValue("mnRunFor", mnRunFor, GetType(CGeneticAlgorithm.enuRunFor))
        oData.AddValue("mbDynamic", mbDynamic, GetType(Boolean))
        ' The enum is declared here as Integer, and the constructor reads it back as Integer
        ' before casting; both sides must keep that type.
        oData.AddValue("mnDynamicStep", mnDynamicStep, GetType(Integer))
        oData.AddValue("mbDontCare", mbDontCare, GetType(Boolean))
        oData.AddValue("mbDataPeriod", mbDataPeriod, GetType(Boolean))
        oData.AddValue("mnBarsPriorTo", mnBarsPriorTo, GetType(Integer))
        oData.AddValue("mdLastDate", mdLastDate, GetType(Date))
        oData.AddValue("mnMutationRate", mnMutationRate, GetType(Short))
        oData.AddValue("mnFitnessType", mnFitnessType, GetType(CGeneticAlgorithm.enuFitnessType))
        oData.AddValue("mfConstraintMinProfit", mfConstraintMinProfit, GetType(Single))
        oData.AddValue("mfConstraintMinAPR", mfConstraintMinAPR, GetType(Single))
        oData.AddValue("mnConstraintMinHits", mnConstraintMinHits, GetType(Integer))
        oData.AddValue("mfConstraintMinHitRate", mfConstraintMinHitRate, GetType(Single))
        oData.AddValue("mfConstraintMaxExcursion", mfConstraintMaxExcursion, GetType(Single))
        oData.AddValue("mnConstraintMinNumActiveGenes", mnConstraintMinNumActiveGenes, GetType(Integer))
        oData.AddValue("mfConstraintMinHRProfit", mfConstraintMinHRProfit, GetType(Single))
        oData.AddValue("mbConstraintMinProfitEnabled", mbConstraintMinProfitEnabled, GetType(Boolean))
        oData.AddValue("mbConstraintMinAPREnabled", mbConstraintMinAPREnabled, GetType(Boolean))
        oData.AddValue("mbConstraintMinHitsEnabled", mbConstraintMinHitsEnabled, GetType(Boolean))
        oData.AddValue("mbConstraintMinHitRateEnabled", mbConstraintMinHitRateEnabled, GetType(Boolean))
        oData.AddValue("mbConstraintMaxExcursionEnabled", mbConstraintMaxExcursionEnabled, GetType(Boolean))
        oData.AddValue("mbConstraintMinUniquenessEnabled", mbConstraintMinUniquenessEnabled, GetType(Boolean))
        oData.AddValue("mfConstraintMinUniqueness", mfConstraintMinUniqueness, GetType(Single))
        oData.AddValue("mfFilterProfit", mfFilterProfit, GetType(Single))
        oData.AddValue("mfFilterAPR", mfFilterAPR, GetType(Single))
        oData.AddValue("mnFilterHits", mnFilterHits, GetType(Integer))
        oData.AddValue("mfFilterHitRate", mfFilterHitRate, GetType(Single))
        oData.AddValue("mnFilterMinNumActiveGenes", mnFilterMinNumActiveGenes, GetType(Integer))
        oData.AddValue("mfFilterMinExcursion", mfFilterMinExcursion, GetType(Single))
        oData.AddValue("mfFilterMinWildersRisk", mfFilterMinWildersRisk, GetType(Single))
        oData.AddValue("mfFilterMinSNR", mfFilterMinSNR, GetType(Single))
        oData.AddValue("mfFilterMaxBarsInTrade", mfFilterMaxBarsInTrade, GetType(Single))
        oData.AddValue("mfFilterStdDev", mfFilterStdDev, GetType(Single))
        oData.AddValue("mfFilterMinUniqueness", mfFilterMinUniqueness, GetType(Single))
        oData.AddValue("mfDesiredSignals", mfDesiredSignals, GetType(Single))
        oData.AddValue("mbFilterProfitEnabled", mbFilterProfitEnabled, GetType(Boolean))
        oData.AddValue("mbFilterAPREnabled", mbFilterAPREnabled, GetType(Boolean))
        oData.AddValue("mbFilterHitsEnabled", mbFilterHitsEnabled, GetType(Boolean))
        oData.AddValue("mbFilterHitRateEnabled", mbFilterHitRateEnabled, GetType(Boolean))
        oData.AddValue("mbFilterMinNumActiveGenesEnabled", mbFilterMinNumActiveGenesEnabled, GetType(Boolean))
        oData.AddValue("mbFilterMinExcursionEnabled", mbFilterMinExcursionEnabled, GetType(Boolean))
        oData.AddValue("mbFilterMinWildersRiskEnabled", mbFilterMinWildersRiskEnabled, GetType(Boolean))
        oData.AddValue("mbFilterMinSNREnabled", mbFilterMinSNREnabled, GetType(Boolean))
        oData.AddValue("mbFilterMaxBarsInTradeEnabled", mbFilterMaxBarsInTradeEnabled, GetType(Boolean))
        oData.AddValue("mbFilterStdDevEnabled", mbFilterStdDevEnabled, GetType(Boolean))
        oData.AddValue("mbFilterMinUniquenessEnabled", mbFilterMinUniquenessEnabled, GetType(Boolean))
        oData.AddValue("mbAutomaticAdjustment", mbAutomaticAdjustment, GetType(Boolean))
        oData.AddValue("mnAutomaticMetric", mnAutomaticMetric, GetType(enuGALookupType))
    End Sub

    ''' <summary>
    ''' Reads every key written by GetObjectData. SerializationInfo.GetValue throws when a key is
    ''' absent, so a stream that lacks any key listed here fails to load. Reads are by name, so
    ''' their order does not need to match the writes.
    ''' </summary>
    Protected Sub New(oData As System.Runtime.Serialization.SerializationInfo, oContext As System.Runtime.Serialization.StreamingContext)
        MyBase.New()
        mnNumGenes = CType(oData.GetValue("mnNumGenes", GetType(Short)), Short)
        manTypeLong = CType(oData.GetValue("manTypeLong", GetType(enuGeneType())), enuGeneType())
        manTypeShort = CType(oData.GetValue("manTypeShort", GetType(enuGeneType())), enuGeneType())
        mafGridLong = CType(oData.GetValue("mafGridLong", GetType(Single(,))), Single(,))
        mafGridShort = CType(oData.GetValue("mafGridShort", GetType(Single(,))), Single(,))
        mnDiscretization = CType(oData.GetValue("mnDiscretization", GetType(Short)), Short)
        mbManual = CType(oData.GetValue("mbManual", GetType(Boolean)), Boolean)
        mnNoOfRules = CType(oData.GetValue("mnNoOfRules", GetType(Short)), Short)
        mnPopulationSize = CType(oData.GetValue("mnPopulationSize", GetType(Short)), Short)
        mnIterations = CType(oData.GetValue("mnIterations", GetType(Integer)), Integer)
        mnReinitialize = CType(oData.GetValue("mnReinitialize", GetType(Integer)), Integer)
        mnRunFor = CType(oData.GetValue("mnRunFor", GetType(enuRunFor)), enuRunFor)
        mbDynamic = CType(oData.GetValue("mbDynamic", GetType(Boolean)), Boolean)
        ' Stored as Integer, so it is read as Integer and then cast back to the enum.
        mnDynamicStep = CType(oData.GetValue("mnDynamicStep", GetType(Integer)), enuDynamicStepType)
        mbDontCare = CType(oData.GetValue("mbDontCare", GetType(Boolean)), Boolean)
        mbDataPeriod = CType(oData.GetValue("mbDataPeriod", GetType(Boolean)), Boolean)
        mnBarsPriorTo = CType(oData.GetValue("mnBarsPriorTo", GetType(Integer)), Integer)
        mdLastDate = CType(oData.GetValue("mdLastDate", GetType(Date)), Date)
        mnMutationRate = CType(oData.GetValue("mnMutationRate", GetType(Short)), Short)
        mnFitnessType = CType(oData.GetValue("mnFitnessType", GetType(enuFitnessType)), enuFitnessType)
        mfConstraintMinProfit = CType(oData.GetValue("mfConstraintMinProfit", GetType(Single)), Single)
        mfConstraintMinAPR = CType(oData.GetValue("mfConstraintMinAPR", GetType(Single)), Single)
        mnConstraintMinHits = CType(oData.GetValue("mnConstraintMinHits", GetType(Integer)), Integer)
        mfConstraintMinHitRate = CType(oData.GetValue("mfConstraintMinHitRate", GetType(Single)), Single)
        mfConstraintMaxExcursion = CType(oData.GetValue("mfConstraintMaxExcursion", GetType(Single)), Single)
        mnConstraintMinNumActiveGenes = CType(oData.GetValue("mnConstraintMinNumActiveGenes", GetType(Integer)), Integer)
        mfConstraintMinHRProfit = CType(oData.GetValue("mfConstraintMinHRProfit", GetType(Single)), Single)
        mfConstraintMinUniqueness = CType(oData.GetValue("mfConstraintMinUniqueness", GetType(Single)), Single)
        mbConstraintMinProfitEnabled = CType(oData.GetValue("mbConstraintMinProfitEnabled", GetType(Boolean)), Boolean)
        mbConstraintMinAPREnabled = CType(oData.GetValue("mbConstraintMinAPREnabled", GetType(Boolean)), Boolean)
        mbConstraintMinHitsEnabled = CType(oData.GetValue("mbConstraintMinHitsEnabled", GetType(Boolean)), Boolean)
        mbConstraintMinHitRateEnabled = CType(oData.GetValue("mbConstraintMinHitRateEnabled", GetType(Boolean)), Boolean)
        mbConstraintMaxExcursionEnabled = CType(oData.GetValue("mbConstraintMaxExcursionEnabled", GetType(Boolean)), Boolean)
        mbConstraintMinUniquenessEnabled = CType(oData.GetValue("mbConstraintMinUniquenessEnabled", GetType(Boolean)), Boolean)
        mfFilterProfit = CType(oData.GetValue("mfFilterProfit", GetType(Single)), Single)
        mfFilterAPR = CType(oData.GetValue("mfFilterAPR", GetType(Single)), Single)
        mnFilterHits = CType(oData.GetValue("mnFilterHits", GetType(Integer)), Integer)
        mfFilterHitRate = CType(oData.GetValue("mfFilterHitRate", GetType(Single)), Single)
        mnFilterMinNumActiveGenes = CType(oData.GetValue("mnFilterMinNumActiveGenes", GetType(Integer)), Integer)
        mfFilterMinSNR = CType(oData.GetValue("mfFilterMinSNR", GetType(Single)), Single)
        mfFilterMinExcursion = CType(oData.GetValue("mfFilterMinExcursion", GetType(Single)), Single)
        mfFilterMinWildersRisk = CType(oData.GetValue("mfFilterMinWildersRisk", GetType(Single)), Single)
        mfFilterMaxBarsInTrade = CType(oData.GetValue("mfFilterMaxBarsInTrade", GetType(Single)), Single)
        mfFilterStdDev = CType(oData.GetValue("mfFilterStdDev", GetType(Single)), Single)
        mfFilterMinUniqueness = CType(oData.GetValue("mfFilterMinUniqueness", GetType(Single)), Single)
        mfDesiredSignals = CType(oData.GetValue("mfDesiredSignals", GetType(Single)), Single)
        mbFilterProfitEnabled = CType(oData.GetValue("mbFilterProfitEnabled", GetType(Boolean)), Boolean)
        mbFilterAPREnabled = CType(oData.GetValue("mbFilterAPREnabled", GetType(Boolean)), Boolean)
        mbFilterHitsEnabled = CType(oData.GetValue("mbFilterHitsEnabled", GetType(Boolean)), Boolean)
        mbFilterHitRateEnabled = CType(oData.GetValue("mbFilterHitRateEnabled", GetType(Boolean)), Boolean)
        mbFilterMinNumActiveGenesEnabled = CType(oData.GetValue("mbFilterMinNumActiveGenesEnabled", GetType(Boolean)), Boolean)
        mbFilterMinSNREnabled = CType(oData.GetValue("mbFilterMinSNREnabled", GetType(Boolean)), Boolean)
        mbFilterMinExcursionEnabled = CType(oData.GetValue("mbFilterMinExcursionEnabled", GetType(Boolean)), Boolean)
        mbFilterMinWildersRiskEnabled = CType(oData.GetValue("mbFilterMinWildersRiskEnabled", GetType(Boolean)), Boolean)
        mbFilterMaxBarsInTradeEnabled = CType(oData.GetValue("mbFilterMaxBarsInTradeEnabled", GetType(Boolean)), Boolean)
        mbFilterStdDevEnabled = CType(oData.GetValue("mbFilterStdDevEnabled", GetType(Boolean)), Boolean)
        mbFilterMinUniquenessEnabled = CType(oData.GetValue("mbFilterMinUniquenessEnabled", GetType(Boolean)), Boolean)
        mbAutomaticAdjustment = CType(oData.GetValue("mbAutomaticAdjustment", GetType(Boolean)), Boolean)
        mnAutomaticMetric = CType(oData.GetValue("mnAutomaticMetric", GetType(enuGALookupType)), enuGALookupType)
    End Sub

    ''' <summary>
    ''' Derives search parameters from Genes. With bConstraints False, the run-period and constraint
    ''' settings keep their current values, and only the population, rule and gene-related defaults
    ''' are reset.
    ''' </summary>
    Public Sub InitializeSettings(bConstraints As Boolean)

        Dim sNativeStack As String = String.Empty
        Try

            mnNumGenes = Genes
            mbAutomatic = True
            mbDynamic = False
            mnDynamicStep = enuDynamicStepType.enuQuarterly
            ' Don't-care genes, encoded as -1, are allowed only when there are more than 5 genes.
            mbDontCare = (mnNumGenes > 5)
            mnNoOfRules = 100
            ' Option Strict Off makes the division a Double, and CShort rounds half to even. For
            ' example, 6 genes gives 8 - 0 = 8, 18 genes gives 7.5 and rounds to 8, 30 genes gives
            ' 7, and 42 genes gives 6.5 and rounds to 6. Fewer than 6 genes, such as 2, gives
            ' about 8.17, which rounds to 8.
            mnDiscretization = CShort(8 - ((mnNumGenes - 6) / 24))
            mnMutationRate = 20
            mnPopulationSize = 1000
            If mbDontCare Then
                ' mbDontCare implies more than 5 genes, so this branch always yields 3.
                mnConstraintMinNumActiveGenes = Math.Min(3, mnNumGenes)
            Else
                mnConstraintMinNumActiveGenes = 1
            End If
            If bConstraints Then
                mbManual = False
                mnIterations = 1000
                mnReinitialize = 100
                mbDataPeriod = False
                mdLastDate = Today
                mnBarsPriorTo = 1000
                mnRunFor = enuRunFor.enuBoth
                mbConstraintMinHitRateEnabled = True
                mfConstraintMinHitRate = 50
                mfConstraintMinHRProfit = 0
                mbConstraintMinHitsEnabled = True
                mnConstraintMinHits = 10
                mbConstraintMinProfitEnabled = True
                mfConstraintMinProfit = 2
                mbConstraintMaxExcursionEnabled = False
                mfConstraintMaxExcursion = 10
                mbConstraintMinUniquenessEnabled = False
                mfConstraintMinUniqueness = 50
            End If

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            ' The catch runs only when the filter returns True; the error is then logged and the
            ' method returns normally, leaving any settings already assigned in place. When the
            ' filter returns False, the exception reaches the caller. The same pattern appears in
            ' each public method below.
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, False)
        End Try
    End Sub

    ''' <summary>
    ''' Preconditions: the gene-type array for the chosen side and abRequired must each have at
    ''' least nGenes entries, and mnPopulationSize and mnNoOfRules must already be set. With the
    ''' defaults, this builds 1100 random chromosomes.
    ''' </summary>
    Public Sub InitializePopulation(bResetRules As Boolean, nGenes As Integer, bLong As Boolean, abRequired() As Boolean)
        Dim sNativeStack As String = String.Empty
        Try

            ReDim matPopulation(mnPopulationSize + mnNoOfRules - 1)
            If bResetRules Then
                matGoodRules = Nothing
                ' ReDim to -1 leaves an empty array rather than Nothing, so later code can take
                ' its length without a null check.
                ReDim matGoodRules(-1)
                mnRulesFound = 0
            End If
            ' Seeds Rnd from the system timer so each run starts from different chromosomes.
            Randomize()
            Dim nChromosome As Integer
            Dim nG As Integer
            For nChromosome = 0 To mnPopulationSize + mnNoOfRules - 1
                matPopulation(nChromosome) = New CChromosome
                ReDim matPopulation(nChromosome).Genes(nGenes - 1)
                For nG = 0 To nGenes - 1
                    ' Each gene is drawn independently, and the required flag for its index
                    ' decides whether -1 is possible.
                    RandomizeGene(nChromosome, nG, bLong, nGenes, abRequired(nG))
                Next nG
                matPopulation(nChromosome).Reset()
            Next nChromosome

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, False)
        End Try
    End Sub

    ''' <summary>
    ''' Writes one random value into matPopulation(nChromosome).Genes(nGene), with a range set by
    ''' that gene's type on the chosen side. Binary gives 0 to 1, trinary gives 0 to 2, and
    ''' continuous gives 0 to mnDiscretization - 1. When don't-care is allowed, each range is
    ''' extended down to -1.
    ''' </summary>
    Private Sub RandomizeGene(nChromosome As Integer, nGene As Integer, bLong As Boolean, nTotGenes As Integer, bRequired As Boolean)
        Dim anGeneType() As enuGeneType
        Dim bCanBeDontCare As Boolean

        If bLong Then
            anGeneType = manTypeLong
        Else
            anGeneType = manTypeShort
        End If

        Dim nFlag As Integer
        ' Don't-care is possible only when mbDontCare is on and this gene is not required.
        If mbDontCare = False OrElse bRequired = True Then
            nFlag = 0
        Else
            nFlag = 1
        End If
        bCanBeDontCare = CBool(nFlag)
        Select Case anGeneType(nGene)
            Case enuGeneType.enuBinary
                If bCanBeDontCare Then
                    ' Rnd is in [0,1), so Rnd*3 - 0.5 lies in [-0.5, 2.5). CShort rounds half to
                    ' even, so -0.5 and 0.5 become 0, and 1.5 becomes 2. The values 0, 1 and 2
                    ' each cover a width of 1, and subtracting 1 gives -1, 0 or 1 with roughly
                    ' equal odds.
                    matPopulation(nChromosome).Genes(nGene) = CShort((Rnd() * 3) - 0.5) - 1
                Else
                    matPopulation(nChromosome).Genes(nGene) = CShort((Rnd() * 2) - 0.5)
                End If
            Case enuGeneType.enuTrinary
                If bCanBeDontCare Then
                    matPopulation(nChromosome).Genes(nGene) = CShort((Rnd() * 4) - 0.5) - 1
                Else
                    matPopulation(nChromosome).Genes(nGene) = CShort((Rnd() * 3) - 0.5)
                End If
            Case enuGeneType.enuContinuous
                If bCanBeDontCare Then
                    matPopulation(nChromosome).Genes(nGene) = CShort((Rnd() * (mnDiscretization + 1)) - 0.5) - 1
                Else
                    ' With the default of 8 levels, Rnd*8 - 0.5 rounds to a value from 0 to 7.
                    matPopulation(nChromosome).Genes(nGene) = CShort((Rnd() * mnDiscretization) - 0.5)
                End If
        End Select
        ' A second draw then forces -1 with probability 1 - 5/nTotGenes. With 20 genes, for
        ' example, Rnd > 0.25 succeeds about 75% of the time, so only a few optional genes stay
        ' active. With 5 or fewer genes the test never passes, because Rnd is always below 1.
        If bCanBeDontCare And (Rnd() > (5 / nTotGenes)) Then
            matPopulation(nChromosome).Genes(nGene) = -1
        End If
    End Sub

    ''' <summary>
    ''' ReDim Preserve resizes the side's array to nNumgenes on every call and keeps the existing
    ''' entries. n must be below nNumgenes, and a smaller nNumgenes truncates the array. nValue is
    ''' cast to the enum without a range check.
    ''' </summary>
    Public Sub SetGeneType(n As Integer, nValue As Integer, nNumgenes As Integer, bLong As Boolean)
        Dim sNativeStack As String = String.Empty
        Try

            If (bLong) Then
                ReDim Preserve manTypeLong(nNumgenes - 1)
                manTypeLong(n) = CType(nValue, enuGeneType)
            Else
                ReDim Preserve manTypeShort(nNumgenes - 1)
                manTypeShort(n) = CType(nValue, enuGeneType)
            End If

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, False)
        End Try
    End Sub

    ''' <summary>
    ''' Makes mnPopulationSize offspring from parents in slots 0 to mnPopulationSize - 1, stores
    ''' them from slot mnNoOfRules upward, mutates them and replaces duplicates. No selection
    ''' happens here, so the order of matPopulation on entry decides which chromosomes mate. The
    ''' first mnNoOfRules slots are not overwritten by the offspring copy. With the defaults,
    ''' parents come from slots 0 to 999 and offspring fill slots 100 to 1099.
    ''' </summary>
    Public Sub Evolve(bLong As Boolean, nGenes As Integer, abRequired() As Boolean)
        Dim sNativeStack As String = String.Empty
        Try

            Dim aNewSpecies(mnPopulationSize - 1) As CChromosome
            Dim nSpecies As Integer, ngene As Integer
            For nSpecies = 0 To mnPopulationSize - 1
                aNewSpecies(nSpecies) = New CChromosome
                ReDim aNewSpecies(nSpecies).Genes(nGenes - 1)
            Next nSpecies

            Dim nCrossoverPosition As Short

            Randomize()
            Select Case True
                Case False 'Ordered halves
                    For nSpecies = 0 To CInt(mnPopulationSize / 2 - 1)
                        nCrossoverPosition = CShort(Rnd() * (nGenes - 1) + 0.5)
                        For ngene = 0 To nGenes - 1
                            If ngene < nCrossoverPosition Then
                                aNewSpecies(nSpecies).Genes(ngene) = matPopulation(nSpecies).Genes(ngene)
                                aNewSpecies(CInt(mnPopulationSize / 2 + nSpecies)).Genes(ngene) = matPopulation(CInt(mnPopulationSize / 2 + nSpecies)).Genes(ngene)
                            Else
                                aNewSpecies(nSpecies).Genes(ngene) = matPopulation(CInt(mnPopulationSize / 2 + nSpecies)).Genes(ngene)
                                aNewSpecies(CInt(mnPopulationSize / 2 + nSpecies)).Genes(ngene) = matPopulation(nSpecies).Genes(ngene)
                            End If
                        Next ngene
                    Next nSpecies

                ' Slots 2k and 2k+1 form a pair. With 1000 chromosomes, k runs from 0 to 499,
                ' which covers every slot from 0 to 999.
                Case True 'Odds/Evens
                    For nSpecies = 0 To CInt(mnPopulationSize / 2 - 1)
                        ' Single-point crossover: Rnd*(nGenes-1) + 0.5 rounds to a value from 0 to
                        ' nGenes-1, so with 10 genes the point is 0 to 9. Genes before the point
                        ' stay with their own parent, and the rest are swapped; a point of 0 swaps
                        ' every gene.
                        nCrossoverPosition = CShort(Rnd() * (nGenes - 1) + 0.5)
                        For ngene = 0 To nGenes - 1
                            If ngene < nCrossoverPosition Then
                                aNewSpecies(2 * nSpecies).Genes(ngene) = matPopulation(2 * nSpecies).Genes(ngene)
                                aNewSpecies(2 * nSpecies + 1).Genes(ngene) = matPopulation(2 * nSpecies + 1).Genes(ngene)
                            Else
                                aNewSpecies(2 * nSpecies).Genes(ngene) = matPopulation(2 * nSpecies + 1).Genes(ngene)
                                aNewSpecies(2 * nSpecies + 1).Genes(ngene) = matPopulation(2 * nSpecies).Genes(ngene)
                            End If
                        Next ngene
                    Next nSpecies
            End Select

            ' Shifting by mnNoOfRules keeps slots 0 to mnNoOfRules-1 as they were before this
            ' generation.
            For nSpecies = 0 To mnPopulationSize - 1
                matPopulation(nSpecies + mnNoOfRules) = aNewSpecies(nSpecies)
            Next nSpecies

            ' Slots mnNoOfRules..mnNoOfRules+mnPopulationSize-1 are visited, which are the slots
            ' that hold the offspring. With the defaults that is 100..1099.
            For nSpecies = mnNoOfRules To mnPopulationSize + mnNoOfRules - 1
                ' mnMutationRate is a percent chance per offspring. With the default of 20,
                ' Rnd*100 falls below 20 about one time in five, and then one gene is redrawn.
                If mnMutationRate > Rnd() * 100 Then
                    ' The crossover variable is reused as the gene index. Rnd*nGenes - 0.5 rounds
                    ' to a value from 0 to nGenes-1, and each index covers a width of about 1.
                    nCrossoverPosition = CShort((Rnd() * nGenes) - 0.5)

                    RandomizeGene(nSpecies, nCrossoverPosition, bLong, nGenes, abRequired(nCrossoverPosition))

                    ' Reset is called after any gene change, as it is in InitializePopulation.
                    matPopulation(nSpecies).Reset()
                End If
            Next nSpecies

            ' Duplicate replacement runs after mutation, so it also sees copies made by crossover
            ' or matching the kept low slots.
            CheckRedundancies(bLong, nGenes, abRequired)

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, False)
        End Try
    End Sub

    ''' <summary>
    ''' Compares every pair of slots once, which is 604,450 comparisons with the default 1100 slots.
    ''' Whenever CompareTo yields True for a pair, the later chromosome has all its genes redrawn
    ''' and the earlier one is kept. Kept low slots therefore win over later offspring. A redrawn
    ''' chromosome is compared only with slots after it, in later passes.
    ''' </summary>
    Private Sub CheckRedundancies(bLong As Boolean, nGenes As Integer, abRequired() As Boolean)
        Dim nChromosome1 As Integer, nChromosome2 As Integer, ngene As Integer

        For nChromosome1 = 0 To mnPopulationSize + mnNoOfRules - 2
            For nChromosome2 = nChromosome1 + 1 To mnPopulationSize + mnNoOfRules - 1
                If matPopulation(nChromosome1).CompareTo(matPopulation(nChromosome2)) Then
                    For ngene = 0 To nGenes - 1
                        RandomizeGene(nChromosome2, ngene, bLong, nGenes, abRequired(ngene))
                    Next ngene
                    ' Reset follows the full redraw, as for every changed chromosome.
                    matPopulation(nChromosome2).Reset()
                End If
            Next nChromosome2
        Next nChromosome1
    End Sub

End Class
