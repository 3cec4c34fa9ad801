' Loads genetic-algorithm rules for the long or short side from a Jet database at msPath, filters
' them against the class's thresholds, shows the samples a rule selects, and counts samples.
' CheckRequirements decides whether a rule row passes. AddWhereStatement adds the date
' restriction, which applies only when mbDynamic is set. LoadRules fills a caller-supplied
' CChromosome array, while LoadGoodRules replaces the matGoodRules field. DisplayRuleInfo turns a
' rule's genes back into SQL against the sample table and passes the result to a report.
' GetDataSetSize counts samples; each public method opens and closes its own connection and logs
' exceptions accepted by FilterNativeException.
#Region "Option Statements"
Option Strict On
Option Explicit On 
#End Region

#Region "Imports Statements"
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports dao
Imports DrasaDex
Imports OTUtility2016
Imports OTReportingEngine2016
Imports System.Runtime.Serialization
#End Region

#Region "Class CGeneticAlgorithm"
Partial Public Class CGeneticAlgorithm
  Implements ISerializable

#Region "Member Variables"
#End Region

#Region "Private Member Variables"
#End Region

  ' Checks the given chromosome from the database to see if we want to save it!
  '
  Private Function CheckRequirements(ByVal drDataRow As DataRow) As Boolean
    ' When the rule-number filter is on, only the ID is compared and every metric threshold below
    ' is skipped.
    If mbFilterRuleNumberEnabled Then
      If CInt(drDataRow("ID")) <> mnFilterRuleNumber Then Return False
    Else
      ' Each metric block follows the same pattern. If automatic adjustment targets this metric,
      ' mfAdjustedFilterValue replaces the user threshold, even when that metric's own enable flag
      ' is off. Otherwise the user threshold applies only when its flag is enabled. Example:
      ' automatic on enuPPT with mfAdjustedFilterValue 50 rejects a row with Profit 40 whatever
      ' mbFilterProfitEnabled holds.
      If mbAutomaticAdjustment AndAlso (mnAutomaticMetric = enuGALookupType.enuPPT) Then
        If CSng(drDataRow("Profit")) < mfAdjustedFilterValue Then Return False
      ElseIf mbFilterProfitEnabled AndAlso (CSng(drDataRow("Profit")) < mfFilterProfit) Then : Return False
      End If
      If mbAutomaticAdjustment AndAlso (mnAutomaticMetric = enuGALookupType.enuAPR) Then
        If CSng(drDataRow("APR")) < mfAdjustedFilterValue Then Return False
      ElseIf mbFilterAPREnabled AndAlso (CSng(drDataRow("APR")) < mfFilterAPR) Then : Return False
      End If
      If mbAutomaticAdjustment AndAlso (mnAutomaticMetric = enuGALookupType.enuStDev) Then
        ' Standard deviation is an upper limit: rows above the threshold fail, while Profit, APR
        ' and most other metrics are lower limits.
        If CSng(drDataRow("StDeviation")) > mfAdjustedFilterValue Then Return False
      ElseIf mbFilterStdDevEnabled AndAlso (CSng(drDataRow("StDeviation")) > mfFilterStdDev) Then : Return False
      End If
      If mbAutomaticAdjustment AndAlso (mnAutomaticMetric = enuGALookupType.enuHR) Then
        If CSng(drDataRow("HitRate")) < mfAdjustedFilterValue Then Return False
      ElseIf mbFilterHitRateEnabled AndAlso (CSng(drDataRow("HitRate")) < mfFilterHitRate) Then : Return False
      End If
      If mbAutomaticAdjustment AndAlso (mnAutomaticMetric = enuGALookupType.enuHits) Then
        ' The integer Hits value is compared with the Single adjusted value, whereas the manual
        ' check uses the integer mnFilterHits.
        If CInt(drDataRow("Hits")) < mfAdjustedFilterValue Then Return False
      ElseIf mbFilterHitsEnabled AndAlso (CInt(drDataRow("Hits")) < mnFilterHits) Then : Return False
      End If
      If mbAutomaticAdjustment AndAlso (mnAutomaticMetric = enuGALookupType.enuActiveGenes) Then
        If CInt(drDataRow("NumActiveGenes")) < mfAdjustedFilterValue Then Return False
      ElseIf mbFilterMinNumActiveGenesEnabled AndAlso (CInt(drDataRow("NumActiveGenes")) < mnFilterMinNumActiveGenes) Then : Return False
      End If
      If mbAutomaticAdjustment AndAlso (mnAutomaticMetric = enuGALookupType.enuExcursion) Then
        If CSng(drDataRow("Excursion")) < mfAdjustedFilterValue Then Return False
      ElseIf mbFilterMinExcursionEnabled AndAlso (CSng(drDataRow("Excursion")) < mfFilterMinExcursion) Then : Return False
      End If
      If mbAutomaticAdjustment AndAlso (mnAutomaticMetric = enuGALookupType.enuWildersRisk) Then
        If CSng(drDataRow("WildersRisk")) < mfAdjustedFilterValue Then Return False
      ElseIf mbFilterMinWildersRiskEnabled AndAlso (CSng(drDataRow("WildersRisk")) < mfFilterMinWildersRisk) Then : Return False
      End If
      If mbAutomaticAdjustment AndAlso (mnAutomaticMetric = enuGALookupType.enuSNR) Then
        If CSng(drDataRow("SNR")) < mfAdjustedFilterValue Then Return False
      ElseIf mbFilterMinSNREnabled AndAlso (CSng(drDataRow("SNR")) < mfFilterMinSNR) Then : Return False
      End If
      If mbAutomaticAdjustment AndAlso (mnAutomaticMetric = enuGALookupType.enuBIT) Then
        ' Average bars in trade is also an upper limit, so longer average trades are rejected.
        If CSng(drDataRow("AvgBarsInTrade")) > mfAdjustedFilterValue Then Return False
      ElseIf mbFilterMaxBarsInTradeEnabled AndAlso (CSng(drDataRow("AvgBarsInTrade")) > mfFilterMaxBarsInTrade) Then : Return False
      End If
      If mbAutomaticAdjustment AndAlso (mnAutomaticMetric = enuGALookupType.enuUniqueness) Then
        If CSng(drDataRow("Uniqueness")) < mfAdjustedFilterValue Then Return False
      ElseIf mbFilterMinUniquenessEnabled AndAlso (CSng(drDataRow("Uniqueness")) < mfFilterMinUniqueness) Then : Return False
      End If
    End If
    ' A row reaches here only when no enabled check rejected it.
    Return True
  End Function

  ' Adds the appropriate where statement based on the given information
  '
  Private Function AddWhereStatement(ByVal dStartDate As Date, ByVal dEndDate As Date, ByVal bDataTable As Boolean, _
                                     ByVal bLong As Boolean) As String
    ' Stays empty when mbDynamic is off, so callers that append it get no WHERE clause. Callers
    ' adding more conditions must check for this, as DisplayRuleInfo does with the length and
    ' GetDataSetSize does with mbDynamic.
    Dim sWhere As String = ""
    Dim sLS As String = CStr(IIf(bLong, "Long", "Short"))
    If mbDynamic Then
      sWhere &= " WHERE "
      If bDataTable Then
        ' The sample-table form keeps rows dated from dStartDate onward whose side-specific target
        ' date falls before dEndDate. For example, bLong gives "[Date] >= #start# AND
        ' TargetDateLong < #end#", with dates in US format for Jet's # literals.
        sWhere &= "[Date] >= #" & DateFormatToUS(dStartDate) & "# AND TargetDate" & sLS & " < #" & DateFormatToUS(dEndDate) & "#"
      Else
        ' The rules-table form matches rows stored for exactly dEndDate and ignores dStartDate,
        ' which is why callers pass Nothing for it.
        sWhere &= "[Date] = #" & DateFormatToUS(dEndDate) & "#"
      End If
    End If
    Return sWhere
  End Function

  ''' <summary>
  ''' Reads the side's rule rows for dDate in ID order, keeps those that pass CheckRequirements and
  ''' use no disabled gene, and packs them into atRules from index 0. atRules must already hold
  ''' CChromosome objects with Genes arrays of at least nGenes, and enough elements for every
  ''' passing row. On return the array is trimmed to the kept rules.
  ''' </summary>
  Public Function LoadRules(ByVal bLong As Boolean, ByVal sFileName As String, ByVal nGenes As Integer, _
                            ByVal abDisabled() As Boolean, ByVal dDate As Date, ByRef atRules() As CChromosome) As Boolean
    Dim bSuccess As Boolean
    Dim bRuleDisabled As Boolean
    Dim dt As DataTable
    Dim nRow As Integer
    Dim nGene As Integer
    Dim nGeneValue As Integer
    ' Next slot to fill; it advances only for kept rules, so a dropped rule's slot is overwritten
    ' by the next passing row.
    Dim nRuleRow As Integer

    Dim sError As String = String.Empty
    Try
      bSuccess = False
      ' Jet 4.0 OLE DB connection string in shared mode, with msPath appended as the Data Source.
      Const sCOMPACT_BEFORE_JET As String = _
          "Provider=""Microsoft.Jet.OLEDB.4.0"";Jet OLEDB:Engine Type=5;" & _
          "Jet OLEDB:Compact Without Replica Repair=False;" & _
          "Jet OLEDB:Create System Database=False;" & _
          "Jet OLEDB:Database Locking Mode=1;" & _
          "Jet OLEDB:Don't Copy Locale on Compact=False;" & _
          "Jet OLEDB:Encrypt Database=False;" & _
          "Jet OLEDB:Global Bulk Transactions=1;" & _
          "Jet OLEDB:Global Partial Bulk Ops=2;Jet OLEDB:Registry Path=;" & _
          "Jet OLEDB:SFP=False;" & _
          "Jet OLEDB:System database=;" & _
          "Extended Properties=;" & _
          "Mode=Share Deny None;" & _
          "Persist Security Info=False;" & _
          "Data Source="
      Dim cn As New CADOConnection(sCOMPACT_BEFORE_JET & msPath)
      ' The table name is msName plus the side's rules-table suffix.
      Dim sTableName As String = msName & CStr(IIf(bLong, LONG_RULES_TABLE, SHORT_RULES_TABLE))
      Dim sSQL As String = "SELECT * FROM [" & sTableName & "] "
      sSQL &= AddWhereStatement(Nothing, dDate, False, bLong)
      sSQL &= " ORDER By ID ASC"

      cn.Open()
      dt = cn.GetDataTable(sSQL, sTableName)

      If dt IsNot Nothing Then
        For nRow = 0 To dt.Rows.Count - 1
          If CheckRequirements(dt.Rows(nRow)) Then
            bRuleDisabled = False
            For nGene = 0 To nGenes - 1
              nGeneValue = CInt(dt.Rows(nRow)("Gene" & (nGene + 1).ToString))
              ' A rule is dropped when any disabled gene holds a value other than enuIgnoreWeight,
              ' meaning the rule actually uses that gene. For example, abDisabled(2) = True with
              ' Gene3 = 1 sets the flag; once set, the Or keeps it set.
              bRuleDisabled = bRuleDisabled Or (abDisabled(nGene) And (nGeneValue <> enuGeneStates.enuIgnoreWeight))
              ' Genes and metrics are written even for a rule that will be dropped. Because
              ' nRuleRow does not advance, the next kept rule overwrites them, or the trim below
              ' cuts them off.
              atRules(nRuleRow).Genes(nGene) = nGeneValue
            Next
            atRules(nRuleRow).RuleNumber = CInt(dt.Rows(nRow)("ID"))
            atRules(nRuleRow).Fitness = CSng(dt.Rows(nRow)("Fitness"))
            atRules(nRuleRow).HitRate = CSng(dt.Rows(nRow)("HitRate"))
            atRules(nRuleRow).StandardDeviation = CSng(dt.Rows(nRow)("StDeviation"))
            atRules(nRuleRow).APR = CSng(dt.Rows(nRow)("APR"))
            atRules(nRuleRow).Hits = CInt(dt.Rows(nRow)("Hits"))
            atRules(nRuleRow).Profit = CSng(dt.Rows(nRow)("Profit"))
            atRules(nRuleRow).WildersRisk = CSng(dt.Rows(nRow)("WildersRisk"))
            atRules(nRuleRow).AvgBarsInTrade = CSng(dt.Rows(nRow)("AvgBarsInTrade"))
            atRules(nRuleRow).Excursion = CSng(dt.Rows(nRow)("Excursion"))
            atRules(nRuleRow).SignalToNoiseRatio = CSng(dt.Rows(nRow)("SNR"))
            atRules(nRuleRow).NumActiveGenes = CInt(dt.Rows(nRow)("NumActiveGenes"))
            atRules(nRuleRow).Uniqueness = CSng(dt.Rows(nRow)("Uniqueness"))
            ' Start and end dates are read only in dynamic mode, where the rule rows carry them.
            If mbDynamic Then
              atRules(nRuleRow).StartDate = CDate(dt.Rows(nRow)("StartDate"))
              atRules(nRuleRow).EndDate = CDate(dt.Rows(nRow)("Date"))
            End If
            If Not bRuleDisabled Then nRuleRow += 1
          End If
        Next nRow
        bSuccess = True
      End If

      ' Shrinks the array to the kept count. With no kept rules nRuleRow is 0, and ReDim to -1
      ' leaves an empty array.
      If dt IsNot Nothing Then ReDim Preserve atRules(nRuleRow - 1)

      If dt IsNot Nothing Then dt.Dispose()
      dt = Nothing
      cn.Close()
      cn.Dispose()
      cn = Nothing
      Return bSuccess

    Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sError)
      Call LogError(ex, Err.Number, Err.Description, _
                    ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
    End Try

    ' Reached only after a logged exception; returns whatever bSuccess held when the exception was
    ' thrown.
    Return bSuccess
  End Function

  ''' <summary>
  ''' Replaces matGoodRules with every row of the side's rules table for dEndDate, with no
  ''' CheckRequirements filtering. It builds a new CChromosome with nGenes genes for each row. If
  ''' the query returns no table, or the table has no rows, matGoodRules is left Nothing.
  ''' </summary>
  Public Sub LoadGoodRules(ByVal bLong As Boolean, ByVal dEndDate As Date, ByVal nGenes As Integer)
    Dim dt As DataTable
    Dim nRow As Integer
    Dim nCol As Integer

    Dim sError As String = String.Empty
    Try
      Const sCOMPACT_BEFORE_JET As String = _
          "Provider=""Microsoft.Jet.OLEDB.4.0"";Jet OLEDB:Engine Type=5;" & _
          "Jet OLEDB:Compact Without Replica Repair=False;" & _
          "Jet OLEDB:Create System Database=False;" & _
          "Jet OLEDB:Database Locking Mode=1;" & _
          "Jet OLEDB:Don't Copy Locale on Compact=False;" & _
          "Jet OLEDB:Encrypt Database=False;" & _
          "Jet OLEDB:Global Bulk Transactions=1;" & _
          "Jet OLEDB:Global Partial Bulk Ops=2;Jet OLEDB:Registry Path=;" & _
          "Jet OLEDB:SFP=False;" & _
          "Jet OLEDB:System database=;" & _
          "Extended Properties=;" & _
          "Mode=Share Deny None;" & _
          "Persist Security Info=False;" & _
          "Data Source="
      Dim cn As New CADOConnection(sCOMPACT_BEFORE_JET & msPath)
      Dim sTableName As String = msName & CStr(IIf(bLong, LONG_RULES_TABLE, SHORT_RULES_TABLE))
      Dim sSQL As String = "SELECT * FROM [" & sTableName & "]"
      sSQL &= AddWhereStatement(Nothing, dEndDate, False, bLong)

      cn.Open()
      dt = cn.GetDataTable(sSQL, sTableName)
      ' Cleared before the result is checked, so a failed query leaves no rules from an earlier
      ' load.
      matGoodRules = Nothing
      If dt Is Nothing Then
        cn.Close()
        cn.Dispose()
        Return
      End If
      For nRow = 0 To dt.Rows.Count - 1
        ' Grows the array by one per row, so its length always equals the number of rows read so
        ' far.
        ReDim Preserve matGoodRules(nRow)
        matGoodRules(nRow) = New CChromosome
        ReDim matGoodRules(nRow).Genes(nGenes - 1)
        For nCol = 0 To nGenes - 1
          matGoodRules(nRow).Genes(nCol) = CInt(dt.Rows(nRow)("Gene" & (nCol + 1).ToString))
        Next nCol
        matGoodRules(nRow).Fitness = CSng(dt.Rows(nRow)("Fitness"))
        matGoodRules(nRow).Hits = CInt(dt.Rows(nRow)("Hits"))
        matGoodRules(nRow).StandardDeviation = CSng(dt.Rows(nRow)("StDeviation"))
        matGoodRules(nRow).Profit = CSng(dt.Rows(nRow)("Profit"))
        matGoodRules(nRow).APR = CSng(dt.Rows(nRow)("APR"))
        matGoodRules(nRow).HitRate = CSng(dt.Rows(nRow)("HitRate"))
        matGoodRules(nRow).WildersRisk = CSng(dt.Rows(nRow)("WildersRisk"))
        matGoodRules(nRow).AvgBarsInTrade = CSng(dt.Rows(nRow)("AvgBarsInTrade"))
        matGoodRules(nRow).Excursion = CSng(dt.Rows(nRow)("Excursion"))
        matGoodRules(nRow).SignalToNoiseRatio = CSng(dt.Rows(nRow)("SNR"))
        matGoodRules(nRow).NumActiveGenes = CInt(dt.Rows(nRow)("NumActiveGenes"))
        matGoodRules(nRow).Uniqueness = CSng(dt.Rows(nRow)("Uniqueness"))
      Next nRow

      dt.Dispose()
      dt = Nothing
      cn.Close()
      cn.Dispose()
      cn = Nothing

    Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sError)
      Call LogError(ex, Err.Number, Err.Description, _
                    ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
    End Try

  End Sub

  ''' <summary>
  ''' Reports the samples that rule nRule would have selected. The rule's row is read first. Each
  ''' active gene becomes a bound or equality condition on the sample table's gene columns. The
  ''' matching samples then go to CGARulesReport. anSigTypes is indexed from 1 to mnNumGenes and
  ''' decides which genes belong to this side.
  ''' </summary>
  Public Sub DisplayRuleInfo(ByVal nRule As Integer, ByVal bLong As Boolean, ByVal anSigTypes() As Integer, _
                             ByVal bDynamic As Boolean, ByVal dStartDate As Date, ByVal dEndDate As Date)
    Dim afGrid(,) As Single
    Dim anType() As enuGeneType
    Dim bTable As Boolean
    Dim ds As DataSet
    Dim dt As DataTable
    Dim sSQL As String
    Dim nSig As Integer
    Dim nGene As Integer
    Dim nValue As Integer
    Dim cn As CADOConnection = Nothing

    Dim sError As String = String.Empty
    Try
      Const sCOMPACT_BEFORE_JET As String = _
          "Provider=""Microsoft.Jet.OLEDB.4.0"";Jet OLEDB:Engine Type=5;" & _
          "Jet OLEDB:Compact Without Replica Repair=False;" & _
          "Jet OLEDB:Create System Database=False;" & _
          "Jet OLEDB:Database Locking Mode=1;" & _
          "Jet OLEDB:Don't Copy Locale on Compact=False;" & _
          "Jet OLEDB:Encrypt Database=False;" & _
          "Jet OLEDB:Global Bulk Transactions=1;" & _
          "Jet OLEDB:Global Partial Bulk Ops=2;Jet OLEDB:Registry Path=;" & _
          "Jet OLEDB:SFP=False;" & _
          "Jet OLEDB:System database=;" & _
          "Extended Properties=;" & _
          "Mode=Share Deny None;" & _
          "Persist Security Info=False;" & _
          "Data Source="
      cn = New CADOConnection(sCOMPACT_BEFORE_JET & msPath)
      Dim RulesReport As New CGARulesReport
      ' This method builds its table name from "_Rules-L" or "_Rules-S" instead of the suffix
      ' constants used by the two loaders.
      Dim sRulesTable As String = msName & "_Rules-" & CStr(IIf(bLong, "L", "S"))
      Dim sLS As String = CStr(IIf(bLong, "Long", "Short"))
      Dim sWhere As String

      cn.Open()
      ' Without the sample data table there is nothing to query; the user gets a modal warning and
      ' the method returns.
      bTable = cn.TableExists(msName & DATA_TABLE)
      If Not bTable Then
        MsgBox(TL("The sample data is not available. Information about the rule cannot be displayed."), _
               MsgBoxStyle.Exclamation Or MsgBoxStyle.ApplicationModal, TL("No samples available"))
        cn.Close()
        cn.Dispose()
        Return
      End If

      ' The type and grid arrays are side-specific and indexed by nSig, the gene's position among
      ' this side's genes, not by the global gene number.
      If bLong Then
        anType = manTypeLong
        afGrid = mafGridLong
      Else
        anType = manTypeShort
        afGrid = mafGridShort
      End If

      sSQL = "SELECT * FROM [" & SQLFixup(sRulesTable) & "] "
      sWhere = AddWhereStatement(Nothing, dEndDate, False, bLong)
      sSQL &= sWhere
      ' Uses AND when the dynamic date filter already opened a WHERE clause. For example, in
      ' non-dynamic mode this gives "SELECT * FROM [...] WHERE ID=7".
      sSQL &= CStr(IIf(sWhere.Length > 0, " AND ", " WHERE ")) & "ID=" & nRule.ToString
      dt = cn.GetDataTable(sSQL, sRulesTable)
      sSQL = ""
      nSig = 0
      For nGene = 1 To mnNumGenes
        If (anSigTypes(nGene) = enuSignalTypes.enuBoth) Or (bLong And (anSigTypes(nGene) = enuSignalTypes.enuLongs)) _
                  Or (Not bLong And (anSigTypes(nGene) = enuSignalTypes.enuShorts)) Then
          ' Rule columns are numbered by side position (nSig + 1), while sample columns use the
          ' global gene number nGene. Row 0 is taken as the rule.
          nValue = CInt(dt.Rows(0)("Gene" & (nSig + 1).ToString))
          If nValue <> enuGeneStates.enuIgnoreWeight Then
            ' For continuous genes the value is a bin index into the grid boundaries: value v
            ' means afGrid(nSig, v-1) <= x < afGrid(nSig, v). Bin 0 has no lower bound and the
            ' last bin has no upper bound. Example with mnDiscretization 5: value 2 gives ">=
            ' grid(1) AND < grid(2)", value 0 gives only "< grid(0)", and value 4 gives only ">=
            ' grid(3)".
            If (anType(nSig) = enuGeneType.enuContinuous) And (nValue > 0) Then
              sSQL &= "(Gene" & nGene.ToString & ">=" & NumericToUS(afGrid(nSig, nValue - 1)) & ") AND "
            ElseIf anType(nSig) <> enuGeneType.enuContinuous Then
              ' Non-continuous genes must match the stored value exactly.
              sSQL &= "(Gene" & nGene.ToString & "=" & nValue.ToString & ") AND "
            End If
            If (anType(nSig) = enuGeneType.enuContinuous) And (nValue < (mnDiscretization - 1)) Then
              sSQL &= "(Gene" & nGene.ToString & "<" & NumericToUS(afGrid(nSig, nValue)) & ") AND "
            End If
          End If
          nSig += 1
        End If
      Next nGene
      ' Strip off the trailing AND
      If sSQL.Length > 0 Then sSQL = sSQL.Substring(0, sSQL.Length - 5) Else sSQL = "(1=1)"

      ' Side-specific result columns are aliased to common names for the report. SignalType 0 is
      ' accepted for either side, along with 1 for longs or 2 for shorts. The side's Filter flag
      ' must be True. When the rule has no active gene, the "(1=1)" placeholder keeps the final
      ' AND valid.
      sSQL = "SELECT Symbol, [Date], BarsInTrade" & sLS & " As BarsInTrade, Profit" & sLS & _
             " As Profit, APR" & sLS & " As APR, Excursion" & sLS & " As Excursion" & _
             " FROM [" & msName & "_Data] WHERE ([SignalType] = 0 OR [SignalType] = " & _
             CStr(IIf(bLong, 1, 2)) & ") AND Filter" & sLS & " = True" & _
             " AND " & sSQL

      ' Dynamic mode restricts samples to the same window that AddWhereStatement uses for the
      ' sample table.
      If mbDynamic Then
        sSQL &= " AND TargetDate" & sLS & " < #" & DateFormatToUS(dEndDate) & "#"
        sSQL &= " AND Date >= #" & DateFormatToUS(dStartDate) & "#"
      End If
      ds = cn.GetDataSet(sSQL, "[" & SQLFixup(msName) & "_Data]")
      RulesReport.Initialize(msName, nRule, ds)
      RulesReport.GenerateReport(False)

      dt.Dispose()
      ds.Dispose()
      cn.Close()
      cn.Dispose()

    Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sError)
      Call LogError(ex, Err.Number, Err.Description, _
                    ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
      ' Closes the connection only on the logged-error path; the normal path closes it above.
      If cn IsNot Nothing Then cn.Close() : cn.Dispose()
    End Try

  End Sub

  ''' <summary>
  ''' Counts rows in the sample table, optionally limited to the date window and to one side's
  ''' signal types. Returns 0 when bData is False after CheckKBs, or when an exception is logged
  ''' before the count is stored.
  ''' </summary>
  Public Function GetDataSetSize(ByVal nRunFor As enuRunFor, ByVal dStartDate As Date, ByVal dEndDate As Date, _
                                 ByVal bGetAllSamples As Boolean) As Integer
    Dim nSize As Integer
    Dim bData As Boolean
    Dim cn As OleDbConnection = Nothing
    Dim co As OleDbCommand = Nothing

    Dim sError As String = String.Empty
    Try
      Const sCOMPACT_BEFORE_JET As String = _
          "Provider=""Microsoft.Jet.OLEDB.4.0"";Jet OLEDB:Engine Type=5;" & _
          "Jet OLEDB:Compact Without Replica Repair=False;" & _
          "Jet OLEDB:Create System Database=False;" & _
          "Jet OLEDB:Database Locking Mode=1;" & _
          "Jet OLEDB:Don't Copy Locale on Compact=False;" & _
          "Jet OLEDB:Encrypt Database=False;" & _
          "Jet OLEDB:Global Bulk Transactions=1;" & _
          "Jet OLEDB:Global Partial Bulk Ops=2;Jet OLEDB:Registry Path=;" & _
          "Jet OLEDB:SFP=False;" & _
          "Jet OLEDB:System database=;" & _
          "Extended Properties=;" & _
          "Mode=Share Deny None;" & _
          "Persist Security Info=False;" & _
          "Data Source="
      Dim sSQL As String
      Dim sDataTable As String
      Dim nRecords As Integer

      CheckKBs(False, False, bData)
      nRecords = 0
      If bData Then
        sDataTable = msName & DATA_TABLE
        sSQL = "SELECT COUNT (*) FROM [" & sDataTable & "]"

        ' For enuBoth, bLong is False, so the short target-date column bounds the window.
        If Not bGetAllSamples Then sSQL &= AddWhereStatement(dStartDate, dEndDate, True, nRunFor = enuRunFor.enuLongs)

        If nRunFor <> enuRunFor.enuBoth Then
          ' A preceding WHERE exists only when mbDynamic is on and not all samples are wanted.
          ' Example, dynamic, long and windowed: "... WHERE [Date] >= #s# AND TargetDateLong < #e#
          ' AND ([SignalType] = 0 OR [SignalType] = 1)".
          sSQL &= CStr(IIf(mbDynamic And Not bGetAllSamples, " AND ", " WHERE "))
          sSQL &= "([SignalType] = 0 OR [SignalType] = "
          sSQL &= CStr(IIf(nRunFor = enuRunFor.enuLongs, "1", "2"))
          sSQL &= ")"
        End If

        cn = New OleDbConnection(sCOMPACT_BEFORE_JET & msPath)
        cn.Open()
        co = New OleDbCommand(sSQL, cn)
        nRecords = CInt(co.ExecuteScalar)
        co.Dispose()
        co = Nothing
        cn.Close()
        cn.Dispose()
        cn = Nothing
      End If
      nSize = nRecords

    Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sError)
      Call LogError(ex, Err.Number, Err.Description, _
                    ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
    Finally
      ' Disposes objects left open when an exception skipped the normal cleanup; on success both
      ' are already Nothing.
      If co IsNot Nothing Then co.Dispose()
      If cn IsNot Nothing Then cn.Dispose()
    End Try

    Return nSize
  End Function

End Class
#End Region
