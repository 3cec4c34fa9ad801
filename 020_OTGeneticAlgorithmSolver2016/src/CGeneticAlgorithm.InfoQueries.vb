' Reads rule and iteration statistics for the long and short sides of one run from a Jet database
' file at msPath, in tables named by msName plus a long or short suffix. GetSQLFilter turns the
' enabled limits of a TypeGALookup into a WHERE clause. AdjustFilter uses that clause and then
' bisects one statistic column to find the threshold that gives a wanted signal density.
' GetFitness calls GetNoOfIterations to size the arrays, then GetInfo to fill them. Each method
' opens and closes its own connection and logs any failure through LogError instead of raising it.
#Region "Imports"

Imports DrasaDex.modMain
Imports DrasaDex.modOTError
Imports OTUtility2016
Imports OTUtility2016.modDBUtils

#End Region

Partial Public Class CGeneticAlgorithm
    Implements System.Runtime.Serialization.ISerializable

#Region "Constants"

#End Region

#Region "Interface"

    ''' <summary>
    ''' Searches for the threshold on the statistic chosen by nLookup that gives about
    ''' fDesiredSignals signals per 1000 training bars. It first reads the column's MIN and MAX,
    ''' then bisects between them. The threshold goes to fAdjustedValue and mfAdjustedFilterValue.
    ''' Returns False when no rows match, and also on an exception, because the Catch has no Return.
    ''' </summary>
    Public Function AdjustFilter(ByVal tFilter As TypeGALookup, ByVal dDate As Date, ByVal nLookup As enuGALookupType, ByVal sDisabledLong As String, ByVal sDisabledShort As String, ByVal fDesiredSignals As Single, ByRef nTrainBarsCount As Integer, ByRef fAdjustedValue As Single) As Boolean

        ' Caps the bisection passes so the loop ends even if the range never narrows to 0.01.
        Const NUM_ITER As Integer = 50

        Dim sNativeExceptionInfo As String = String.Empty
        Dim dt As DataTable
        Dim fLo As Single
        Dim fHi As Single
        Dim fMid As Single
        Dim nWhere_Position As Integer
        Dim bInverted As Boolean
        Dim nLongSigFound As Integer
        Dim nShortSigFound As Integer
        Dim nSigFound As Integer
        Dim cn As CADOConnection
        Dim sSQLWhere As String
        Dim sSQL As String
        Dim sColumn As String
        Dim sTable As String
        Dim nLookupSQL As enuGALookupType
        Dim sDisabled As String

        Try
            ' Opens a fresh Jet OLEDB connection on the file at msPath; nothing is shared with the
            ' other methods.
            cn = New CADOConnection("Provider=""Microsoft.Jet.OLEDB.4.0"";Jet OLEDB:Engine Type=5;Jet OLEDB:Compact Without Replica Repair=False;Jet OLEDB:Create System Database=False;Jet OLEDB:Database Locking Mode=1;Jet OLEDB:Don't Copy Locale on Compact=False;Jet OLEDB:Encrypt Database=False;Jet OLEDB:Global Bulk Transactions=1;Jet OLEDB:Global Partial Bulk Ops=2;Jet OLEDB:Registry Path=;Jet OLEDB:SFP=False;Jet OLEDB:System database=;Extended Properties=;Mode=Share Deny None;Persist Security Info=False;Data Source=" & msPath)
            goMouse.Busy()

            ' bExcludeStats is True so the limit on the column being tuned is left out. Otherwise
            ' its current value would clip the MIN/MAX range the search runs over.
            sSQLWhere = GetSQLFilter(tFilter, dDate, True, nLookup)

            cn.Open()

            ' Uses the long rules table when it exists, together with its disabled-rule clause;
            ' otherwise it falls back to the short table and sDisabledShort.
            sTable = msName & LONG_RULES_TABLE
            If cn.TableExists(sTable) Then
                sDisabled = sDisabledLong
            Else
                sTable = msName & SHORT_RULES_TABLE
                sDisabled = sDisabledShort
            End If

            ' Joins the filter and the disabled-rule clause so that a single leading WHERE comes
            ' first, whichever of them is empty.
            If sSQLWhere.Length > 0 Then
                sSQLWhere = " WHERE " & sSQLWhere
                If sDisabled.Length > 0 Then sSQLWhere &= " AND " & sDisabled
            Else
                If sDisabled.Length > 0 Then sSQLWhere &= " WHERE " & sDisabled
            End If

            sSQL = "SELECT COUNT(*) As NumRecs, MAX("
            Select Case nLookup
            Case enuGALookupType.enuPPT
                sColumn = "Profit"
            Case enuGALookupType.enuHR
                sColumn = "HitRate"
            Case enuGALookupType.enuAPR
                sColumn = "APR"
            Case enuGALookupType.enuStDev
                sColumn = "StDeviation"
                ' StDeviation and AvgBarsInTrade are upper limits, where a lower value is
                ' stricter. bInverted flips the comparison and the bisection direction below.
                bInverted = True
            Case enuGALookupType.enuHits
                sColumn = "Hits"
            Case enuGALookupType.enuUniqueness
                sColumn = "Uniqueness"
            Case enuGALookupType.enuSNR
                sColumn = "SNR"
            Case enuGALookupType.enuExcursion
                sColumn = "Excursion"
            Case enuGALookupType.enuWildersRisk
                sColumn = "WildersRisk"
            Case enuGALookupType.enuActiveGenes
                sColumn = "NumActiveGenes"
            Case enuGALookupType.enuBIT
                sColumn = "AvgBarsInTrade"
                bInverted = True
            End Select
            sSQL &= sColumn & ") As MaxValue FROM [" & sTable & "]" & sSQLWhere

            dt = cn.GetDataTable(sSQL, sTable)
            If CInt(dt.Rows(0).Item("NumRecs")) <= 0 Then
                dt.Dispose()
                cn.Close()
                cn.Dispose()
                goMouse.Done()
                Return False
            End If
            ' Both ends are rounded to two decimals, matching the 0.01 stop width of the loop.
            fHi = System.Math.Round(CSng(dt.Rows(0).Item("MaxValue")), 2)
            dt.Dispose()

            sSQL = "SELECT COUNT(*) As NumRecs, MIN("
            sSQL &= sColumn & ") As MinValue FROM [" & sTable & "]" & sSQLWhere

            dt = cn.GetDataTable(sSQL, sTable)
            If CInt(dt.Rows(0).Item("NumRecs")) <= 0 Then
                goMouse.Done()
                Return False
            End If
            fLo = System.Math.Round(CSng(dt.Rows(0).Item("MinValue")), 2)
            dt.Dispose()

            ' Counts rules and sums Hits at the loosest threshold: >= MIN for normal columns, <=
            ' MAX for inverted ones. That is the most signals any threshold can give. The sSQL
            ' prefix is reused with each trial value.
            sSQL = "SELECT Count(*) As NumRules, Sum(Hits) As NumSignals FROM [" & sTable & "]"
            sSQL &= sSQLWhere & IIf(sSQLWhere.Length > 0, " AND ", " WHERE ") & sColumn & IIf(bInverted, " <= ", " >= ")
            dt = cn.GetDataTable(sSQL & NumericToUS(If(bInverted, fHi, fLo)), sTable)

            ' Signal density per 1000 bars. For example, 250 hits over 5000 training bars gives
            ' 250 / 5000 * 1000 = 50. When nTrainBarsCount is 0 the density stays 0.
            If nTrainBarsCount > 0 Then nSigFound = CInt(CInt(dt.Rows(0).Item("NumSignals")) / nTrainBarsCount * 1000)

            dt.Dispose()

            ' If even the loosest threshold falls short of the target, no stricter one can reach
            ' it, so the loosest end is returned at once.
            If nSigFound < fDesiredSignals Then
                fAdjustedValue = IIf(bInverted, fHi, fLo)
                mfAdjustedFilterValue = fAdjustedValue
                cn.Close()
                cn.Dispose()
                goMouse.Done()
                Return True
            End If

            ' Bisection: each pass tries the midpoint, counts the signals there, and keeps the
            ' half that holds the target.
            Do
                If nLookup = enuGALookupType.enuHits Then
                    ' Hits is a whole count, so the midpoint is rounded to an integer. For
                    ' example, 3 and 8 give 5.5, which CInt rounds to 6.
                    fMid = CInt(System.Math.Round((fHi + fLo) / 2, 2))
                Else
                    fMid = System.Math.Round((fHi + fLo) / 2, 2)
                End If

                dt = cn.GetDataTable(sSQL & NumericToUS(fMid), sTable)
                nSigFound = CInt(CInt(dt.Rows(0).Item("NumSignals")) / nTrainBarsCount * 1000)

                If CInt(fDesiredSignals) = nSigFound Then Exit Do

                ' For a >= column, too few signals means the threshold is too strict, so the upper
                ' end moves down. For example, with 0.1 to 0.9, a midpoint of 0.5 giving 30
                ' against a target of 50 makes 0.5 the new fHi. For a <= column, Xor reverses the
                ' move. The count at each end is kept for the final choice.
                If bInverted Xor (fDesiredSignals > nSigFound) Then
                    fHi = fMid
                    nShortSigFound = nSigFound
                Else
                    fLo = fMid
                    nLongSigFound = nSigFound
                End If

                dt.Dispose()
                ' The loop stops after NUM_ITER passes, or once the ends are within 0.01 of each
                ' other after rounding.
                nWhere_Position += 1

            Loop While nWhere_Position < NUM_ITER AndAlso System.Math.Round(System.Math.Abs(fHi - fLo), 2) > 0.01 'safeguard

            ' An exact hit uses the last midpoint. Ends that have met use that shared value.
            ' Otherwise the end whose recorded count was closer to the target is used.
            If CInt(fDesiredSignals) = nSigFound Then
                fAdjustedValue = fMid
            ElseIf fLo = fHi Then
                fAdjustedValue = fLo
            Else
                ' An end that never moved keeps a recorded count of 0 here, which makes it look
                ' far from any positive target.
                fAdjustedValue = IIf(System.Math.Abs(nShortSigFound - fDesiredSignals) < System.Math.Abs(nLongSigFound - fDesiredSignals), fHi, fLo)
            End If

            mfAdjustedFilterValue = fAdjustedValue

            If Not dt Is Nothing Then dt.Dispose()

            cn.Close()
            cn.Dispose()
            goMouse.Done()

            Return True

        Catch exception As System.Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            ' The function then returns its default value, False, and fAdjustedValue is left
            ' unchanged.
            LogError(exception, Err.Number, Err.Description, exception.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
            If Not cn Is Nothing Then
                cn.Dispose()
                goMouse.Done()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Fills afAvgFitness and anNumRules from the info table rows chosen by AddWhereStatement for
    ''' dEndDate. The arrays must already be sized by the caller.
    ''' </summary>
    Public Sub GetInfo(ByVal bLong As Boolean, ByVal dEndDate As Date, ByRef afAvgFitness() As Single, ByRef anNumRules() As Integer)

        Dim sNativeExceptionInfo As String = String.Empty
        Dim cn As CADOConnection
        Dim dt As DataTable
        Dim sSQL As String
        Dim sWhere As String
        Dim sTable As String
        Dim i As Integer
        Dim n As Integer

        Try
            cn = New CADOConnection("Provider=""Microsoft.Jet.OLEDB.4.0"";Jet OLEDB:Engine Type=5;Jet OLEDB:Compact Without Replica Repair=False;Jet OLEDB:Create System Database=False;Jet OLEDB:Database Locking Mode=1;Jet OLEDB:Don't Copy Locale on Compact=False;Jet OLEDB:Encrypt Database=False;Jet OLEDB:Global Bulk Transactions=1;Jet OLEDB:Global Partial Bulk Ops=2;Jet OLEDB:Registry Path=;Jet OLEDB:SFP=False;Jet OLEDB:System database=;Extended Properties=;Mode=Share Deny None;Persist Security Info=False;Data Source=" & msPath)

            ' Only this method passes msName through SQLFixup when building the table name.
            sTable = SQLFixup(msName) & IIf(bLong, LONG_INFO_TABLE, SHORT_INFO_TABLE)
            sSQL = "SELECT * FROM [" & sTable & "]"
            sWhere = AddWhereStatement(Nothing, dEndDate, False, bLong)
            sSQL &= sWhere

            cn.Open()

            dt = cn.GetDataTable(sSQL, sTable)

            If Not dt Is Nothing Then
                For i = 0 To dt.Rows.Count - 1
                    ' The Iteration column is used directly as the array index. Every Iteration
                    ' value must therefore fall within the bounds the caller allocated, or the
                    ' assignment throws and the error is logged.
                    n = dt.Rows(i)("Iteration")
                    afAvgFitness(n) = dt.Rows(i)("AvgFitness")
                    anNumRules(n) = dt.Rows(i)("RulesFound")
                Next i
            End If

            If Not dt Is Nothing Then dt.Dispose()
            dt = Nothing
            cn.Close()
            cn.Dispose()
            cn = Nothing

        Catch exception As System.Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(exception, Err.Number, Err.Description, exception.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try

    End Sub

    ''' <summary>
    ''' Sets lNumRecs to the number of info table rows matching the same AddWhereStatement clause as
    ''' GetInfo. GetFitness uses it to size arrays before GetInfo fills them.
    ''' </summary>
    Public Sub GetNoOfIterations(ByVal bLong As Boolean, ByVal dEndDate As Date, ByRef lNumRecs As Integer)

        Dim sNativeExceptionInfo As String = String.Empty
        Dim cn As CADOConnection
        Dim dt As DataTable
        Dim sSQL As String
        Dim sTable As String
        Dim bExists As Boolean

        Try
            cn = New CADOConnection("Provider=""Microsoft.Jet.OLEDB.4.0"";Jet OLEDB:Engine Type=5;Jet OLEDB:Compact Without Replica Repair=False;Jet OLEDB:Create System Database=False;Jet OLEDB:Database Locking Mode=1;Jet OLEDB:Don't Copy Locale on Compact=False;Jet OLEDB:Encrypt Database=False;Jet OLEDB:Global Bulk Transactions=1;Jet OLEDB:Global Partial Bulk Ops=2;Jet OLEDB:Registry Path=;Jet OLEDB:SFP=False;Jet OLEDB:System database=;Extended Properties=;Mode=Share Deny None;Persist Security Info=False;Data Source=" & msPath)

            sTable = msName & IIf(bLong, LONG_INFO_TABLE, SHORT_INFO_TABLE)
            cn.Open()

            bExists = cn.TableExists(sTable)
            ' Reset before the existence check, so a missing table reports 0 iterations.
            lNumRecs = 0

            If bExists Then
                sSQL = "SELECT * FROM [" & sTable & "]"
                sSQL &= AddWhereStatement(Nothing, dEndDate, False, bLong)
                dt = cn.GetDataTable(sSQL, sTable)
                If Not dt Is Nothing Then
                    lNumRecs = dt.Rows.Count
                    dt.Dispose()
                    dt = Nothing
                End If

            End If

            cn.Close()
            cn.Dispose()
            cn = Nothing

        Catch exception As System.Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(exception, Err.Number, Err.Description, exception.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try

    End Sub

    ''' <summary>
    ''' Counts the rows of the rules table, selected by the date clause, that pass
    ''' CheckRequirements. On an exception the count returned is 0.
    ''' </summary>
    Public Function CountRules(ByVal bLong As Boolean, ByVal dDate As Date) As Integer

        Dim sNativeExceptionInfo As String = String.Empty
        Dim nCount As Integer
        Dim cn As CADOConnection
        Dim dt As DataTable
        Dim i As Integer
        Dim sSQL As String
        Dim sWhere As String
        Dim sTable As String

        Try
            cn = New CADOConnection("Provider=""Microsoft.Jet.OLEDB.4.0"";Jet OLEDB:Engine Type=5;Jet OLEDB:Compact Without Replica Repair=False;Jet OLEDB:Create System Database=False;Jet OLEDB:Database Locking Mode=1;Jet OLEDB:Don't Copy Locale on Compact=False;Jet OLEDB:Encrypt Database=False;Jet OLEDB:Global Bulk Transactions=1;Jet OLEDB:Global Partial Bulk Ops=2;Jet OLEDB:Registry Path=;Jet OLEDB:SFP=False;Jet OLEDB:System database=;Extended Properties=;Mode=Share Deny None;Persist Security Info=False;Data Source=" & msPath)

            sTable = msName & IIf(bLong, LONG_RULES_TABLE, SHORT_RULES_TABLE)
            sSQL = "SELECT * FROM [" & sTable & "]"
            sWhere = AddWhereStatement(Nothing, dDate, False, bLong)
            sSQL &= sWhere

            cn.Open()

            dt = cn.GetDataTable(sSQL, sTable)

            If Not dt Is Nothing Then
                For i = 0 To dt.Rows.Count - 1
                    ' The row-level test is applied in code after the query rather than in SQL.
                    If CheckRequirements(dt.Rows(i)) Then nCount += 1
                Next i
                dt.Dispose()
                dt = Nothing
            End If

            cn.Close()
            cn.Dispose()
            cn = Nothing

            Return nCount

        Catch exception As System.Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(exception, Err.Number, Err.Description, exception.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try

    End Function

    ''' <summary>
    ''' Sums Hits over every rule in the table that passes CheckRequirements, with no date clause.
    ''' The function name is the accumulator, so it starts at 0, and on an exception it returns
    ''' whatever was summed before the failure.
    ''' </summary>
    Public Function CountSignals(ByVal bLong As Boolean) As Integer

        Dim sNativeExceptionInfo As String = String.Empty
        Dim cn As CADOConnection
        Dim dt As DataTable
        Dim i As Integer
        Dim sSQL As String
        Dim sTable As String

        Try
            cn = New CADOConnection("Provider=""Microsoft.Jet.OLEDB.4.0"";Jet OLEDB:Engine Type=5;Jet OLEDB:Compact Without Replica Repair=False;Jet OLEDB:Create System Database=False;Jet OLEDB:Database Locking Mode=1;Jet OLEDB:Don't Copy Locale on Compact=False;Jet OLEDB:Encrypt Database=False;Jet OLEDB:Global Bulk Transactions=1;Jet OLEDB:Global Partial Bulk Ops=2;Jet OLEDB:Registry Path=;Jet OLEDB:SFP=False;Jet OLEDB:System database=;Extended Properties=;Mode=Share Deny None;Persist Security Info=False;Data Source=" & msPath)

            sTable = msName & IIf(bLong, LONG_RULES_TABLE, SHORT_RULES_TABLE)
            sSQL = "SELECT * FROM [" & sTable & "]"

            cn.Open()

            dt = cn.GetDataTable(sSQL, sTable)

            If Not dt Is Nothing Then
                For i = 0 To dt.Rows.Count - 1
                    ' A rule failing CheckRequirements adds nothing, even when its Hits value is
                    ' large.
                    If CheckRequirements(dt.Rows(i)) Then CountSignals = CountSignals + CInt(dt.Rows(i).Item("Hits"))
                Next i
                dt.Dispose()
                dt = Nothing
            End If

            cn.Close()
            cn.Dispose()
            cn = Nothing

        Catch exception As System.Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(exception, Err.Number, Err.Description, exception.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try

    End Function

    ''' <summary>
    ''' Loads the long and short fitness histories one after the other. For each side it gets the
    ''' row count first, then allocates the arrays, then fills them. The ByRef arrays are replaced,
    ''' not resized.
    ''' </summary>
    Public Sub GetFitness(ByVal dEndDate As Date, ByRef nNumIterLong As Integer, ByRef anNumRulesLong() As Integer, ByRef afAvgFitnessLong() As Single, ByRef nNumIterShort As Integer, ByRef anNumRulesShort() As Integer, ByRef afAvgFitnessShort() As Single)

        Dim sNativeExceptionInfo As String = String.Empty

        Try
            GetNoOfIterations(True, dEndDate, nNumIterLong)
            If nNumIterLong > 0 Then
                ' ReDim takes an upper bound, so a count of 5 gives 6 elements (0 through 5). That
                ' leaves room for Iteration values up to the row count.
                ReDim afAvgFitnessLong(nNumIterLong)
                ReDim anNumRulesLong(nNumIterLong)
                GetInfo(True, dEndDate, afAvgFitnessLong, anNumRulesLong)
            Else
                ' An upper bound of -1 gives an empty array rather than Nothing, so callers see a
                ' Length of 0 when a side has no rows.
                ReDim afAvgFitnessLong(-1)
                ReDim anNumRulesLong(-1)
            End If

            GetNoOfIterations(False, dEndDate, nNumIterShort)
            If nNumIterShort > 0 Then
                ReDim afAvgFitnessShort(nNumIterShort)
                ReDim anNumRulesShort(nNumIterShort)
                GetInfo(False, dEndDate, afAvgFitnessShort, anNumRulesShort)
            Else
                ReDim afAvgFitnessShort(-1)
                ReDim anNumRulesShort(-1)
            End If

        Catch exception As System.Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(exception, Err.Number, Err.Description, exception.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try

    End Sub

    ''' <summary>
    ''' Builds a WHERE body with no keyword: one bracketed test per enabled limit, joined by AND.
    ''' With nothing enabled and mbDynamic off it returns an empty string, and on an exception it
    ''' returns Nothing.
    ''' </summary>
    Public Function GetSQLFilter(ByVal tFilter As TypeGALookup, ByVal dDate As Date, ByVal bExcludeStats As Boolean, ByVal nLookup As enuGALookupType) As String

        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Dim sRet As String = ""

            ' In dynamic mode the rows are narrowed to the single date dDate, placed first in the
            ' clause.
            If mbDynamic Then
                sRet &= "Date = #" & DateFormatToUS(dDate) & "# AND "
            End If

            ' Each limit is added when its Enable flag is set. When bExcludeStats is True, the
            ' limit for the nLookup statistic alone is skipped. For example, with nLookup = enuHR,
            ' MinHitRate is dropped but MinPPT stays.
            If (Not bExcludeStats) OrElse (nLookup <> enuGALookupType.enuPPT) Then
                If tFilter.EnableMinPPT Then sRet &= "([Profit]>=" & NumericToUS(tFilter.MinPPT) & ") AND "
            End If

            If (Not bExcludeStats) OrElse (nLookup <> enuGALookupType.enuHR) Then
                If tFilter.EnableMinHitRate Then sRet &= "([HitRate]>=" & NumericToUS(tFilter.MinHitRate) & ") AND "
            End If

            If (Not bExcludeStats) OrElse (nLookup <> enuGALookupType.enuAPR) Then
                If tFilter.EnableMinAPR Then sRet &= "([APR]>=" & NumericToUS(tFilter.MinAPR) & ") AND "
            End If

            If (Not bExcludeStats) OrElse (nLookup <> enuGALookupType.enuHits) Then
                If tFilter.EnableMinHits Then sRet &= "([Hits]>=" & NumericToUS(tFilter.MinHits) & ") AND "
            End If

            If (Not bExcludeStats) OrElse (nLookup <> enuGALookupType.enuStDev) Then
                ' StDeviation and AvgBarsInTrade are the only upper limits (<=); every other limit
                ' is a lower bound (>=).
                If tFilter.EnableMaxDeviation Then sRet &= "([StDeviation]<=" & NumericToUS(tFilter.MaxDeviation) & ") AND "
            End If

            If (Not bExcludeStats) OrElse (nLookup <> enuGALookupType.enuActiveGenes) Then
                If tFilter.EnableMinNumActiveGenes Then sRet &= "([NumActiveGenes]>=" & NumericToUS(tFilter.MinNumActiveGenes) & ") AND "
            End If

            If (Not bExcludeStats) OrElse (nLookup <> enuGALookupType.enuSNR) Then
                If tFilter.EnableMinSNR Then sRet &= "([SNR]>=" & NumericToUS(tFilter.MinSNR) & ") AND "
            End If

            If (Not bExcludeStats) OrElse (nLookup <> enuGALookupType.enuWildersRisk) Then
                If tFilter.EnableMinWildersRisk Then sRet &= "([WildersRisk]>=" & NumericToUS(tFilter.MinWildersRisk) & ") AND "
            End If

            If (Not bExcludeStats) OrElse (nLookup <> enuGALookupType.enuExcursion) Then
                If tFilter.EnableMinExcursion Then sRet &= "([Excursion]>=" & NumericToUS(tFilter.MinExcursion) & ") AND "
            End If

            If (Not bExcludeStats) OrElse (nLookup <> enuGALookupType.enuBIT) Then
                If tFilter.EnableMaxBarsInTrade Then sRet &= "([AvgBarsInTrade]<=" & NumericToUS(tFilter.MaxBarsInTrade) & ") AND "
            End If

            If (Not bExcludeStats) OrElse (nLookup <> enuGALookupType.enuUniqueness) Then
                If tFilter.EnableMinUniqueness Then sRet &= "([Uniqueness]>=" & NumericToUS(tFilter.MinUniqueness) & ") AND "
            End If

            ' Each test ends with " AND ", so the last five characters are cut off. For example,
            ' "([APR]>=5) AND " becomes "([APR]>=5)".
            If sRet.EndsWith(" AND ") Then sRet = sRet.Substring(0, sRet.Length - 5)

            Return sRet

        Catch exception As System.Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            ' No Return follows the log, so callers get Nothing in place of a clause.
            LogError(exception, Err.Number, Err.Description, exception.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try

    End Function

#End Region

#Region "Implementation"

#End Region

End Class
