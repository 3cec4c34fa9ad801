' Stores and reads back a genetic algorithm's knowledge base in a Jet database file at msPath,
' where each table name is msName plus a suffix that chooses the long or short side. SaveGrid
' writes each gene's type and discretization bounds and, when CheckGridTable reports the grid
' table missing, first creates the grid, info and rules tables. SaveRules and SaveInfo only insert
' or update, so those tables must already exist. SaveInfo appends one row per run and, when
' mbDynamic is off, raises per-gene iteration counters. LoadGrid refills the grid arrays that
' SaveGrid writes from. The CheckKBs overloads report which tables exist, a readable run summary,
' and rule and signal counts under a filter.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System
Imports System.IO
Imports System.Diagnostics
Imports System.Runtime.InteropServices

Imports DrasaDex
Imports OTUtility2016
Imports DrasaDex.modMath
Imports DrasaDex.modOTError
Imports OTUtility2016.modStrings
Imports OTUtility2016.modDBUtils
Imports OTUtility2016.modIniUtils
Imports OTUtility2016.modWindowsUtils
Imports OTUtility2016.modTextUtils
Imports OTUtility2016.modFileUtils
Imports DrasaDex.modLocalize
Imports OTUtility2016.modUtility

Partial Public Class CGeneticAlgorithm

#Region "Private Enumerations"

#End Region 'Private Enumerations

#Region "Public Constants"

#End Region 'Public Constants

#Region "Private Constants"

    ''' <summary>
    ''' Jet OLE DB connection prefix that ends with "Data Source=", so every method appends msPath
    ''' to point at the knowledge-base file; Mode=Share Deny None lets other connections open the
    ''' same file at the same time.
    ''' </summary>
    Private Const KB_CONNECT_START As String = "Provider=""Microsoft.Jet.OLEDB.4.0"";Jet OLEDB:Engine Type=5;Jet OLEDB:Compact Without Replica Repair=False;Jet OLEDB:Create System Database=False;Jet OLEDB:Database Locking Mode=1;Jet OLEDB:Don't Copy Locale on Compact=False;Jet OLEDB:Encrypt Database=False;Jet OLEDB:Global Bulk Transactions=1;Jet OLEDB:Global Partial Bulk Ops=2;Jet OLEDB:Registry Path=;Jet OLEDB:SFP=False;Jet OLEDB:System database=;Extended Properties=;Mode=Share Deny None;Persist Security Info=False;Data Source="

#End Region 'Private Constants

#Region "Private Data Members"


    '****INFO
    '**********

#End Region 'Private Data Members

#Region "Private DataStructures"

#End Region 'Private DataStructures

#Region "Public Properties"

#End Region 'Public Properties

#Region "Private Properties"

#End Region 'Private Properties

#Region "Public Functions"

#End Region 'Public Functions

#Region "Public Subroutines"

#End Region 'Public Subroutines

#Region "Private Functions"

    ''' <summary>
    ''' Inserts one row per chromosome in matGoodRules, from index nNumRecs to its upper bound, with
    ''' ID = index + 1 so IDs follow array positions. For example, nNumRecs = 2 and UBound = 4
    ''' insert IDs 3, 4 and 5. There is no Catch, so a failed insert propagates to the caller after
    ''' the Finally block closes the connection.
    ''' </summary>
    Private Sub SaveRules(ByVal bLong As Boolean, ByVal nNumRecs As Integer,
                          ByVal nGenes As Integer, ByVal dDate As Date, ByVal dStartDate As Date)
        Dim cn As CADOConnection
        Dim sTable As String
        Dim sFieldNames As String = ""
        Dim sFieldValues As String
        Dim sSQL As String
        Dim nRule As Integer
        Dim nGene As Integer
        Dim oChromosome As CChromosome

        cn = New CADOConnection(KB_CONNECT_START & msPath)
        ' Here the name goes through SQLFixup before the long or short rules suffix is added.
        sTable = SQLFixup(msName) & (IIf(bLong = True, LONG_RULES_TABLE, SHORT_RULES_TABLE))
        ' When no rules were kept, the method returns before any connection is opened.
        If (matGoodRules Is Nothing) Then
            Return
        End If
        cn.Open()
        Try
        ' The column list is built once and reused for every row. Its order must match the value
        ' order built in the loop below.
        sFieldNames = "ID, "
        ' Dynamic knowledge bases store the run date and start date with each rule. Static ones
        ' have no such columns.
        If (mbDynamic = True) Then
            sFieldNames = sFieldNames & "[DATE], StartDate, "
        End If
        sFieldNames = sFieldNames & "Fitness, Hits, StDeviation, Profit, APR, SNR, " & _
            "HitRate, AvgBarsInTrade, Excursion, WildersRisk, NumActiveGenes, " & _
            "Uniqueness"
        'We start from 0 because if there's no conditional signal, we still must save
        'place-holder so that GACalculator knows to generate 0 signal for that parameter
        For nGene = 0 To nGenes - 1
            ' Gene columns are 1-based while chromosome genes are 0-based, so with nGenes = 3 the
            ' columns are Gene1, Gene2 and Gene3, holding Genes(0) through Genes(2).
            sFieldNames = sFieldNames & ", Gene" & (nGene + 1)
        Next nGene
        For nRule = nNumRecs To UBound(matGoodRules)
            oChromosome = matGoodRules(nRule)
            ' Every number goes through NumericToUS and every date through DateFormatToUS. Dates
            ' are wrapped in #, which is Jet's syntax for date literals.
            sFieldValues = NumericToUS(nRule + 1) & ", "
            If (mbDynamic = True) Then
                sFieldValues = sFieldValues & "#" & DateFormatToUS(dDate) & "#, "
                sFieldValues = sFieldValues & "#" & DateFormatToUS(dStartDate) & "#, "
            End If
            ' Metric values must follow the same order as the metric names in sFieldNames, from
            ' Fitness through Uniqueness.
            sFieldValues = sFieldValues & NumericToUS(oChromosome.Fitness) & ", " & NumericToUS(oChromosome.Hits) & ", " & _
                NumericToUS(oChromosome.StandardDeviation) & ", " & NumericToUS(oChromosome.Profit) & ", " & NumericToUS(oChromosome.APR) & ", " & _
                NumericToUS(oChromosome.SignalToNoiseRatio) & ", " & _
                NumericToUS(oChromosome.HitRate) & ", " & _
                NumericToUS(oChromosome.AvgBarsInTrade) & ", " & _
                NumericToUS(oChromosome.Excursion) & ", " & _
                NumericToUS(oChromosome.WildersRisk) & ", " & _
                NumericToUS(oChromosome.NumActiveGenes) & ", " & _
                NumericToUS(oChromosome.Uniqueness)
            'We start from 0 because if there's no conditional signal, we still must save
            'place-holder so that GACalculator knows to generate 0 signal for that parameter
            For nGene = 0 To nGenes - 1
               ' One value is written per gene even when the gene is inactive, which keeps the
               ' value count equal to the GeneN column count.
               sFieldValues = sFieldValues & ", " & NumericToUS(oChromosome.Genes(nGene))
            Next nGene
            sSQL = "INSERT INTO [" & sTable & "] (" & sFieldNames & ") VALUES(" & sFieldValues & ")"
            cn.ExecuteNonQuery(sSQL)
            oChromosome = Nothing
        Next nRule
        Finally
            ' Runs on success and on failure, so the connection is released even when an INSERT
            ' throws partway through the rules.
            cn.Close()
            cn.Dispose()
        End Try
        cn = Nothing

    End Sub

    ''' <summary>
    ''' Writes one grid row per gene for the chosen side. Each row holds the 1-based ID, the gene
    ''' type as an integer, the date when mbDynamic is on, and then mnDiscretization - 1 bounds. The
    ''' INSERT names no columns, so values must match the table's column order by position.
    ''' </summary>
    Public Sub SaveGrid(ByVal nGenes As Integer, ByVal bLong As Boolean, ByVal dDate As Date)

        Const ROUTINE As String = "SaveGrid"

        Dim sNative As String = ""

        Try

            Dim cn As CADOConnection
            Dim sTable As String
            Dim sFieldValues As String
            Dim sSQL As String
            Dim nGene As Integer
            Dim nLevel As Integer
            Dim anTypes() As enuGeneType

            cn = New CADOConnection(KB_CONNECT_START & msPath)

            ' The name is used without SQLFixup here. LoadGrid builds its table name the same way,
            ' so the two refer to the same table.
            sTable = msName & (IIf(bLong = True, LONG_GRID_TABLE, SHORT_GRID_TABLE))

            ' anTypes only points at the side's type array. It must hold at least nGenes entries,
            ' or the index below goes out of range.
            If (bLong = True) Then
                anTypes = manTypeLong
            Else
                anTypes = manTypeShort
            End If

            ' All three tables for the side are created together when the grid table is missing.
            ' This is the shown path that makes the rules table SaveRules later inserts into.
            If (CheckGridTable(bLong) = False) Then
                CreateGridTable(bLong)
                CreateInfoTable(bLong)
                CreateRulesTable(bLong, nGenes)
            End If

            cn.Open()

            For nGene = 0 To nGenes - 1
                sFieldValues = NumericToUS(nGene + 1) & ","
                ' The enum is stored as its integer value. LoadGrid reads it back from the Type
                ' column.
                sFieldValues = sFieldValues & NumericToUS(CType(anTypes(nGene), Integer)) & ","
                If (mbDynamic = True) Then
                    sFieldValues = sFieldValues & "#" & DateFormatToUS(dDate) & "#, "
                End If
                ' Bounds run from level 0 to mnDiscretization - 2. For example, mnDiscretization =
                ' 4 writes three bounds, "b0,b1,b2". The check below puts a comma between bounds
                ' but none after the last one.
                For nLevel = 0 To mnDiscretization - 2
                    If (bLong = True) Then
                        sFieldValues = sFieldValues & NumericToUS(mafGridLong(nGene, nLevel))
                    Else
                        sFieldValues = sFieldValues & NumericToUS(mafGridShort(nGene, nLevel))
                    End If
                    If nLevel < mnDiscretization - 2 Then
                        sFieldValues = sFieldValues & ","
                    End If
                Next nLevel

                sSQL = "INSERT INTO [" & sTable & "] VALUES(" & sFieldValues & ")"
                cn.ExecuteNonQuery(sSQL)
            Next nGene

            cn.Close()
            cn.Dispose()
            cn = Nothing

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNative)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, False)
        End Try

    End Sub

    ''' <summary>
    ''' Appends one info row: the iteration, the end date when mbDynamic is on, the fitness and the
    ''' rule count. For static runs it then adds 1 to the IterationsLong or IterationsShort counter
    ''' of every gene row whose signal type applies to this side.
    ''' </summary>
    Public Sub SaveInfo(ByVal bLong As Boolean, ByVal nIter As Integer, ByVal dEndDate As Date, _
                        ByVal fFitness As Single, ByVal nNumRules As Integer, ByVal anSignalTypes() As Integer)

        Const ROUTINE As String = "SaveInfo"

        Dim sNative As String = ""

        Dim data As DataTable
        Dim nVar As Integer
        Dim nCount As Integer
        Dim nIterNum As Integer

        Try

            Dim cn As CADOConnection
            Dim sTable As String
            Dim sFieldValues As String
            Dim sSQL As String

            cn = New CADOConnection(KB_CONNECT_START & msPath)

            ' Like SaveGrid, the info table name is built without SQLFixup.
            sTable = msName & (IIf(bLong = True, LONG_INFO_TABLE, SHORT_INFO_TABLE))

            cn.Open()

            sFieldValues = NumericToUS(nIter) & ","
            If (mbDynamic = True) Then
                sFieldValues = sFieldValues & "#" & DateFormatToUS(dEndDate) & "#, "
            End If
            sFieldValues = sFieldValues & NumericToUS(fFitness) & "," & _
                NumericToUS(nNumRules)

            sSQL = "INSERT INTO [" & sTable & "] VALUES(" & sFieldValues & ")"

            cn.ExecuteNonQuery(sSQL)

            ' The per-gene counters are kept only for static knowledge bases. The _GAGenes table
            ' name does go through SQLFixup.
            If (mbDynamic = False) Then
                sTable = SQLFixup(msName) & "_GAGenes"

                sSQL = "SELECT * FROM [" & sTable & "]"
                data = cn.GetDataTable(sSQL, sTable)
                ' If no table comes back, the info row inserted above still stays in the database.
                If data Is Nothing Then
                    cn.Close()
                    cn.Dispose()
                    Return
                End If

                'Start from 1 because SignalType(0) falls in both categories
                nVar = 1
                ' Row nCount is paired with anSignalTypes(nCount + 1) and updated by WHERE Number
                ' = nCount + 1. This relies on the rows coming back in Number order and on
                ' anSignalTypes having at least Rows.Count + 1 entries.
                For nCount = 0 To data.Rows.Count - 1
                    ' A gene counts for this side when its type is 0, or when it is 1 for longs or
                    ' 2 for shorts. For example, with bLong = True and anSignalTypes(1 to 3) = 0,
                    ' 2, 1, genes 1 and 3 are incremented and gene 2 is skipped.
                    If (anSignalTypes(nVar) = 0 Or IIf(bLong = True, anSignalTypes(nVar) = 1, anSignalTypes(nVar) = 2)) Then
                        ' The current count is read from the snapshot taken before the loop, then
                        ' written back plus one.
                        nIterNum = CType(data.Rows(nCount)("Iterations" & IIf(bLong = True, "Long", "Short")), Integer)
                        sSQL = "UPDATE [" & sTable & "] SET [Iterations" & IIf(bLong = True, "Long", "Short") & "] = " & _
                            nIterNum + 1 & " WHERE [Number] = " & nVar
                        cn.ExecuteNonQuery(sSQL)
                    End If
                    nVar = nVar + 1
                Next nCount

                data.Dispose()
                data = Nothing
            End If

            cn.Close()
            cn.Dispose()
            cn = Nothing

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNative)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, False)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the in-memory grid for one side from the grid table, keeping rows that
    ''' AddWhereStatement selects for dates up to dDate. Each row's 1-based ID picks the array slot
    ''' ID - 1. A row whose ID is greater than nGenes falls outside the arrays sized here.
    ''' </summary>
    Public Sub LoadGrid(ByVal sUniqueID As String, ByVal nGenes As Integer, ByVal bLong As Boolean, ByVal dDate As Date)

        Const ROUTINE As String = "LoadGrid"

        Dim sNative As String = ""

        Dim data As DataTable
        Dim fValue As Single
        Dim nGene As Integer
        Dim sTable As String
        Dim sSQL As String
        Dim nLevel As Integer
        Dim nType As Integer
        Dim cn As CADOConnection

        Try

            cn = New CADOConnection(KB_CONNECT_START & msPath)

            If (bLong = True) Then
                ' ReDim without Preserve clears the arrays. Any gene with no row in the table, and
                ' any gene that is not continuous, keeps type 0 and all-zero bounds.
                ReDim mafGridLong(nGenes - 1, mnDiscretization - 2)
                ReDim manTypeLong(nGenes - 1)
            Else
                ReDim mafGridShort(nGenes - 1, mnDiscretization - 2)
                ReDim manTypeShort(nGenes - 1)
            End If

            sTable = msName & (IIf(bLong = True, LONG_GRID_TABLE, SHORT_GRID_TABLE))
            sSQL = "SELECT * FROM [" & sTable & "]"
            sSQL = sSQL & AddWhereStatement(Date.MinValue, dDate, False, (bLong))

            cn.Open()
            data = cn.GetDataTable(sSQL, sTable)
            If data Is Nothing Then
                cn.Close()
                cn.Dispose()
                Return
            End If

            'The table only contains records per signal that was found
            '(i.e., some genes might be omitted if not used in a signal)
            For nGene = 0 To data.Rows.Count - 1
                nType = CType(data.Rows(nGene)("Type"), Integer)
                If (bLong = True) Then
                    manTypeLong(CType(data.Rows(nGene)("ID"), Integer) - 1) = nType
                Else
                    manTypeShort(CType(data.Rows(nGene)("ID"), Integer) - 1) = nType
                End If
                ' Bounds are read only for continuous genes, from the columns Bound0 to
                ' Bound(mnDiscretization - 2). For example, mnDiscretization = 5 reads Bound0 to
                ' Bound3, and a row with ID 7 fills index 6.
                If (nType = enuGeneType.enuContinuous) Then
                    For nLevel = 0 To mnDiscretization - 2
                        fValue = CType(data.Rows(nGene)("Bound" & CStr(nLevel)), Single)
                        If (bLong = True) Then
                            mafGridLong(CType(data.Rows(nGene)("ID"), Integer) - 1, nLevel) = fValue
                        Else
                            mafGridShort(CType(data.Rows(nGene)("ID"), Integer) - 1, nLevel) = fValue
                        End If
                    Next nLevel
                End If
            Next nGene

            data.Dispose()
            data = Nothing

            cn.Close()
            cn.Dispose()
            cn = Nothing

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNative)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, False)
        End Try

    End Sub

    ''' <summary>
    ''' Builds readable summaries of the long and short runs and of the sample date range. Every
    ''' output is ByRef. The existence overload sets bLong and bShort first, and those flags decide
    ''' which summary sections are built.
    ''' </summary>
    Public Sub CheckKBs(ByVal dEndDate As Date, ByRef bLong As Boolean, ByRef bShort As Boolean, ByRef bSamples As Boolean, _
                            ByRef sLongInfo As String, ByRef sShortInfo As String, ByRef sDataInfo As String)

        Const ROUTINE As String = "CheckKBs"

        Dim sNative As String = ""

        Dim nIterL As Integer
        Dim nIterS As Integer
        Dim afFitnessL() As Single
        Dim afFitnessS() As Single
        Dim afSignalsL() As Integer
        Dim afSignalsS() As Integer
        Dim dStartDate As Date
        Dim dEndDataDate As Date
        Dim fFitnessL As Single
        Dim fFitnessS As Single
        Dim nSignalsL As Integer
        Dim nSignalsS As Integer

        Try

            Dim nSamples As Integer
            Dim dbKB As dao.Database
            Dim oIni As CIni

            oIni = New CIni(msPath, msName)

            'First, check if the tables are there
            CheckKBs(bLong, bShort, bSamples)

            'Then check if there are any candidates (take the last run)
            GetNoOfIterations(True, dEndDate, nIterL)
            ' An array of nIterL + 1 entries lets GetInfo fill indexes up to nIterL, and the last
            ' entry is read as the final run. For example, nIterL = 12 reads index 12. With no
            ' iterations, fitness and rule count stay 0.
            If (nIterL > 0) Then
                ReDim afFitnessL(nIterL)
                ReDim afSignalsL(nIterL)
                GetInfo(True, dEndDate, afFitnessL, afSignalsL)
                fFitnessL = afFitnessL(nIterL)
                nSignalsL = afSignalsL(nIterL)
            End If
            GetNoOfIterations(False, dEndDate, nIterS)
            If (nIterS > 0) Then
                ReDim afFitnessS(nIterS)
                ReDim afSignalsS(nIterS)
                GetInfo(False, dEndDate, afFitnessS, afSignalsS)
                fFitnessS = afFitnessS(nIterS)
                nSignalsS = afSignalsS(nIterS)
            End If

            ' The database is opened through DAO, not exclusively and read-only, because the run
            ' date comes from the LastUpdated property of the info table's TableDef.
            dbKB = goDBEngine().OpenDatabase(msPath, False, True)

            If (bLong = True) Then
                sLongInfo = TL("A Genetic Algorithm for longs was run on %1.", _
                    CStr(dbKB.TableDefs(msName & LONG_INFO_TABLE).LastUpdated)) & vbCrLf

                ' Fitness is rounded to five decimals and shown followed by a percent sign.
                sLongInfo = sLongInfo & TL("Number of Iterations: ") & NumericToUS(nIterL) & ". " & vbCrLf & TL("Final fitness: ") & _
                    NumericToUS(Math.Round(fFitnessL, 5)) & " %. " & vbCrLf & TL("Total number of rules found: ") & NumericToUS(nSignalsL) & ". " & vbCrLf

                ' The sample count comes from the INI "Samples" section and is shown only when it
                ' is positive.
                nSamples = oIni.LoadData("Samples", "NumLong", 0)
                If (nSamples > 0) Then
                    sLongInfo = sLongInfo & TL("Number of collected samples: ") & nSamples & ". " & vbCrLf
                End If
            End If

            If (bShort = True) Then
                sShortInfo = TL("A Genetic Algorithm for shorts was run on %1.", _
                    CStr(dbKB.TableDefs(msName & SHORT_INFO_TABLE).LastUpdated)) & vbCrLf

                sShortInfo = sShortInfo & TL("Number of Iterations: ") & NumericToUS(nIterS) & ". " & vbCrLf & TL("Final fitness: ") & _
                    NumericToUS(Math.Round(fFitnessS, 5)) & " %. " & vbCrLf & TL("Total number of rules found: ") & NumericToUS(nSignalsS) & ". " & vbCrLf

                nSamples = oIni.LoadData("Samples", "NumShort", 0)
                If (nSamples > 0) Then
                    sShortInfo = sShortInfo & TL("Number of collected samples: ") & nSamples & ". " & vbCrLf
                End If
            End If

            dbKB.Close()

            ' The defaults are today for the start date and a fixed early date for the end date.
            ' The range line below therefore appears only when both keys were stored with values
            ' past those defaults.
            dStartDate = oIni.LoadData("Samples", "StartDate", Today())
            dEndDataDate = oIni.LoadData("Samples", "EndDate", #1/1/1970#)

            oIni.Dispose()

            If (bLong Or bShort) Then
                If (dStartDate < Today() And dEndDataDate > #1/1/1970#) Then
                    sDataInfo = vbCrLf & TL("Data Collection Date Range: ") & CStr(dStartDate) & " to " & CStr(dEndDataDate) & "."
                    ' When only the short section exists, five line breaks are placed before the
                    ' range text.
                    If (bLong = False) Then
                        sDataInfo = vbCrLf & vbCrLf & vbCrLf & vbCrLf & vbCrLf & sDataInfo
                    End If
                End If
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNative)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, False)
        End Try

    End Sub

    ''' <summary>
    ''' Sets each flag from whether the table exists: the long and short flags from the rules
    ''' tables, and the samples flag from DATA_TABLE. If an error is filtered and logged, the flags
    ''' keep whatever values had already been assigned.
    ''' </summary>
    Public Sub CheckKBs(ByRef bLong As Boolean, ByRef bShort As Boolean, ByRef bSamples As Boolean)

        Const ROUTINE As String = "CheckKBs"

        Dim sNative As String = ""

        Try

            Dim cn As CADOConnection

            cn = New CADOConnection(KB_CONNECT_START & msPath)

            cn.Open()
            bLong = cn.TableExists(msName & LONG_RULES_TABLE)
            bShort = cn.TableExists(msName & SHORT_RULES_TABLE)
            bSamples = cn.TableExists(msName & DATA_TABLE)
            cn.Close()
            cn.Dispose()
            cn = Nothing

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNative)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, False)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the training bar count and, for each side that has a rules table, the number of
    ''' rules and the total of their Hits, restricted by the lookup filter and the disabled-rules
    ''' clause. bLong and bShort are only ever set True here, so callers should reset them
    ''' beforehand.
    ''' </summary>
    Public Sub CheckKBs(ByVal tFilter As TypeGALookup, ByVal dDate As Date, _
                        ByVal sDisabledLong As String, ByVal sDisabledShort As String, _
                        ByRef nTrainBarsCount As Integer, _
                        ByRef bLong As Boolean, ByRef nLongRules As Integer, ByRef nLongSignals As Integer, _
                        ByRef bShort As Boolean, ByRef nShortRules As Integer, ByRef nShortSignals As Integer)

        Const ROUTINE As String = "CheckKBs"

        Dim sNative As String = ""

        Dim data As DataTable
        Dim cn As CADOConnection
        Dim oIni As CIni
        Dim sSQL As String
        Dim sFilter As String
        Dim sTable As String
        Dim nSymbolsCount As Integer

        Try

            oIni = New CIni(msPath, msName)

            cn = New CADOConnection(KB_CONNECT_START & msPath)

            sFilter = GetSQLFilter(tFilter, dDate, False, enuGALookupType.enuPPT)

            ' The INI value is the default. In dynamic mode, when the data table exists, it is
            ' replaced by the distinct symbol count times mnBarsPriorTo. For example, 25 symbols
            ' with mnBarsPriorTo = 200 give 5000.
            nTrainBarsCount = oIni.LoadData("TrainBarsCount", "Value", 0)

            cn.Open()

            If mbDynamic = True Then
                sTable = msName & DATA_TABLE

                ' Distinct symbols are counted through a subquery because Jet SQL has no
                ' COUNT(DISTINCT ...).
                sSQL = "SELECT COUNT(*) AS NumSymbols FROM (SELECT DISTINCT Symbol FROM [" & sTable & "])"
                If cn.TableExists(sTable) Then
                    data = cn.GetDataTable(sSQL, sTable)
                    nSymbolsCount = CType(data.Rows(0)("NumSymbols"), Integer)
                    nTrainBarsCount = nSymbolsCount * mnBarsPriorTo

                    data.Dispose()
                    data = Nothing
                End If
            End If

            oIni.Dispose()

            sTable = msName & LONG_RULES_TABLE
            If (cn.TableExists(sTable)) Then
                sSQL = "SELECT Count(*) As NumRules, Sum(Hits) As NumSignals FROM [" & sTable & "]"
                ' The WHERE clause is combined in three ways: filter AND disabled clause when both
                ' exist, whichever one is non-empty when only one exists, and no WHERE at all when
                ' both are empty.
                If (sFilter.Length > 0) Then
                    sSQL = sSQL & " WHERE " & sFilter
                    If (sDisabledLong.Length > 0) Then
                        sSQL = sSQL & " AND " & sDisabledLong
                    End If
                ElseIf (sDisabledLong.Length > 0) Then
                    sSQL = sSQL & " WHERE " & sDisabledLong
                End If
                data = cn.GetDataTable(sSQL, sTable)
                bLong = True
                nLongRules = CType(data.Rows(0)("NumRules"), Integer)
                ' SUM over zero matching rows gives Null, so NumSignals is read only when at least
                ' one rule matched. Otherwise the count is set to 0.
                If (nLongRules > 0) Then
                    nLongSignals = CType(data.Rows(0)("NumSignals"), Integer)
                Else
                    nLongSignals = 0
                End If
                data.Dispose()
                data = Nothing
            End If

            sTable = msName & SHORT_RULES_TABLE
            If (cn.TableExists(sTable)) Then
                sSQL = "SELECT Count(*) As NumRules, Sum(Hits) As NumSignals FROM [" & sTable & "]"
                If (sFilter.Length > 0) Then
                    sSQL = sSQL & " WHERE " & sFilter
                    If (sDisabledShort.Length > 0) Then
                        sSQL = sSQL & " AND " & sDisabledShort
                    End If
                ElseIf (sDisabledShort.Length > 0) Then
                    sSQL = sSQL & " WHERE " & sDisabledShort
                End If
                data = cn.GetDataTable(sSQL, sTable)
                bShort = True
                nShortRules = CType(data.Rows(0)("NumRules"), Integer)
                ' Same handling as the long side: a Null sum from zero matching short rules
                ' becomes 0.
                If (nShortRules > 0) Then
                    nShortSignals = CType(data.Rows(0)("NumSignals"), Integer)
                Else
                    nShortSignals = 0
                End If
                data.Dispose()
                data = Nothing
            End If

            cn.Close()
            cn.Dispose()
            cn = Nothing

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNative)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, False)
        End Try

    End Sub

#End Region 'Private Functions

End Class
