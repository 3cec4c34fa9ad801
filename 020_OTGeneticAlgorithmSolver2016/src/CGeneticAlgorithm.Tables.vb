' Creates, checks and drops the Jet tables that hold one training set's samples and, separately
' for the long and short sides, its grid, rules and per-iteration info, and reads back the dates a
' dynamic run trained on. Each public routine builds its own connection on msPath, does one job
' and closes it. The private overloads take a connection that is already open, so the Create
' routines can drop the old table and build the new one on that same connection. Most table names
' join SQLFixup(msName) with a side-specific suffix constant. When mbDynamic is set, the grid,
' rules and info tables gain a Date column and lose their primary key.
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary

Imports dao

Imports DrasaDex
Imports OTReportingEngine2016
Imports OTUtility2016
Imports System.Collections.Generic


Partial Public Class CGeneticAlgorithm
    Implements ISerializable


#Region " Public Constants "
#End Region

#Region " Private Members "
#End Region

#Region " Public Interface "

    ''' <summary>
    ''' Returns the list of all the dates used for training
    ''' for the passed in 'sUniqueID'
    ''' </summary>
    ''' <param name="sUniqueID">Unique ID for the training set</param>
    ''' <param name="adDates">Returns the set of dates</param>
    Public Function GetTrainedDates(ByVal sUniqueID As String, ByRef adDates() As DateTime) As Boolean

        ' sCallStack is passed to FilterNativeException in the Catch filter and logged as the
        ' native stack text, so it is declared outside the Try.
        Dim sCallStack As String = String.Empty
        Try

            Dim adLongDates() As Date = Nothing
            Dim adShortDates() As Date = Nothing
            ' A side is read only when its grid table exists. With neither table present there is
            ' nothing to report, and the function returns False without touching adDates.
            Dim bLongs As Boolean = CheckGridTable(True)
            Dim bShorts As Boolean = CheckGridTable(False)
            If ((Not bLongs) And (Not bShorts)) Then Return False

            ' GetRuleArrays leaves the array as Nothing when it skips a side, when the run is
            ' static or when the query gives no table, and the check below treats that as no
            ' dates.
            If (bLongs) Then GetRuleArrays(msPath, sUniqueID, True, adLongDates)
            If (bShorts) Then GetRuleArrays(msPath, sUniqueID, False, adShortDates)
            If (adLongDates Is Nothing) AndAlso (adShortDates Is Nothing) Then Return False

            ' When only one side produced dates, its array is handed back as is, already ascending
            ' from the query's ORDER BY.
            If (adShortDates Is Nothing) Then
                adDates = adLongDates
            ElseIf (adLongDates Is Nothing) Then
                adDates = adShortDates
            Else
                ' Merge example: longs {D1, D3} and shorts {D2, D3}. D2 is not found, so the array
                ' grows to three slots and D2 goes last. D3 is found and skipped. The sort then
                ' gives D1, D2, D3.
                adDates = adLongDates
                For Each dtDate As DateTime In adShortDates
                    ' UBound is read again on each pass because the ReDim Preserve below grows the
                    ' array by one slot whenever a short date is new.
                    Dim nCount As Integer = UBound(adDates)
                    If (Array.IndexOf(adDates, dtDate) < 0) Then
                        ReDim Preserve adDates(nCount + 1)
                        adDates(nCount + 1) = dtDate
                    End If
                Next

                ' Sort the dates ascending
                Array.Sort(adDates)
            End If

            ' If an exception is caught below, the Function ends with no Return and so yields
            ' False, the Boolean default.
            Return True

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sCallStack)
            ' Reached only when FilterNativeException returns True. Otherwise the exception is not
            ' caught here and goes on to the caller.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sCallStack, False)
        End Try

    End Function

#End Region

#Region " Private/Protected Interface "
    ''' <summary>
    ''' Collects the dates of the first iteration from the info table
    ''' of the training set 'sUniqueID'
    ''' </summary>
    ''' <param name="sPath">path to the db</param>
    ''' <param name="sUniqueID">Unique ID for the training set</param>
    ''' <param name="bLong">true for long, false for short</param>
    ''' <param name="adDates">Returns the set of dates</param>
    Private Sub GetRuleArrays(ByVal sPath As String, ByVal sUniqueID As String, ByVal bLong As Boolean, _
                              ByRef adDates() As DateTime)

        ' The connection is built before the early return below but opened only after it, so a
        ' skipped side never opens the database.
        Dim oConn As New OTUtility2016.CADOConnection("Provider=""Microsoft.Jet.OLEDB.4.0"";Jet OLEDB:Engine Type=5;Jet OLEDB:Compact Without Replica Repair=False;Jet OLEDB:Create System Database=False;Jet OLEDB:Database Locking Mode=1;Jet OLEDB:Don't Copy Locale on Compact=False;Jet OLEDB:Encrypt Database=False;Jet OLEDB:Global Bulk Transactions=1;Jet OLEDB:Global Partial Bulk Ops=2;Jet OLEDB:Registry Path=;Jet OLEDB:SFP=False;Jet OLEDB:System database=;Extended Properties=;Mode=Share Deny None;Persist Security Info=False;Data Source=" + sPath)
        ' Skips the side the analysis is not running for. A long lookup returns at once when
        ' running shorts only, and a short lookup returns when running longs only. A static run
        ' returns too, as its info tables have no Date column. In these cases adDates is left as
        ' passed in.
        Dim bOtherSideOnly As Boolean = IIf(bLong, mnRunFor = enuRunFor.enuShorts, mnRunFor = enuRunFor.enuLongs)
        If (bOtherSideOnly) OrElse (Not mbDynamic) Then Return

        oConn.Open()
        Try

        ' The info table name starts with sUniqueID as passed, not msName, so the caller chooses
        ' which training set's dates are read.
        Dim sJoinInfoTable As String = sUniqueID + IIf(bLong, LONG_INFO_TABLE, SHORT_INFO_TABLE)
        ' Only iteration 1 rows are read, so a date that appears only in later iterations is not
        ' collected.
        Dim sSQL As String = "SELECT * FROM [" + sJoinInfoTable + "] WHERE Iteration = 1"
        If (mbDynamic) Then sSQL = sSQL + " ORDER BY Date ASC"
        Dim dtInfo As DataTable = oConn.GetDataTable(sSQL, sJoinInfoTable)
        ' When there is no result table, adDates keeps whatever it held on entry.
        If (dtInfo Is Nothing) Then Return

        Dim nIndex As Integer
        Dim nCount As Integer = 0
        Dim dtDate As Date
        For nIndex = 0 To dtInfo.Rows.Count - 1
            ' CreateInfoTable declares this column NOT NULL in dynamic mode, so the cell is
            ' converted to Date with no DBNull check.
            dtDate = dtInfo.Rows(nIndex)("Date")
            ' Dates already in adDates are skipped, so several rows with the same date add a
            ' single entry.
            If ((Not adDates Is Nothing) AndAlso (Array.IndexOf(adDates, dtDate) >= 0)) Then Continue For
            ' nCount is the next free slot. Rows D1, D1, D2 arrive in that order because of ORDER
            ' BY Date. The first D1 makes a one-slot array, the second D1 is skipped, and D2 fills
            ' slot 1, leaving {D1, D2}.
            ReDim Preserve adDates(nCount)
            adDates(nCount) = dtDate
            nCount = nCount + 1
        Next
        dtInfo.Dispose()
        dtInfo = Nothing
        Finally
        ' This Finally block runs even when the query or the Date conversion throws, or when the
        ' Nothing check returns early, so the connection is always closed here.
        oConn.Close()
        oConn.Dispose()
        oConn = Nothing
        End Try

    End Sub

#Region " Container Encapsulation Routines "
    ''' <summary>
    ''' Deletes the grid, rules and info tables for longs and shorts.
    ''' There is no prompt for confirmation.
    ''' </summary>
    Public Sub DeleteKBs()
        Dim sCallStack As String = String.Empty
        Try
            ' Each public overload opens and closes its own connection and has its own Catch. When
            ' that Catch's filter accepts an error, the error is logged inside the overload and
            ' the deletions after it still run.
            DeleteGridTable(True)
            DeleteGridTable(False)
            DeleteRulesTable(True)
            DeleteRulesTable(False)
            DeleteInfoTable(True)
            DeleteInfoTable(False)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sCallStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sCallStack, False)
        End Try
    End Sub

    ''' <summary>
    ''' Returns true if the grid table exists
    ''' </summary>
    ''' <param name="bLong">true for long, false for short</param>
    Public Function CheckGridTable(ByVal bLong As Boolean) As Boolean
        Dim sCallStack As String = String.Empty
        Try

            Dim oConn As New OTUtility2016.CADOConnection("Provider=""Microsoft.Jet.OLEDB.4.0"";Jet OLEDB:Engine Type=5;Jet OLEDB:Compact Without Replica Repair=False;Jet OLEDB:Create System Database=False;Jet OLEDB:Database Locking Mode=1;Jet OLEDB:Don't Copy Locale on Compact=False;Jet OLEDB:Encrypt Database=False;Jet OLEDB:Global Bulk Transactions=1;Jet OLEDB:Global Partial Bulk Ops=2;Jet OLEDB:Registry Path=;Jet OLEDB:SFP=False;Jet OLEDB:System database=;Extended Properties=;Mode=Share Deny None;Persist Security Info=False;Data Source=" + msPath)
            ' The name is built from SQLFixup(msName) and the side suffix, the same way
            ' DeleteGridTable and CreateGridTable build it, so True means the table those routines
            ' work on is present.
            Dim sLongGrid As String = SQLFixup(msName) + IIf(bLong, LONG_GRID_TABLE, SHORT_GRID_TABLE)
            Dim bExists As Boolean
            oConn.Open()
            ' The connection is used only for this existence check and is closed right after it.
            bExists = oConn.TableExists(sLongGrid)
            oConn.Close()
            oConn.Dispose()
            ' On a caught exception the Function ends with no Return and gives False.
            ' GetTrainedDates and the private DeleteGridTable read that as the table being absent.
            Return bExists

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sCallStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sCallStack, False)
        End Try
    End Function

    ''' <summary>
    ''' Removes the samples table from the DB (ie. the price values)
    ''' </summary>
    Public Sub DeleteSamples()
        Dim sCallStack As String = String.Empty
        Try
            Dim oConn As New OTUtility2016.CADOConnection("Provider=""Microsoft.Jet.OLEDB.4.0"";Jet OLEDB:Engine Type=5;Jet OLEDB:Compact Without Replica Repair=False;Jet OLEDB:Create System Database=False;Jet OLEDB:Database Locking Mode=1;Jet OLEDB:Don't Copy Locale on Compact=False;Jet OLEDB:Encrypt Database=False;Jet OLEDB:Global Bulk Transactions=1;Jet OLEDB:Global Partial Bulk Ops=2;Jet OLEDB:Registry Path=;Jet OLEDB:SFP=False;Jet OLEDB:System database=;Extended Properties=;Mode=Share Deny None;Persist Security Info=False;Data Source=" + msPath)
            oConn.Open()
            ' The samples table name joins msName and DATA_TABLE without SQLFixup, the same way
            ' CreateDataTable builds it, so the two routines name the same table.
            If (oConn.TableExists(msName + DATA_TABLE)) Then
                oConn.ExecuteNonQuery("DROP TABLE [" + msName + DATA_TABLE + "]")
            End If
            oConn.Close()
            oConn.Dispose()
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sCallStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sCallStack, False)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the grid table, existing or not
    ''' </summary>
    ''' <param name="oConn">the open connection object</param>
    ''' <param name="bLong">true for long, false for short</param>
    Private Sub DeleteGridTable(ByVal oConn As OTUtility2016.CADOConnection, ByVal bLong As Boolean)
        ' Existence is checked through CheckGridTable, which opens its own connection on msPath,
        ' while the DROP runs on oConn. A False result, including one from an error caught there,
        ' skips the drop.
        Dim sTable As String = SQLFixup(msName) + IIf(bLong, LONG_GRID_TABLE, SHORT_GRID_TABLE)
        If (Not CheckGridTable(bLong)) Then Return
        oConn.ExecuteNonQuery("DROP TABLE [" + sTable + "]")
    End Sub

    ''' <summary>
    ''' Deletes the grid table, existing or not
    ''' </summary>
    ''' <param name="bLong">true for long, false for short</param>
    Public Sub DeleteGridTable(ByVal bLong As Boolean)
        Dim sCallStack As String = String.Empty
        Try

            Dim oConn As New OTUtility2016.CADOConnection("Provider=""Microsoft.Jet.OLEDB.4.0"";Jet OLEDB:Engine Type=5;Jet OLEDB:Compact Without Replica Repair=False;Jet OLEDB:Create System Database=False;Jet OLEDB:Database Locking Mode=1;Jet OLEDB:Don't Copy Locale on Compact=False;Jet OLEDB:Encrypt Database=False;Jet OLEDB:Global Bulk Transactions=1;Jet OLEDB:Global Partial Bulk Ops=2;Jet OLEDB:Registry Path=;Jet OLEDB:SFP=False;Jet OLEDB:System database=;Extended Properties=;Mode=Share Deny None;Persist Security Info=False;Data Source=" + msPath)
            oConn.Open()
            ' All the work is done by the private overload. This wrapper only supplies an open
            ' connection and the error handling.
            DeleteGridTable(oConn, bLong)
            oConn.Close()
            oConn.Dispose()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sCallStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sCallStack, False)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the rules table, existing or not
    ''' </summary>
    ''' <param name="oConn">the open connection object</param>
    ''' <param name="bLong">true for long, false for short</param>
    Private Sub DeleteRulesTable(ByVal oConn As OTUtility2016.CADOConnection, ByVal bLong As Boolean)
        Dim sTable As String = SQLFixup(msName) + IIf(bLong, LONG_RULES_TABLE, SHORT_RULES_TABLE)
        ' Unlike the grid overload, this one checks for the table on the connection passed in, so
        ' no second connection is opened.
        If oConn.TableExists(sTable) Then
            oConn.ExecuteNonQuery("DROP TABLE [" + sTable + "]")
        End If
    End Sub

    ''' <summary>
    ''' Deletes the rules table, existing or not
    ''' </summary>
    ''' <param name="bLong">true for long, false for short</param>
    Public Sub DeleteRulesTable(ByVal bLong As Boolean)
        Dim sCallStack As String = String.Empty
        Try

            Dim oConn As New OTUtility2016.CADOConnection("Provider=""Microsoft.Jet.OLEDB.4.0"";Jet OLEDB:Engine Type=5;Jet OLEDB:Compact Without Replica Repair=False;Jet OLEDB:Create System Database=False;Jet OLEDB:Database Locking Mode=1;Jet OLEDB:Don't Copy Locale on Compact=False;Jet OLEDB:Encrypt Database=False;Jet OLEDB:Global Bulk Transactions=1;Jet OLEDB:Global Partial Bulk Ops=2;Jet OLEDB:Registry Path=;Jet OLEDB:SFP=False;Jet OLEDB:System database=;Extended Properties=;Mode=Share Deny None;Persist Security Info=False;Data Source=" + msPath)
            oConn.Open()
            ' The same wrapper pattern as DeleteGridTable: open, call the private overload, close.
            DeleteRulesTable(oConn, bLong)
            oConn.Close()
            oConn.Dispose()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sCallStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sCallStack, False)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the info table, existing or not
    ''' </summary>
    ''' <param name="oConn">the open connection object</param>
    ''' <param name="bLong">true for long, false for short</param>
    Private Sub DeleteInfoTable(ByVal oConn As OTUtility2016.CADOConnection, ByVal bLong As Boolean)
        Dim sTable As String = SQLFixup(msName) + IIf(bLong, LONG_INFO_TABLE, SHORT_INFO_TABLE)
        ' A missing table is not an error: the DROP is simply skipped.
        If oConn.TableExists(sTable) Then
            oConn.ExecuteNonQuery("DROP TABLE [" + sTable + "]")
        End If
    End Sub

    ''' <summary>
    ''' Deletes the info table, existing or not
    ''' </summary>
    ''' <param name="bLong">true for long, false for short</param>
    Public Sub DeleteInfoTable(ByVal bLong As Boolean)
        Dim sCallStack As String = String.Empty
        Try

            Dim oConn As New OTUtility2016.CADOConnection("Provider=""Microsoft.Jet.OLEDB.4.0"";Jet OLEDB:Engine Type=5;Jet OLEDB:Compact Without Replica Repair=False;Jet OLEDB:Create System Database=False;Jet OLEDB:Database Locking Mode=1;Jet OLEDB:Don't Copy Locale on Compact=False;Jet OLEDB:Encrypt Database=False;Jet OLEDB:Global Bulk Transactions=1;Jet OLEDB:Global Partial Bulk Ops=2;Jet OLEDB:Registry Path=;Jet OLEDB:SFP=False;Jet OLEDB:System database=;Extended Properties=;Mode=Share Deny None;Persist Security Info=False;Data Source=" + msPath)
            oConn.Open()
            ' Used by DeleteKBs for each side. CreateInfoTable calls the private overload instead,
            ' so it can reuse its own open connection.
            DeleteInfoTable(oConn, bLong)
            oConn.Close()
            oConn.Dispose()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sCallStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sCallStack, False)
        End Try
    End Sub

    ''' <summary>
    ''' Creates the samples data table
    ''' </summary>
    ''' <param name="nNumGenes">the number of genes</param>
    Public Sub CreateDataTable(ByVal nNumGenes As Integer)

        Dim sCallStack As String = String.Empty
        Try

            Dim i As Integer
            Dim oConn As New OTUtility2016.CADOConnection("Provider=""Microsoft.Jet.OLEDB.4.0"";Jet OLEDB:Engine Type=5;Jet OLEDB:Compact Without Replica Repair=False;Jet OLEDB:Create System Database=False;Jet OLEDB:Database Locking Mode=1;Jet OLEDB:Don't Copy Locale on Compact=False;Jet OLEDB:Encrypt Database=False;Jet OLEDB:Global Bulk Transactions=1;Jet OLEDB:Global Partial Bulk Ops=2;Jet OLEDB:Registry Path=;Jet OLEDB:SFP=False;Jet OLEDB:System database=;Extended Properties=;Mode=Share Deny None;Persist Security Info=False;Data Source=" + msPath)

            ' No existing samples table is dropped first here. DeleteSamples is the routine that
            ' removes it.
            Dim sSQL As String = "CREATE TABLE [" + msName + DATA_TABLE + "] "
            ' The fixed columns hold per-sample results for both sides. The string ends with a
            ' comma and a space, so the gene columns and the key clause can be appended directly.
            sSQL = sSQL + "([Rec]                  INT NOT NULL," +
                          " [Symbol]                TEXT(255) NOT NULL," +
                          " [Date]                  DATE NOT NULL," +
                          " [TargetDateLong]        DATE NOT NULL," +
                          " [TargetDateShort]       DATE NOT NULL," +
                          " [BarsInTradeLong]       INT NOT NULL," +
                          " [ProfitLong]            FLOAT NOT NULL," +
                          " [APRLong]               FLOAT NOT NULL," +
                          " [SNRLong]               FLOAT NOT NULL," +
                          " [WildersRiskLong]       FLOAT NOT NULL," +
                          " [ExcursionLong]         FLOAT NOT NULL," +
                          " [VBATargetLong]         FLOAT NOT NULL," +
                          " [BarsInTradeShort]      INT NOT NULL," +
                          " [ProfitShort]           FLOAT NOT NULL," +
                          " [APRShort]              FLOAT NOT NULL," +
                          " [SNRShort]              FLOAT NOT NULL," +
                          " [WildersRiskShort]      FLOAT NOT NULL," +
                          " [ExcursionShort]        FLOAT NOT NULL," +
                          " [VBATargetShort]        FLOAT NOT NULL," +
                          " [SignalType]            INT NOT NULL," +
                          " [FilterLong]            BIT NOT NULL," +
                          " [FilterShort]            BIT NOT NULL, "
            ' Gene columns are numbered from 1. For nNumGenes = 3 this appends [Gene1], [Gene2]
            ' and [Gene3] as FLOAT. With 0 the loop is skipped, and the statement still closes
            ' properly with the key clause.
            For i = 1 To nNumGenes
                sSQL = sSQL + "[Gene" + CStr(i) + "] FLOAT NOT NULL, "
            Next i
            sSQL = sSQL + "Primary Key ([Rec]))"

            oConn.Open()
            ' The inner Finally closes the connection even when CREATE TABLE fails. The exception
            ' then goes on to the outer Catch filter.
            Try
                oConn.ExecuteNonQuery(sSQL)
            Finally
                oConn.Close()
                oConn.Dispose()
            End Try

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sCallStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sCallStack, False)
        End Try

    End Sub

    ''' <summary>
    ''' Creates the iteration table
    ''' </summary>
    ''' <param name="bLong">true for long, false for short</param>
    Public Sub CreateInfoTable(ByVal bLong As Boolean)
        Dim sCallStack As String = String.Empty
        Try

            Dim oConn As New OTUtility2016.CADOConnection("Provider=""Microsoft.Jet.OLEDB.4.0"";Jet OLEDB:Engine Type=5;Jet OLEDB:Compact Without Replica Repair=False;Jet OLEDB:Create System Database=False;Jet OLEDB:Database Locking Mode=1;Jet OLEDB:Don't Copy Locale on Compact=False;Jet OLEDB:Encrypt Database=False;Jet OLEDB:Global Bulk Transactions=1;Jet OLEDB:Global Partial Bulk Ops=2;Jet OLEDB:Registry Path=;Jet OLEDB:SFP=False;Jet OLEDB:System database=;Extended Properties=;Mode=Share Deny None;Persist Security Info=False;Data Source=" + msPath)
            Dim sTable As String = SQLFixup(msName) + IIf(bLong, LONG_INFO_TABLE, SHORT_INFO_TABLE)
            oConn.Open()
            ' Any existing info table for this side is dropped on the same connection first, so
            ' every call starts the side over with an empty table.
            DeleteInfoTable(oConn, bLong)
            ' Static result: (Iteration INT PRIMARY KEY NOT NULL, AvgFitness FLOAT NOT NULL,
            ' RulesFound INT NOT NULL). Dynamic result: (Iteration INT NOT NULL, [DATE] DATE NOT
            ' NULL, AvgFitness ..., RulesFound ...).
            Dim sSQL As String = "CREATE TABLE [" + sTable + "] (Iteration INT "
            ' In dynamic mode the same Iteration value is stored once per Date, which is how
            ' GetRuleArrays reads it back. A key on Iteration alone would reject those rows, so
            ' the key is added only for static runs.
            If (Not mbDynamic) Then sSQL = sSQL + "PRIMARY KEY "
            sSQL = sSQL + "NOT NULL, "
            ' GetRuleArrays reads this column back as Date. Jet column names are not case
            ' sensitive, so [DATE] and Date name the same column.
            If (mbDynamic) Then sSQL = sSQL + "[DATE] DATE NOT NULL, "
            sSQL = sSQL + "AvgFitness FLOAT NOT NULL, RulesFound INT NOT NULL)"
            oConn.ExecuteNonQuery(sSQL)
            oConn.Close()
            oConn.Dispose()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sCallStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sCallStack, False)
        End Try
    End Sub

    ''' <summary>
    ''' Creates the initial grid table
    ''' </summary>
    ''' <param name="bLong">true for long, false for short</param>
    Public Sub CreateGridTable(ByVal bLong As Boolean)
        Dim sCallStack As String = String.Empty
        Try
            Dim oConn As New OTUtility2016.CADOConnection("Provider=""Microsoft.Jet.OLEDB.4.0"";Jet OLEDB:Engine Type=5;Jet OLEDB:Compact Without Replica Repair=False;Jet OLEDB:Create System Database=False;Jet OLEDB:Database Locking Mode=1;Jet OLEDB:Don't Copy Locale on Compact=False;Jet OLEDB:Encrypt Database=False;Jet OLEDB:Global Bulk Transactions=1;Jet OLEDB:Global Partial Bulk Ops=2;Jet OLEDB:Registry Path=;Jet OLEDB:SFP=False;Jet OLEDB:System database=;Extended Properties=;Mode=Share Deny None;Persist Security Info=False;Data Source=" + msPath)
            Dim sTable As String = SQLFixup(msName) + IIf(bLong, LONG_GRID_TABLE, SHORT_GRID_TABLE)
            Dim i As Integer

            oConn.Open()
            ' Any old grid table is dropped first, so the column layout always matches the current
            ' mnDiscretization and mbDynamic.
            DeleteGridTable(oConn, bLong)
            ' The primary key on ID is added only for static runs. In dynamic runs, rows are told
            ' apart by ID together with the Date column.
            Dim sSQL As String = "CREATE TABLE [" + sTable + "] (ID INT "
            If (Not mbDynamic) Then sSQL = sSQL + "PRIMARY KEY "
            sSQL = sSQL + "NOT NULL, Type INT NOT NULL"
            If (mbDynamic) Then sSQL = sSQL + ", [DATE] DATE NOT NULL"
            ' The grid gets mnDiscretization - 1 bound columns. For example, 5 gives Bound0
            ' through Bound3. A value below 2 leaves only ID, Type and, for dynamic runs, Date.
            For i = 0 To mnDiscretization - 2
                sSQL = sSQL + ", Bound" + CStr(i) + " FLOAT NOT NULL"
            Next i
            sSQL = sSQL + ")"
            oConn.ExecuteNonQuery(sSQL)
            oConn.Close()
            oConn.Dispose()
            oConn = Nothing

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sCallStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sCallStack, False)
        End Try
    End Sub

    ''' <summary>
    ''' Creates the rules table
    ''' </summary>
    ''' <param name="bLong">true for long, false for short</param>
    ''' <param name="nGenes">the number of genes</param>
    Public Sub CreateRulesTable(ByVal bLong As Boolean, ByVal nGenes As Integer)
        Dim sCallStack As String = String.Empty
        Try
            Dim oConn As New OTUtility2016.CADOConnection("Provider=""Microsoft.Jet.OLEDB.4.0"";Jet OLEDB:Engine Type=5;Jet OLEDB:Compact Without Replica Repair=False;Jet OLEDB:Create System Database=False;Jet OLEDB:Database Locking Mode=1;Jet OLEDB:Don't Copy Locale on Compact=False;Jet OLEDB:Encrypt Database=False;Jet OLEDB:Global Bulk Transactions=1;Jet OLEDB:Global Partial Bulk Ops=2;Jet OLEDB:Registry Path=;Jet OLEDB:SFP=False;Jet OLEDB:System database=;Extended Properties=;Mode=Share Deny None;Persist Security Info=False;Data Source=" + msPath)
            Dim sTable As String = SQLFixup(msName) + IIf(bLong, LONG_RULES_TABLE, SHORT_RULES_TABLE)
            Dim i As Integer

            oConn.Open()
            ' Any old rules table is dropped first, so the gene columns match nGenes and the
            ' layout matches the current mode.
            DeleteRulesTable(oConn, bLong)
            Dim sSQL As String = "CREATE TABLE [" + sTable + "] (ID INT "
            If (Not mbDynamic) Then sSQL = sSQL + "PRIMARY KEY "
            sSQL = sSQL + "NOT NULL, "
            ' Dynamic rules carry two dates, [DATE] and StartDate, placed before the statistics
            ' columns.
            If (mbDynamic) Then sSQL = sSQL + "[DATE] DATE NOT NULL, StartDate DATE NOT NULL, "
            sSQL = sSQL + "Fitness FLOAT NOT NULL," +
                   "Hits INT NOT NULL, " +
                   "StDeviation FLOAT NOT NULL," +
                   "Profit FLOAT NOT NULL, " +
                   "APR FLOAT NOT NULL, " +
                   "SNR FLOAT NOT NULL, " +
                   "WildersRisk FLOAT NOT NULL," +
                   "HitRate FLOAT NOT NULL, " +
                   "AvgBarsInTrade FLOAT NOT NULL, " +
                   "Excursion FLOAT NOT NULL, " +
                   "NumActiveGenes INT NOT NULL, " +
                   "Uniqueness FLOAT NOT NULL"
            ' Gene columns here are INT, while the samples table stores its genes as FLOAT. For
            ' nGenes = 2 this appends Gene1 INT and Gene2 INT.
            For i = 0 To nGenes - 1
                sSQL = sSQL + ", Gene" + CStr(i + 1) + " INT NOT NULL"
            Next i
            sSQL = sSQL + ")"
            oConn.ExecuteNonQuery(sSQL)
            ' The unique index is built only for fewer than nine genes. With Date included that is
            ' at most nine fields, within the ten-field limit Jet sets for one index. With nine or
            ' more genes, duplicate gene sets are not blocked by the database.
            If (nGenes < 9) Then
                sSQL = "CREATE UNIQUE INDEX UniqueGenes ON [" + sTable + "] ("
                ' Dynamic example with nGenes = 3: CREATE UNIQUE INDEX UniqueGenes ON [table]
                ' ([Date], Gene1, Gene2, Gene3). The same gene set can then repeat across dates
                ' but not within one date.
                If (mbDynamic) Then sSQL = sSQL + "[Date], "
                For i = 0 To nGenes - 1
                    sSQL = sSQL + "Gene" + CStr(i + 1)
                    If (i < nGenes - 1) Then sSQL = sSQL + ", "
                Next i
                sSQL = sSQL + ")"
                ' If this statement fails, the Close and Dispose below are skipped, and the
                ' exception goes to the Catch filter with the new table already created.
                oConn.ExecuteNonQuery(sSQL)
            End If
            oConn.Close()
            oConn.Dispose()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sCallStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sCallStack, False)
        End Try
    End Sub

#End Region

#End Region

End Class
