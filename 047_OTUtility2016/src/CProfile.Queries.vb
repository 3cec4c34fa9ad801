' Builds named, parameterised DAO update queries against strategy-specific FocusList tables in the
' profile database, and assembles the SET-clause fragments those queries use. Each Get_ function
' derives a query name and a table suffix from the strategy, numeric periodicity, compression, lab
' mode and DSS flag. It looks the name up in mcolUpdateQueries (three of them) or the database's
' QueryDefs, and creates and stores a QueryDef only on a miss. Get_SignalStatQuery chains
' CreateDefaultParameters, GetUpdateStatsSQL and, through it, GetMasterSignalCount_SQL, then
' retargets their FocusList references. Filtered exceptions are logged and the function returns
' its default value, Nothing.
Option Strict Off
Option Explicit On

Imports System
Imports System.Collections.Generic
Imports System.Linq
Imports System.Runtime.InteropServices

Imports DrasaDex

Partial Public Class CProfile : Implements IWorld, IDisposable
    '---------------------------------------------------------------------------------------
    ' Module    : CProfile
    ' Purpose   : Represents the Profile for this system.
    '---------------------------------------------------------------------------------------

    <CLSCompliant(False)> _
    Public Function Get_SignalStatQuery(ByVal sStrategy As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal bDSS As Boolean) As dao.QueryDef
        '---------------------------------------------------------------------------------------
        ' Procedure : Get_SignalStatQuery
        ' DateTime  : 1/13/2009 13:15
        ' Purpose   : Gets the signal stat query
        '---------------------------------------------------------------------------------------
        Dim qdf As dao.QueryDef
        Dim iIndex As Integer
        Dim sQuery As String
        Dim bBase As Boolean
        Dim sName As String
        Dim sSQL As String
        Dim bSqlServer As Boolean
        Dim sNativeStack As String = String.Empty

        Try
            ' A non-empty strategy becomes a table suffix. For example, "ABC" with periodicity
            ' value 1 and compression 5 gives "_ABC_1_5", name "SignalStats_ABC_1_5" and table
            ' [FocusList_ABC_1_5]. An empty strategy leaves the table as plain [FocusList].
            If Len(sStrategy) > 0 Then
                sStrategy = "_" & sStrategy & "_" & nPeriodicity & "_" & nCompression
                sName = IIf(goGlobals.LabModeBegin, "LAB", "") & "SignalStats" & sStrategy
                If bDSS Then sStrategy = sStrategy & "-DSS"
                bBase = False
            Else
                sName = IIf(goGlobals.LabModeBegin, "LAB", "") & "SignalStats"
                bBase = True
            End If
            If bDSS Then sName = sName & "-DSS"
            ' Refresh makes the collection include QueryDefs saved since it was last read.
            ' Otherwise an existing query could be missed, and creating it again under the same
            ' name would fail.
            goGlobals.gdbProfile.QueryDefs.Refresh()
            ' The index scan avoids looking up a missing name directly. A found query is returned
            ' at once and, unlike in the other Get_ functions, is not added to mcolUpdateQueries.
            For iIndex = 0 To goGlobals.gdbProfile.QueryDefs.Count - 1
                If goGlobals.gdbProfile.QueryDefs(iIndex).Name = sName Then
                    qdf = goGlobals.gdbProfile.QueryDefs(sName)
                    Get_SignalStatQuery = qdf
                    Exit Function
                End If
            Next
            ' The text is built in three steps: UPDATE target, then the SET list, then the
            ' PARAMETERS clause prepended in front. This gives "PARAMETERS ...; UPDATE
            ' [FocusList_x] SET a = [parA], ...".
            sSQL = "UPDATE [FocusList" & sStrategy & "] SET "
            sSQL = sSQL & GetUpdateStatsSQL(nPeriodicity, nCompression, "", False, True, bBase, bDSS)
            sSQL = CreateDefaultParameters(bDSS) & sSQL
            ' GetMasterSignalCount_SQL writes "[FocusList]." and GetUpdateStatsSQL writes
            ' "FocusList.". Both forms are rewritten, case-insensitively, to the strategy table so
            ' the update reads its own columns. The UPDATE target has no dot and is left alone.
            sSQL = Replace(sSQL, "[FocusList].", "[FocusList" & sStrategy & "].", 1, -1, CompareMethod.Text)
            sSQL = Replace(sSQL, "FocusList.", "[FocusList" & sStrategy & "].", 1, -1, CompareMethod.Text)
            ' A trailing ", " means at least one SET assignment was produced. With none, the text
            ' ends in "SET ", no query is created and Nothing is returned.
            If Right(sSQL, 2) = ", " Then
                sSQL = Left(sSQL, Len(sSQL) - 2)
                ' The four key parameters are not declared in the PARAMETERS clause. Jet treats
                ' the undeclared bracketed names as parameters, and callers must set them before
                ' executing.
                sSQL = sSQL & " WHERE Symbol = [parSymbol] AND Country=[parCountry] AND ExchangeName=[parExchange] and Type=[parSymbolType]"

                qdf = goGlobals.gdbProfile.CreateQueryDef(sName, sSQL)
                Get_SignalStatQuery = qdf
            Else
                Get_SignalStatQuery = Nothing
            End If
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try

    End Function

    <CLSCompliant(False)> _
    Public Function Get_UpdateSetupQuery(ByVal sStrategy As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal bDSS As Boolean) As dao.QueryDef
        '---------------------------------------------------------------------------------------
        ' Procedure : Get_UpdateSetupQuery
        ' DateTime  : 12/7/2007 12:32
        ' Purpose   : Retrieves the update setup query for the given strategy
        '---------------------------------------------------------------------------------------
        Dim qdf As dao.QueryDef
        Dim iIndex As Integer
        Dim sQuery As String
        Dim sName As String
        Dim sNativeStack As String = String.Empty


        Try
            If Len(sStrategy) > 0 Then
                sStrategy = "_" & sStrategy & "_" & nPeriodicity & "_" & nCompression
                sName = IIf(goGlobals.LabModeBegin, "LAB", "") & "_UpdateSetup" & sStrategy
                If bDSS Then sStrategy = sStrategy & "-DSS"
            Else
                sName = IIf(goGlobals.LabModeBegin, "LAB", "") & "_UpdateSetup"
            End If
            If bDSS Then sName = sName & "-DSS"

            ' The cache is keyed by the full name, including any "LAB" prefix and "-DSS" suffix,
            ' so lab and DSS variants are held separately. The database is searched only on a
            ' cache miss.
            If (Not mcolUpdateQueries.TryGetValue(sName, qdf)) Then
                goGlobals.gdbProfile.QueryDefs.Refresh()
                ' The scan does not exit early, but query names in a DAO collection are unique, so
                ' at most one entry matches.
                For iIndex = 0 To goGlobals.gdbProfile.QueryDefs.Count - 1
                    If goGlobals.gdbProfile.QueryDefs(iIndex).Name = sName Then
                        qdf = goGlobals.gdbProfile.QueryDefs(iIndex)
                    End If
                Next
                ' qdf is still Nothing here when neither the cache nor the database held the name.
                ' Only then is a new query saved.
                If qdf Is Nothing Then
                    sQuery = "PARAMETERS [parSetup] TEXT; UPDATE [FocusList" & sStrategy & "] SET [Setup] = [parSetup]" & _
                                       " WHERE Symbol = [parSymbol] AND Country=[parCountry] AND ExchangeName=[parExchange] and Type=[parSymbolType]"
                    qdf = goGlobals.gdbProfile.CreateQueryDef(sName, sQuery)
                End If
                ' The name is added only after a TryGetValue miss, so Add does not meet an
                ' existing key in this sequence.
                mcolUpdateQueries.Add(sName, qdf)
            End If
            Get_UpdateSetupQuery = qdf
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try

    End Function

    ''' <summary>
    ''' Writes the DSS settings object through the profile's ini object. A filtered failure is
    ''' logged and not rethrown, so callers cannot tell whether the save succeeded.
    ''' </summary>
    Public Sub SaveDSSSettings()
        Dim sNativeStack As String = String.Empty
        Try
            moDSSSettings.SaveSettings(moIni)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try

    End Sub

    <CLSCompliant(False)> _
    Public Function Get_UpdateDynamicTrendQuery(ByVal sStrategy As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal bDSS As Boolean) As dao.QueryDef
        '---------------------------------------------------------------------------------------
        ' Procedure : Get_UpdateDynamicTrendQuery
        ' DateTime  : 12/7/2007 12:32
        ' Purpose   : Retrieves the update profit view query for the given strategy
        '---------------------------------------------------------------------------------------
        Dim qdf As dao.QueryDef
        Dim iIndex As Integer
        Dim sQuery As String
        Dim sName As String
        Dim sNativeStack As String = String.Empty

        Try
            If Len(sStrategy) > 0 Then
                sStrategy = "_" & sStrategy & "_" & nPeriodicity & "_" & nCompression
                sName = IIf(goGlobals.LabModeBegin, "LAB", "") & "_UpdateProfitView" & sStrategy
                If bDSS Then sStrategy = sStrategy & "-DSS"
            Else
                ' sStrategy is empty in this branch, so the name is just "_UpdateProfitView" with
                ' the optional LAB prefix and later "-DSS".
                sName = IIf(goGlobals.LabModeBegin, "LAB", "") & "_UpdateProfitView" & sStrategy
            End If
            If bDSS Then sName = sName & "-DSS"
            If (Not mcolUpdateQueries.TryGetValue(sName, qdf)) Then
                goGlobals.gdbProfile.QueryDefs.Refresh()
                For iIndex = 0 To goGlobals.gdbProfile.QueryDefs.Count - 1
                    If goGlobals.gdbProfile.QueryDefs(iIndex).Name = sName Then
                        qdf = goGlobals.gdbProfile.QueryDefs(iIndex)
                    End If
                Next
                If qdf Is Nothing Then
                    ' The query writes the ProfitView column from a single TEXT parameter, keyed
                    ' by the same four key parameters as the other update queries.
                    sQuery = "PARAMETERS [parProfitView] TEXT; UPDATE [FocusList" & sStrategy & "] SET [ProfitView] = [parProfitView]" & _
                                       " WHERE Symbol = [parSymbol] AND Country=[parCountry] AND ExchangeName=[parExchange] and Type=[parSymbolType]"
                    qdf = goGlobals.gdbProfile.CreateQueryDef(sName, sQuery)
                End If
                mcolUpdateQueries.Add(sName, qdf)
            End If
            Get_UpdateDynamicTrendQuery = qdf
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try

    End Function

    <CLSCompliant(False)> _
    Public Function Get_UpdateDSSStatsQuery(ByVal sStrategy As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As dao.QueryDef
        '---------------------------------------------------------------------------------------
        ' Procedure : Get_UpdateDSSStatsQuery
        ' DateTime  : 12/7/2007 12:32
        ' Purpose   : Retrieves the update DSS stats query for the given strategy
        '---------------------------------------------------------------------------------------
        Dim qdf As dao.QueryDef
        Dim iIndex As Integer
        Dim sQuery As String
        Dim sName As String
        Dim sNativeStack As String = String.Empty

        Try
            ' This function has no DSS flag. The name always carries "-DSSStats", but the table
            ' suffix never gets "-DSS". For example, "ABC",1,5 gives query "-DSSStats_ABC_1_5" on
            ' [FocusList_ABC_1_5], and an empty strategy gives "-DSSStats" on [FocusList].
            If Len(sStrategy) > 0 Then
                sStrategy = "_" & sStrategy & "_" & nPeriodicity & "_" & nCompression
            End If
            sName = IIf(goGlobals.LabModeBegin, "LAB", "") & "-DSSStats" & sStrategy

            If mcolUpdateQueries.TryGetValue(sName, qdf) = False Then
                goGlobals.gdbProfile.QueryDefs.Refresh()
                For iIndex = 0 To goGlobals.gdbProfile.QueryDefs.Count - 1
                    If goGlobals.gdbProfile.QueryDefs(iIndex).Name = sName Then
                        qdf = goGlobals.gdbProfile.QueryDefs(iIndex)
                    End If
                Next
                If qdf Is Nothing Then
                    sQuery = "PARAMETERS [parDSSRank] LONG; UPDATE [FocusList" & sStrategy & "] SET [DSSRank] = [parDSSRank]" & _
                                       " WHERE Symbol = [parSymbol] AND Country=[parCountry] AND ExchangeName=[parExchange] and Type=[parSymbolType]"
                    qdf = goGlobals.gdbProfile.CreateQueryDef(sName, sQuery)
                End If
                mcolUpdateQueries.Add(sName, qdf)
            End If

            Get_UpdateDSSStatsQuery = qdf
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try

    End Function

    ''' <summary>
    ''' Produces one assignment per indicator column. For example, column RSI with prefix "T." gives
    ''' "FocusList.RSI = T.[RSI], ". The trailing ", " is left for the caller to trim.
    ''' </summary>
    Public Function GetUpdateIndicatorsSQL(ByVal sPrefixTable As String) As String
        '---------------------------------------------------------------------------------------
        ' Procedure : GetUpdateIndicatorsSQL
        ' DateTime  : 6/2/2011 13:23
        ' Purpose   : Creates SQL text for indicator updates
        '---------------------------------------------------------------------------------------
        Dim iIndex As Integer
        Dim iCount As Integer
        Dim asUDIArray() As String
        Dim asTitles() As String
        Dim sSQL As String
        Dim sNativeStack As String = String.Empty

        Try

            ' GetIndicatorColumns fills both arrays and returns how many entries are valid. Zero
            ' columns yields an empty string rather than Nothing.
            iCount = goProfile.GetIndicatorColumns(asUDIArray, asTitles)
            If iCount = 0 Then
                GetUpdateIndicatorsSQL = ""
                Exit Function
            End If
            For iIndex = 0 To iCount - 1
                sSQL = sSQL & "FocusList." & asUDIArray(iIndex) & " = " & sPrefixTable & "[" & asUDIArray(iIndex) & "], "
            Next
            GetUpdateIndicatorsSQL = sSQL
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try

    End Function

    ''' <summary>
    ''' Scans every field of the base FocusList table and emits an assignment for each column whose
    ''' element name is SETUP. When nothing matches, sQuery was never assigned and the function
    ''' returns Nothing, which &amp; concatenation treats as empty.
    ''' </summary>
    Public Function GetUpdateSetupSQL(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal sPrefixTable As String, ByVal bPCFields As Boolean, ByVal bQueryParameter As Boolean) As String
        '---------------------------------------------------------------------------------------
        ' Procedure : GetUpdateSetupSQL
        ' DateTime  : 11/18/2007 15:08
        ' Purpose   : Gets the update setup from value sql string.
        '---------------------------------------------------------------------------------------
        Dim nPeriodHere As enuPeriodicity
        Dim nComp As Short
        Dim sAttr As String
        Dim iIndex As Integer
        Dim sColumnHere As String

        Dim sElementName As String
        Dim sQuery As String
        Dim sUDIList As String
        Dim arsUDIs() As String
        Dim asUDITitles() As String
        Dim lUDICount As Integer
        Dim sSetupList As String
        Dim sNativeStack As String = String.Empty

        Try

            sSetupList = "|SETUP|"
            For iIndex = 0 To goGlobals.gdbProfile.TableDefs("FocusList").Fields.Count - 1

                sColumnHere = goGlobals.gdbProfile.TableDefs("FocusList").Fields(iIndex).Name
                ' DeductPrefix fills nPeriodHere, nComp and sElementName from the column name. A
                ' column it leaves unchanged is one that carries no period prefix.
                CPeriod.DeductPrefix(sColumnHere, nPeriodHere, nComp, sElementName)
                ' And binds tighter than Or. The test is therefore (prefixed and matching both
                ' periodicity and compression) or (unprefixed), so prefixed columns of other
                ' periods are skipped.
                If sElementName <> sColumnHere And nPeriodHere = nPeriodicity And nComp = nCompression Or sElementName = sColumnHere Then
                    ' Wrapping the upper-cased name in pipes makes this a whole-token,
                    ' case-insensitive match. For example, "SETUPX" does not match "|SETUP|".
                    If InStr(sSetupList, "|" & UCase(sElementName) & "|") > 0 Then
                        ' The right-hand side names a parameter or source column. With prefix "",
                        ' bQueryParameter True and bPCFields False, column C with element E gives
                        ' "FocusList.C = [parE], ". With bPCFields True, the full column name C is
                        ' used instead of E.
                        sQuery = sQuery & "FocusList." & sColumnHere & " = " & sPrefixTable & "[" & IIf(bQueryParameter, "par", "") & IIf(bPCFields, sColumnHere, sElementName) & "], "
                    End If
                End If

            Next

            Return sQuery
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try
    End Function

    Public Function GetUpdateStatsSQL(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, _
                                      ByVal sPrefixTable As String, ByVal bPCFields As Boolean, ByVal bQueryParameter As Boolean, _
                                      ByVal bSignalPercent As Boolean, ByVal bDSS As Boolean) As String
        '---------------------------------------------------------------------------------------
        ' Procedure : GetUpdateStatsSQL
        ' DateTime  : 2/22/2008 08:06
        '---------------------------------------------------------------------------------------
        Dim nPeriodHere As enuPeriodicity
        Dim nComp As Short
        Dim sAttr As String
        Dim iIndex As Integer
        Dim sColumnHere As String

        Dim sElementName As String
        Dim sQuery As String
        Dim sStatistics As String
        Dim rs As dao.Recordset
        Dim rsSig As dao.Recordset
        Dim sSignalField As String
        Dim rsSignals As dao.Recordset
        Dim sField As String
        Dim dbProfile As dao.Database
        Dim sNativeStack As String = String.Empty


        Try
            ' set up the stats list:
            sStatistics = "|SIG|ADV|BARS|SIGTYPE|ADVISORCUTOFF|STRATEGY|" & _
                "BTHR|BTAPR|BTPROFPCT|" & _
                "BTNL|BTNS|BTNT|BTPL|BTPS|BTPT|BTZS|BTTDAYS|" & _
                "FTHR|FTAPR|FTPROFPCT|" & _
                "FTNL|FTNS|FTNT|FTPL|FTPS|FTPT|FTZS|FTTDAYS|" & _
                "ATR|BPY|"
            ' The token list must stay in step with CreateDefaultParameters for the same DSS flag.
            ' With bQueryParameter True, each emitted [parX] then has a declared type. Non-DSS
            ' adds the pattern fields, and DSS adds only DSSRANK.
            If Not bDSS Then
                sStatistics = sStatistics & "GSIG|GSIGCOUNT|FULCRUM|PAT|PNAME|STR|PD|"

                sStatistics = sStatistics & "PBARS|"
            Else
                sStatistics = sStatistics & "DSSRANK|"
            End If
            For iIndex = 0 To goGlobals.gdbProfile.TableDefs("FocusList").Fields.Count - 1

                sColumnHere = goGlobals.gdbProfile.TableDefs("FocusList").Fields(iIndex).Name
                CPeriod.DeductPrefix(sColumnHere, nPeriodHere, nComp, sElementName)
                ' Same period filter as in GetUpdateSetupSQL: columns prefixed for another
                ' periodicity or compression are skipped, and unprefixed columns are always
                ' considered.
                If sElementName <> sColumnHere And nPeriodHere = nPeriodicity And nComp = nCompression Or sElementName = sColumnHere Then
                    If InStr(sStatistics, "|" & UCase(sElementName) & "|") > 0 Then
                        sQuery = sQuery & "FocusList." & sColumnHere & " = " & sPrefixTable & "[" & IIf(bQueryParameter, "par", "") & IIf(bPCFields, sColumnHere, sElementName) & "], "
                    End If
                    ' SigRunDate is matched on the whole column name rather than the element name.
                    ' It always maps to a fixed SigRunDate source, declared as a DATETIME
                    ' parameter.
                    If UCase(sColumnHere) = "SIGRUNDATE" Then
                        sQuery = sQuery & "FocusList.SigRunDate = " & sPrefixTable & "[" & IIf(bQueryParameter, "par", "") & "SigRunDate], "
                    End If
                    ' Only when bSignalPercent is set does a column named SignalPercentage get a
                    ' computed assignment instead of a copied value. The signal column list is
                    ' read fresh for each such column.
                    If bSignalPercent And UCase(sElementName) = "SIGNALPERCENTAGE" Then
                        dbProfile = goDBEngine().OpenDatabase(goProfile.ConfigurationDatabase(), True)
                        With dbProfile
                            ' SymbolType is joined into column names. For example, a value "X"
                            ' selects class 'S' rows whose XFL or XFLEasy count is above zero.
                            rsSignals = .OpenRecordset("SELECT * FROM columns WHERE (" & SymbolType & "FL > 0 OR " & SymbolType & "FLEasy > 0) and Class = 'S' ", dao.RecordsetTypeEnum.dbOpenDynaset)
                        End With

                        ' The fragment gets ", " appended so the result keeps the trailing-comma
                        ' form that Get_SignalStatQuery checks and trims. The recordset and
                        ' database are closed right after use.
                        sQuery = sQuery & GetMasterSignalCount_SQL(nPeriodicity, nCompression, sPrefixTable, rsSignals, bQueryParameter) & ", "
                        rsSignals.Close()
                        dbProfile.Close()
                    End If
                End If

            Next

            Return sQuery
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try
    End Function

    ''' <summary>
    ''' For each period in goVote, runs an UPDATE with no WHERE clause that recomputes
    ''' SignalPercentage on every FocusList row. Signal values are read from FocusList.[Sig] because
    ''' bQueryParameter is False.
    ''' </summary>
    Private Sub SetMasterSignalCount(ByVal rsSignals As dao.Recordset)
        Dim oPeriod As CPeriod
        Dim sSQL As String
        Dim sField As String
        Dim iIndex As Integer
        Dim dTable As dao.TableDef

        dTable = goGlobals.gdbProfile.TableDefs("focuslist")

        ' rsSignals must hold at least one record, since MoveFirst on an empty DAO recordset
        ' raises an error. GetMasterSignalCount_SQL repositions it again for each period.
        rsSignals.MoveFirst()

        For iIndex = 0 To goVote.NumPeriods - 1
            oPeriod = goVote(iIndex)
            sField = "SignalPercentage"
            ' The same table and field are checked each time, so either every period runs an
            ' update or none does.
            If DAOFieldExists(dTable, _
                                            sField) Then
                sSQL = "UPDATE FocusList SET "

                sSQL = sSQL & GetMasterSignalCount_SQL(oPeriod.Periodicity, oPeriod.Compression, "FocusList.", rsSignals, False)

                goGlobals.gdbProfile.Execute(sSQL)

            End If
        Next

    End Sub

    ''' <summary>
    ''' Builds "[FocusList].SignalPercentage=Fix(100.0*(own + matches)/(1+N))", where N is the
    ''' number of signal columns. The main signal counts once if it is in either value group, and
    ''' each column counts once if it falls in the same group as the main signal.
    ''' </summary>
    <CLSCompliant(False)> _
    Public Function GetMasterSignalCount_SQL(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal sPrefixTable As String, _
            ByVal rsSignals As dao.Recordset, ByVal bQueryParameter As Boolean) As String
        '---------------------------------------------------------------------------------------
        ' Procedure : GetMasterSignalCount_SQL
        ' DateTime  : 5/29/2009 11:17
        ' Purpose   : Compiles SQL used to update the signal percentage value.
        '---------------------------------------------------------------------------------------
        Dim sSignalField As String
        Dim sField As String
        Dim sSQL As String
        Dim sNativeStack As String = String.Empty

        Try
            ' With bQueryParameter True the main signal comes from the parSIG parameter; otherwise
            ' it comes from the prefixed Sig column.
            sSignalField = IIf(bQueryParameter, "parSIG", sPrefixTable & "[Sig]")

            sSQL = "[FocusList].SignalPercentage=Fix(100.0*(IIf(" & sSignalField & " IN (-1, -2, -3, -4, -5, -6, -8, -9), 1, 0) + "

            If rsSignals.RecordCount > 0 Then
                rsSignals.MoveFirst()
                Do While Not rsSignals.EOF
                    sField = Trim(rsSignals.Fields("field").Value)
                    ' The groups are {-1,-3,-5,-8} and {-2,-4,-6,-9}. A column scores 1 only when
                    ' it and the main signal sit in the same group; other values, including -7 and
                    ' zero, score 0.
                    sSQL = sSQL & "IIF(( (FocusList.[" & sField & "] IN (-1, -3, -5, -8)) AND (" & sSignalField & " IN (-1, -3, -5, -8)) ) OR " & _
                        " ( (FocusList.[" & sField & "] IN (-2, -4, -6, -9)) AND (" & sSignalField & " IN (-2, -4, -6, -9)) ), 1, 0) + "
                    rsSignals.MoveNext()
                Loop
            End If
            ' drop the trailing "+ "
            sSQL = Left(sSQL, Len(sSQL) - 2) & ")/(1+" & rsSignals.RecordCount & "))"
            GetMasterSignalCount_SQL = sSQL
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try

    End Function

    ''' <summary>
    ''' Declares a typed parameter for every token GetUpdateStatsSQL can emit with the "par" prefix,
    ''' plus SIGRUNDATE. Each branch ends the list with ";" so the UPDATE statement can follow
    ''' directly.
    ''' </summary>
    Private Function CreateDefaultParameters(ByVal bDSS As Boolean) As String
        '---------------------------------------------------------------------------------------
        ' Procedure : CreateDefaultParameters
        ' DateTime  : 12/7/2007 14:07
        ' Purpose   : Creates a default parameter section for update queries.
        '---------------------------------------------------------------------------------------
        Dim sPrefix As String
        Dim sParameters As String

        sPrefix = "[par"

        sParameters = "PARAMETERS "
        sParameters = sParameters & sPrefix & "SIG] LONG, "
        sParameters = sParameters & sPrefix & "ADV] LONG, "
        sParameters = sParameters & sPrefix & "BARS] LONG, "
        sParameters = sParameters & sPrefix & "ATR] FLOAT, "
        sParameters = sParameters & sPrefix & "BPY] LONG, "
        sParameters = sParameters & sPrefix & "SIGTYPE] LONG, "
        sParameters = sParameters & sPrefix & "ADVISORCUTOFF] LONG, "
        sParameters = sParameters & sPrefix & "STRATEGY] TEXT, "
        sParameters = sParameters & sPrefix & "SIGRUNDATE] DATETIME, "
        sParameters = sParameters & sPrefix & "BTHR] LONG, "
        sParameters = sParameters & sPrefix & "BTAPR] LONG, "
        sParameters = sParameters & sPrefix & "BTPROFPCT] LONG, "
        sParameters = sParameters & sPrefix & "BTTDAYS] LONG, "
        sParameters = sParameters & sPrefix & "BTNL] LONG, "
        sParameters = sParameters & sPrefix & "BTNS] LONG, "
        sParameters = sParameters & sPrefix & "BTNT] LONG, "
        sParameters = sParameters & sPrefix & "BTPL] LONG, "
        sParameters = sParameters & sPrefix & "BTPS] LONG, "
        sParameters = sParameters & sPrefix & "BTPT] LONG, "
        sParameters = sParameters & sPrefix & "BTZS] LONG, "
        sParameters = sParameters & sPrefix & "FTHR] LONG, "
        sParameters = sParameters & sPrefix & "FTAPR] LONG, "
        sParameters = sParameters & sPrefix & "FTPROFPCT] LONG, "
        sParameters = sParameters & sPrefix & "FTTDAYS] LONG, "
        sParameters = sParameters & sPrefix & "FTNL] LONG, "
        sParameters = sParameters & sPrefix & "FTNS] LONG, "
        sParameters = sParameters & sPrefix & "FTNT] LONG, "
        sParameters = sParameters & sPrefix & "FTPL] LONG, "
        sParameters = sParameters & sPrefix & "FTPS] LONG, "
        sParameters = sParameters & sPrefix & "FTPT] LONG, "
        sParameters = sParameters & sPrefix & "FTZS] LONG, "
        If Not bDSS Then
            sParameters = sParameters & sPrefix & "PAT] TEXT, "
            sParameters = sParameters & sPrefix & "PNAME] TEXT, "
            sParameters = sParameters & sPrefix & "PD] LONG, "
            sParameters = sParameters & sPrefix & "STR] LONG, "
            sParameters = sParameters & sPrefix & "PBARS] LONG, "
            sParameters = sParameters & sPrefix & "GSIG] LONG, "
            sParameters = sParameters & sPrefix & "GSIGCOUNT] FLOAT, "
            sParameters = sParameters & sPrefix & "FULCRUM] LONG; "
        Else
            sParameters = sParameters & sPrefix & "DSSRANK] LONG; "
        End If

        Return sParameters

    End Function

End Class
