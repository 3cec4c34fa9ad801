' Moves data between the caller and one Jet/Access database at msPath, where every table name is
' the msName prefix plus a suffix constant. SaveDataToTable appends rows to the data table with
' one INSERT per record, numbering them after the rows already counted by GetDataSetSize.
' GetDataTables reads the long and short rules, info and grid tables into caller-held DataTables.
' CopyKBs does the reverse, recreating each table through its Create method before writing the
' supplied rows into it. Each method builds its own connection from the same connection string.
Imports OTUtility2016
Imports OTUtility2016.CADOConnection
Imports OTUtility2016.modDBUtils
Imports DrasaDex.modOTError
Imports System.IO

Partial Public Class CGeneticAlgorithm

    ''' <summary>
    ''' Arrays are indexed (field, record). The record dimension of asInfo, both constraint arrays
    ''' and the filter and signal arrays must reach at least UBound(afData, 2), or the loop stops
    ''' partway on an out-of-range index.
    ''' </summary>
    Public Sub SaveDataToTable(ByVal afData(,) As Single, ByVal abLongFilter() As Boolean, ByVal abShortFilter() As Boolean, ByVal asInfo(,) As String, ByVal afConstraintsLong(,) As Single, ByVal afConstraintsShort(,) As Single, ByVal anSignalType() As Integer)
        '===================================================
        'Save the specified data to the _Data table
        '===================================================
        Dim oConn As CADOConnection = Nothing
        Dim nRec As Integer
        Dim nCol As Integer
        Dim nMaxCol As Integer
        Dim nMaxRec As Integer
        Dim sSQL As String
        Dim sTableName As String
        Dim sCriteria As String

        Dim sError As String = ""
        Try

            'NOTE: We offset the rec# by our current dataset size
            Dim nDataSetSize As Integer = GetDataSetSize(enuRunFor.enuBoth, Date.MinValue, Date.MinValue, True)

            'Set up the SQL
            sTableName = msName & DATA_TABLE
            sSQL = "SELECT * FROM [" & sTableName & "]"
            oConn = New CADOConnection("Provider=""Microsoft.Jet.OLEDB.4.0"";" & _
                                       "Jet OLEDB:Engine Type=5;" & _
                                       "Jet OLEDB:Compact Without Replica Repair=False;" & _
                                       "Jet OLEDB:Create System Database=False;" & _
                                       "Jet OLEDB:Database Locking Mode=1;" & _
                                       "Jet OLEDB:Don't Copy Locale on Compact=False;" & _
                                       "Jet OLEDB:Encrypt Database=False;" & _
                                       "Jet OLEDB:Global Bulk Transactions=1;" & _
                                       "Jet OLEDB:Global Partial Bulk Ops=2;" & _
                                       "Jet OLEDB:Registry Path=;" & _
                                       "Jet OLEDB:SFP=False;" & _
                                       "Jet OLEDB:System database=;" & _
                                       "Extended Properties=;" & _
                                       "Mode=Share Deny None;" & _
                                       "Persist Security Info=False;" & _
                                       "Data Source=" & msPath)
            ' The connection is opened once here and reused for every INSERT below.
            oConn.Open()
            '---------------------------------

            'Copy in the data
            sSQL = "INSERT INTO [" & sTableName & "]"
            ' The record count comes from the second dimension of afData and the gene count from
            ' the first. For afData dimensioned (3, 9), nMaxRec is 9 and nMaxCol is 3, so ten rows
            ' are written, each with Gene1 to Gene3.
            nMaxRec = UBound(afData, 2)
            nMaxCol = UBound(afData, 1)
            ' This fixed column order must match the order in which values are appended to
            ' sCriteria. asInfo fields 0 to 3 fill Symbol, Date and the two target dates. Fields 0
            ' to 6 of afConstraintsLong and afConstraintsShort fill BarsInTrade through VBATarget
            ' for each side. SignalType and the two filters come last.
            sSQL &= " ([Rec], [Symbol], [Date], [TargetDateLong], [TargetDateShort], [BarsInTradeLong], [ProfitLong], [APRLong], [SNRLong], [ExcursionLong], [WildersRiskLong], [VBATargetLong], [BarsInTradeShort], [ProfitShort], [APRShort], [SNRShort], [ExcursionShort], [WildersRiskShort], [VBATargetShort], [SignalType], [FilterLong], [FilterShort]"
            'Specific config
            For nCol = 1 To nMaxCol
                ' Gene columns start at 1, so index 0 of afData's first dimension is never
                ' written. The table must already have a GeneN column for every N up to nMaxCol.
                sSQL &= ", [Gene" & nCol & "]"
            Next
            ' The column list and the VALUES prefix are built once and reused, so each record
            ' appends only its own values and the closing parenthesis. Rec is numbered after the
            ' existing rows: with a dataset size of 500, records 0, 1 and 2 get Rec 501, 502 and
            ' 503. The Boolean filters are concatenated as their True or False text.
            sSQL = sSQL & ") VALUES ("


            'Specific config
            For nRec = 0 To nMaxRec

                'Set up for add
                sCriteria = NumericToUS(nDataSetSize + nRec + 1) & _
                            ", '" & SQLFixup(asInfo(0, nRec)) & "'" & _
                            ", '" & SQLFixup(asInfo(1, nRec)) & "'" & _
                            ", '" & SQLFixup((asInfo(2, nRec))) & "'" & _
                            ", '" & SQLFixup((asInfo(3, nRec))) & "'" & _
                            ", " & NumericToUS((afConstraintsLong(0, nRec))) & _
                            ", " & NumericToUS((afConstraintsLong(1, nRec))) & _
                            ", " & NumericToUS((afConstraintsLong(2, nRec))) & _
                            ", " & NumericToUS((afConstraintsLong(3, nRec))) & _
                            ", " & NumericToUS((afConstraintsLong(4, nRec))) & _
                            ", " & NumericToUS((afConstraintsLong(5, nRec))) & _
                            ", " & NumericToUS((afConstraintsLong(6, nRec))) & _
                            ", " & NumericToUS((afConstraintsShort(0, nRec))) & _
                            ", " & NumericToUS((afConstraintsShort(1, nRec))) & _
                            ", " & NumericToUS((afConstraintsShort(2, nRec))) & _
                            ", " & NumericToUS((afConstraintsShort(3, nRec))) & _
                            ", " & NumericToUS((afConstraintsShort(4, nRec))) & _
                            ", " & NumericToUS((afConstraintsShort(5, nRec))) & _
                            ", " & NumericToUS((afConstraintsShort(6, nRec))) & _
                            ", " & NumericToUS((anSignalType(nRec))) & _
                            ", " & abLongFilter(nRec) & _
                            ", " & abShortFilter(nRec)


                'Add genes
                For nCol = 1 To nMaxCol
                    ' Gene values are appended in the same 1 to nMaxCol order as the Gene columns
                    ' named above, so each value lands in its matching column.
                    sCriteria &= ", " & NumericToUS((afData(nCol, nRec)))
                Next

                'Finish up
                sCriteria &= ")"

                'Execute it
                oConn.ExecuteNonQuery(sSQL & sCriteria)

            Next nRec

            oConn.Close()
            oConn.Dispose()
            ' Clearing the reference after disposal keeps the Finally block from disposing the
            ' connection a second time.
            oConn = Nothing

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
            ' When FilterNativeException accepts the exception, it is logged and rethrown, so the
            ' caller learns that the save stopped partway.
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
            ' Rows inserted before the failure stay in the table, because each INSERT runs on its
            ' own.
            Throw
        Finally
            ' The connection is still live here only when an error skipped the normal close above.
            If oConn IsNot Nothing Then oConn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Each ByRef table is replaced only when its source is present. Rules tables are replaced when
    ''' CheckKBs reports that side's KB as set up, and info and grid tables when the table exists in
    ''' the database. Otherwise the caller's table is returned unchanged.
    ''' </summary>
    Public Sub GetDataTables(ByRef dtRulesL As DataTable, ByRef dtRulesS As DataTable, ByRef dtInfoL As DataTable, ByRef dtInfoS As DataTable, ByRef dtGridL As DataTable, ByRef dtGridS As DataTable)
        '===================================================
        'Creates / populates our KB tables
        '===================================================
        Dim oConn As CADOConnection = Nothing
        Dim bLongKBSetup As Boolean
        Dim bShortKBSetup As Boolean
        Dim sSQL As String

        Dim sError As String = ""
        Try

            oConn = New CADOConnection("Provider=""Microsoft.Jet.OLEDB.4.0"";" & _
                                       "Jet OLEDB:Engine Type=5;" & _
                                       "Jet OLEDB:Compact Without Replica Repair=False;" & _
                                       "Jet OLEDB:Create System Database=False;" & _
                                       "Jet OLEDB:Database Locking Mode=1;" & _
                                       "Jet OLEDB:Don't Copy Locale on Compact=False;" & _
                                       "Jet OLEDB:Encrypt Database=False;" & _
                                       "Jet OLEDB:Global Bulk Transactions=1;" & _
                                       "Jet OLEDB:Global Partial Bulk Ops=2;" & _
                                       "Jet OLEDB:Registry Path=;" & _
                                       "Jet OLEDB:SFP=False;" & _
                                       "Jet OLEDB:System database=;" & _
                                       "Extended Properties=;" & _
                                       "Mode=Share Deny None;" & _
                                       "Persist Security Info=False;" & _
                                       "Data Source=" & msPath)


            ' CheckKBs fills both flags before the connection opens, and they decide whether the
            ' rules queries run at all.
            Call CheckKBs(bLongKBSetup, bShortKBSetup, False)
            oConn.Open()

            'Get our rules tables first
            If bLongKBSetup Then
                ' The previous table is disposed before its reference is overwritten, so the
                ' caller must not go on using other references to it.
                If dtRulesL IsNot Nothing Then dtRulesL.Dispose()
                sSQL = "SELECT * FROM [" & msName & LONG_RULES_TABLE & "] ORDER BY ID ASC"
                dtRulesL = oConn.GetDataTable(sSQL, msName & LONG_RULES_TABLE)
            End If

            If bShortKBSetup Then
                If dtRulesS IsNot Nothing Then dtRulesS.Dispose()
                sSQL = "SELECT * FROM [" & SQLFixup(msName) & SHORT_RULES_TABLE & "] ORDER BY ID ASC"
                dtRulesS = oConn.GetDataTable(sSQL, msName & SHORT_RULES_TABLE)
            End If

            'Get our info & Grid tables?
            If oConn.TableExists(msName & LONG_INFO_TABLE) Then
                If dtInfoL IsNot Nothing Then dtInfoL.Dispose()
                ' Info rows come back ordered by Iteration, while rules and grid rows come back
                ' ordered by ID.
                sSQL = "SELECT * FROM [" & msName & LONG_INFO_TABLE & "] ORDER BY Iteration ASC"
                dtInfoL = oConn.GetDataTable(sSQL, msName & LONG_INFO_TABLE)
            End If

            If oConn.TableExists(msName & SHORT_INFO_TABLE) Then
                If dtInfoS IsNot Nothing Then dtInfoS.Dispose()
                sSQL = "SELECT * FROM [" & msName & SHORT_INFO_TABLE & "] ORDER BY Iteration ASC"
                dtInfoS = oConn.GetDataTable(sSQL, msName & SHORT_INFO_TABLE)
            End If

            If oConn.TableExists(msName & LONG_GRID_TABLE) Then
                If dtGridL IsNot Nothing Then dtGridL.Dispose()
                sSQL = "SELECT * FROM [" & msName & LONG_GRID_TABLE & "] ORDER BY ID ASC"
                dtGridL = oConn.GetDataTable(sSQL, msName & LONG_GRID_TABLE)
            End If

            If oConn.TableExists(msName & SHORT_GRID_TABLE) Then
                If dtGridS IsNot Nothing Then dtGridS.Dispose()
                sSQL = "SELECT * FROM [" & msName & SHORT_GRID_TABLE & "] ORDER BY ID ASC"
                dtGridS = oConn.GetDataTable(sSQL, msName & SHORT_GRID_TABLE)
            End If


            'Close up
            oConn.Close()
            oConn.Dispose()
            ' Clearing the reference keeps the Finally block from disposing the connection again
            ' on the normal path.
            oConn = Nothing

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
            ' Errors here are logged but not rethrown. The caller gets back whichever tables were
            ' replaced before the failure, and the rest keep their old contents.
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
        Finally
            ' The connection is still live here only when an error skipped the close above.
            If oConn IsNot Nothing Then oConn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Each non-null table replaces the matching database table, while Nothing leaves that database
    ''' table as it is. The gene counts are used only when recreating the rules tables.
    ''' </summary>
    Public Sub CopyKBs(ByVal dtRulesL As DataTable, ByVal dtRulesS As DataTable, ByVal dtInfoL As DataTable, ByVal dtInfoS As DataTable, ByVal dtGridL As DataTable, ByVal dtGridS As DataTable, ByVal nGenesLong As Integer, ByVal nGenesShort As Integer)
        '======================================================================================
        'Copies the specified datatables into our KB.  Call this when loading the info only
        '======================================================================================
        Dim oConn As CADOConnection
        Dim sSQL As String
        Dim dtTemp As DataTable = Nothing

        Dim sError As String = ""
        Try

            oConn = New CADOConnection("Provider=""Microsoft.Jet.OLEDB.4.0"";" & _
                                       "Jet OLEDB:Engine Type=5;" & _
                                       "Jet OLEDB:Compact Without Replica Repair=False;" & _
                                       "Jet OLEDB:Create System Database=False;" & _
                                       "Jet OLEDB:Database Locking Mode=1;" & _
                                       "Jet OLEDB:Don't Copy Locale on Compact=False;" & _
                                       "Jet OLEDB:Encrypt Database=False;" & _
                                       "Jet OLEDB:Global Bulk Transactions=1;" & _
                                       "Jet OLEDB:Global Partial Bulk Ops=2;" & _
                                       "Jet OLEDB:Registry Path=;" & _
                                       "Jet OLEDB:SFP=False;" & _
                                       "Jet OLEDB:System database=;" & _
                                       "Extended Properties=;" & _
                                       "Mode=Share Deny None;" & _
                                       "Persist Security Info=False;" & _
                                       "Data Source=" & msPath)

            'Rules
            If dtRulesL IsNot Nothing Then

                'Cycle, & clear this out
                Call CreateRulesTable(True, nGenesLong)
                sSQL = "SELECT * FROM [" & msName & LONG_RULES_TABLE & "] ORDER BY ID ASC"
                ' The DataTable returned by CopyAdd, not dtRulesL itself, is passed to Update,
                ' after CreateRulesTable has rebuilt the table for nGenesLong genes.
                dtTemp = CopyAdd(dtRulesL)
                oConn.Update(dtTemp, sSQL)
            End If
            If dtRulesS IsNot Nothing Then

                'Cycle, & clear this out
                Call CreateRulesTable(False, nGenesShort)
                sSQL = "SELECT * FROM [" & msName & SHORT_RULES_TABLE & "] ORDER BY ID ASC"
                ' The short side works the same way, with the table rebuilt for nGenesShort genes
                ' before the rows are written.
                dtTemp = CopyAdd(dtRulesS)
                oConn.Update(dtTemp, sSQL)
            End If

            'Info
            If dtInfoL IsNot Nothing Then

                'Cycle, & clear this out
                Call CreateInfoTable(True)
                ' Info tables follow the same create-then-update pattern as the rules tables,
                ' without a gene count. The select is ordered by Iteration to match how
                ' GetDataTables reads them.
                sSQL = "SELECT * FROM [" & msName & LONG_INFO_TABLE & "] ORDER BY Iteration ASC"
                dtTemp = CopyAdd(dtInfoL)
                oConn.Update(dtTemp, sSQL)
            End If
            If dtInfoS IsNot Nothing Then

                'Cycle, & clear this out
                Call CreateInfoTable(False)
                sSQL = "SELECT * FROM [" & msName & SHORT_INFO_TABLE & "] ORDER BY Iteration ASC"
                dtTemp = CopyAdd(dtInfoS)
                oConn.Update(dtTemp, sSQL)
            End If

            'Grid
            If dtGridL IsNot Nothing Then

                'Cycle, & clear this out
                Call CreateGridTable(True)
                ' Grid tables are rebuilt and written the same way, keyed and ordered by ID.
                sSQL = "SELECT * FROM [" & msName & LONG_GRID_TABLE & "] ORDER BY ID ASC"
                dtTemp = CopyAdd(dtGridL)
                oConn.Update(dtTemp, sSQL)
            End If
            If dtGridS IsNot Nothing Then

                'Cycle, & clear this out
                Call CreateGridTable(False)
                sSQL = "SELECT * FROM [" & msName & SHORT_GRID_TABLE & "] ORDER BY ID ASC"
                dtTemp = CopyAdd(dtGridS)
                oConn.Update(dtTemp, sSQL)
            End If


            'Close up
            If dtTemp IsNot Nothing Then
                ' dtTemp is disposed here, after all the updates have run.
                dtTemp.Dispose()
                dtTemp = Nothing
            End If
            ' On the error path, the Catch logs and rethrows without reaching this line.
            oConn.Dispose()

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
            ' Rethrowing tells the caller that the copy may be incomplete. Tables handled before
            ' the failure keep their new contents, and a table whose Create call ran but whose
            ' Update failed is left rebuilt but unfilled.
            Throw
        End Try
    End Sub

End Class
