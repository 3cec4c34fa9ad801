' Validates the layout of a Jet/Access strategy database against the settings held by this class,
' and exposes those settings as properties backed by private fields. ValidateGATables opens an OLE
' DB connection to msPath and calls CheckKBs to get three flags that pick which table groups to
' inspect. For each chosen table it checks column names and types, primary keys and column counts,
' and folds every result into one flag; any failure raises a schema error. Table names are msName
' followed by a suffix constant, and mnDiscretization and mbDynamic change the expected columns,
' so Name, Path, Discretization and Dynamic must be set before validation runs. The getters only
' return their field, and the setters assign without checking the value.
Imports DrasaDex.modOTError
Imports OTUtility2016.CADOConnection
'-------------------------------------------------------------------------------
' CGeneticAlgorithm
'
' Class used for storing and evaluating the data per genetic algorithm.
'-------------------------------------------------------------------------------

Imports System.IO
Imports OTUtility2016
Imports DrasaDex
Imports System.Runtime.Serialization
Imports System.Runtime.InteropServices

Imports System.Data.Common
Imports System.Data.OleDb
Imports OTReportingEngine2016

Partial Public Class CGeneticAlgorithm
    Implements ISerializable


    ''' <summary>
    ''' Checks the data table for nGenes "Gene" columns, and the long and short rules tables for
    ''' nLongGenes and nShortGenes of them. The three counts are independent, so each must match the
    ''' table it describes.
    ''' </summary>
    Public Sub ValidateGATables(ByVal nGenes As Integer, ByVal nLongGenes As Integer, ByVal nShortGenes As Integer)
        Const sPROC_NAME As String = C_MODULE & ".ValidateGATables"
        ' Filled with native exception details by FilterNativeException inside the Catch filter,
        ' then added to the logged stack text.
        Dim sTMP As String = String.Empty

#If Not DEBUG Then
        ' The Try exists only in non-DEBUG builds; in DEBUG builds any exception, including the
        ' schema error raised below, goes straight to the caller.
        Try
#End If
        ' All three flags start False; a table group below is inspected only when CheckKBs leaves
        ' its flag True, so a table not reported by CheckKBs is never opened or checked.
        Dim bGAL As Boolean, bGAS As Boolean, bData As Boolean

        ' Starts True and is combined with every check through And. Visual Basic's And does not
        ' short-circuit, so every check still runs after the first failure and the method always
        ' reports on the full schema.
        Dim bOK As Boolean = True
        Dim i As Integer
        Dim nCols As Integer

        ' Jet 4.0 provider with Data Source taken from msPath. An empty or wrong path shows up as
        ' a failure in Open, not in the schema checks.
        Dim con As CADOConnection = New CADOConnection("Provider=""Microsoft.Jet.OLEDB.4.0"";Jet OLEDB:Engine Type=5;Jet OLEDB:Compact Without Replica Repair=False;Jet OLEDB:Create System Database=False;Jet OLEDB:Database Locking Mode=1;Jet OLEDB:Don't Copy Locale on Compact=False;Jet OLEDB:Encrypt Database=False;Jet OLEDB:Global Bulk Transactions=1;Jet OLEDB:Global Partial Bulk Ops=2;Jet OLEDB:Registry Path=;Jet OLEDB:SFP=False;Jet OLEDB:System database=;Extended Properties=;Mode=Share Deny None;Persist Security Info=False;Data Source=" & msPath)

        ' CheckKBs runs before Open, so it cannot depend on this connection being open.
        Call CheckKBs(bGAL, bGAS, bData)

        con.Open()

        ' Data table: 18 fixed columns keyed on Rec, followed by the gene columns. Unlike every
        ' other table here, its total column count is not checked.
        If bData Then
            bOK = bOK And con.FieldTypeCheck(msName & DATA_TABLE, "Rec", OleDbType.Integer)
            bOK = bOK And con.FieldTypeCheck(msName & DATA_TABLE, "Symbol", OleDbType.WChar, 255)
            bOK = bOK And con.FieldTypeCheck(msName & DATA_TABLE, "Date", OleDbType.Date)
            bOK = bOK And con.FieldTypeCheck(msName & DATA_TABLE, "BarsInTradeLong", OleDbType.Integer)
            bOK = bOK And con.FieldTypeCheck(msName & DATA_TABLE, "ProfitLong", OleDbType.Double)
            bOK = bOK And con.FieldTypeCheck(msName & DATA_TABLE, "APRLong", OleDbType.Double)
            bOK = bOK And con.FieldTypeCheck(msName & DATA_TABLE, "SNRLong", OleDbType.Double)
            bOK = bOK And con.FieldTypeCheck(msName & DATA_TABLE, "WildersRiskLong", OleDbType.Double)
            bOK = bOK And con.FieldTypeCheck(msName & DATA_TABLE, "ExcursionLong", OleDbType.Double)
            bOK = bOK And con.FieldTypeCheck(msName & DATA_TABLE, "VBATargetLong", OleDbType.Double)
            bOK = bOK And con.FieldTypeCheck(msName & DATA_TABLE, "BarsInTradeShort", OleDbType.Integer)
            bOK = bOK And con.FieldTypeCheck(msName & DATA_TABLE, "ProfitShort", OleDbType.Double)
            bOK = bOK And con.FieldTypeCheck(msName & DATA_TABLE, "APRShort", OleDbType.Double)
            bOK = bOK And con.FieldTypeCheck(msName & DATA_TABLE, "SNRShort", OleDbType.Double)
            bOK = bOK And con.FieldTypeCheck(msName & DATA_TABLE, "WildersRiskShort", OleDbType.Double)
            bOK = bOK And con.FieldTypeCheck(msName & DATA_TABLE, "ExcursionShort", OleDbType.Double)
            bOK = bOK And con.FieldTypeCheck(msName & DATA_TABLE, "VBATargetShort", OleDbType.Double)
            bOK = bOK And con.FieldTypeCheck(msName & DATA_TABLE, "SignalType", OleDbType.Integer)
            ' Gene columns are numbered from 1. With nGenes = 3 the checks cover Gene1, Gene2 and
            ' Gene3; with nGenes = 0 the loop does not run. Here they are Double, while the rules
            ' tables below expect Integer gene columns.
            For i = 1 To nGenes
                bOK = bOK And con.FieldTypeCheck(msName & DATA_TABLE, "Gene" & CStr(i), OleDbType.Double)
            Next
            bOK = bOK And con.PrimaryKeyCheck(msName & DATA_TABLE, New String() {"Rec"})
        End If
        ' Long grid table: ID and Type, an optional Date, and one Bound column for each boundary
        ' between discretization levels.
        If bGAL Then
            bOK = bOK And con.FieldTypeCheck(msName & LONG_GRID_TABLE, "ID", OleDbType.Integer) And _
                  con.FieldTypeCheck(msName & LONG_GRID_TABLE, "Type", OleDbType.Integer)
            ' Dynamic layouts add a Date column and skip the primary key check on ID. Switching
            ' Dynamic therefore changes both the expected columns and the key rule.
            If mbDynamic Then
                bOK = bOK And con.FieldTypeCheck(msName & LONG_GRID_TABLE, "Date", OleDbType.Date)
            End If
            ' A discretization of d needs d - 1 boundaries, named Bound0 to Bound(d-2). For d = 5
            ' the checks cover Bound0 to Bound3; for d = 1 or less the loop does not run.
            For i = 0 To mnDiscretization - 2
                bOK = bOK And con.FieldTypeCheck(msName & LONG_GRID_TABLE, "Bound" & CStr(i), OleDbType.Double)
            Next i
            If Not mbDynamic Then
                bOK = bOK And con.PrimaryKeyCheck(msName & LONG_GRID_TABLE, New String() {"ID"})
            End If
            ' Expected width is the boundaries plus ID and Type. For d = 5 that is 4 + 2 = 6
            ' columns, or 7 once the Date column of a dynamic layout is added. Any extra column
            ' fails the count check.
            nCols = mnDiscretization - 1 + 2
            If mbDynamic Then nCols += 1
            bOK = bOK And con.NumFieldCheck(msName & LONG_GRID_TABLE, nCols)
        End If
        ' Short grid table follows exactly the same rules as the long grid, under its own table
        ' suffix.
        If bGAS Then
            bOK = bOK And con.FieldTypeCheck(msName & SHORT_GRID_TABLE, "ID", OleDbType.Integer) And _
                  con.FieldTypeCheck(msName & SHORT_GRID_TABLE, "Type", OleDbType.Integer)
            If mbDynamic Then
                bOK = bOK And con.FieldTypeCheck(msName & SHORT_GRID_TABLE, "Date", OleDbType.Date)
            End If
            For i = 0 To mnDiscretization - 2
                bOK = bOK And con.FieldTypeCheck(msName & SHORT_GRID_TABLE, "Bound" & CStr(i), OleDbType.Double)
            Next i
            If Not mbDynamic Then
                bOK = bOK And con.PrimaryKeyCheck(msName & SHORT_GRID_TABLE, New String() {"ID"})
            End If
            nCols = mnDiscretization - 1 + 2
            If mbDynamic Then nCols += 1
            bOK = bOK And con.NumFieldCheck(msName & SHORT_GRID_TABLE, nCols)
        End If
        ' Long rules table: 13 fixed statistic columns, then the gene columns. These checks sit
        ' under the bGAL flag, together with the long info table checks below.
        If bGAL Then
            bOK = bOK And _
                    con.FieldTypeCheck(msName & LONG_RULES_TABLE, "ID", OleDbType.Integer) And _
                    con.FieldTypeCheck(msName & LONG_RULES_TABLE, "Fitness", OleDbType.Double) And _
                    con.FieldTypeCheck(msName & LONG_RULES_TABLE, "Hits", OleDbType.Integer) And _
                    con.FieldTypeCheck(msName & LONG_RULES_TABLE, "StDeviation", OleDbType.Double) And _
                    con.FieldTypeCheck(msName & LONG_RULES_TABLE, "Profit", OleDbType.Double) And _
                    con.FieldTypeCheck(msName & LONG_RULES_TABLE, "APR", OleDbType.Double) And _
                    con.FieldTypeCheck(msName & LONG_RULES_TABLE, "SNR", OleDbType.Double) And _
                    con.FieldTypeCheck(msName & LONG_RULES_TABLE, "WildersRisk", OleDbType.Double) And _
                    con.FieldTypeCheck(msName & LONG_RULES_TABLE, "HitRate", OleDbType.Double) And _
                    con.FieldTypeCheck(msName & LONG_RULES_TABLE, "AvgBarsInTrade", OleDbType.Double) And _
                    con.FieldTypeCheck(msName & LONG_RULES_TABLE, "Excursion", OleDbType.Double) And _
                    con.FieldTypeCheck(msName & LONG_RULES_TABLE, "NumActiveGenes", OleDbType.Integer) And _
                    con.FieldTypeCheck(msName & LONG_RULES_TABLE, "Uniqueness", OleDbType.Double)
            ' Dynamic layouts add Date and StartDate to the rules table.
            If mbDynamic Then
                bOK = bOK And _
                        con.FieldTypeCheck(msName & LONG_RULES_TABLE, "Date", OleDbType.Date) And _
                        con.FieldTypeCheck(msName & LONG_RULES_TABLE, "StartDate", OleDbType.Date)
            End If
            ' Rules gene columns must be Integer, numbered Gene1 to Gene(nLongGenes).
            For i = 1 To nLongGenes
                bOK = bOK And con.FieldTypeCheck(msName & LONG_RULES_TABLE, "Gene" & CStr(i), OleDbType.Integer)
            Next
            ' ID is checked as the primary key only in static layouts, as with the grid tables.
            If Not mbDynamic Then
                bOK = bOK And con.PrimaryKeyCheck(msName & LONG_RULES_TABLE, New String() {"ID"})
            End If
            ' Expected width is 13 fixed columns plus the genes, plus 2 for a dynamic layout. For
            ' nLongGenes = 10: static expects 23 columns, dynamic 25.
            nCols = nLongGenes + 13
            If mbDynamic Then nCols += 2
            bOK = bOK And con.NumFieldCheck(msName & LONG_RULES_TABLE, nCols)

            ' Long info table: Iteration, AvgFitness and RulesFound, plus Date in a dynamic
            ' layout. That gives 3 or 4 columns in total.
            bOK = bOK And _
                    con.FieldTypeCheck(msName & LONG_INFO_TABLE, "Iteration", OleDbType.Integer) And _
                    con.FieldTypeCheck(msName & LONG_INFO_TABLE, "AvgFitness", OleDbType.Double) And _
                    con.FieldTypeCheck(msName & LONG_INFO_TABLE, "RulesFound", OleDbType.Integer)
            If mbDynamic Then
                bOK = bOK And con.FieldTypeCheck(msName & LONG_INFO_TABLE, "Date", OleDbType.Date)
            End If
            ' Iteration is checked as the primary key only when the layout is not dynamic.
            If Not mbDynamic Then
                bOK = bOK And con.PrimaryKeyCheck(msName & LONG_INFO_TABLE, New String() {"Iteration"})
            End If
            nCols = 3
            If mbDynamic Then nCols += 1
            bOK = bOK And con.NumFieldCheck(msName & LONG_INFO_TABLE, nCols)
        End If
        ' Short rules and short info tables follow the long rules and info tables column for
        ' column, sized by nShortGenes instead.
        If bGAS Then
            bOK = bOK And _
                    con.FieldTypeCheck(msName & SHORT_RULES_TABLE, "ID", OleDbType.Integer) And _
                    con.FieldTypeCheck(msName & SHORT_RULES_TABLE, "Fitness", OleDbType.Double) And _
                    con.FieldTypeCheck(msName & SHORT_RULES_TABLE, "Hits", OleDbType.Integer) And _
                    con.FieldTypeCheck(msName & SHORT_RULES_TABLE, "StDeviation", OleDbType.Double) And _
                    con.FieldTypeCheck(msName & SHORT_RULES_TABLE, "Profit", OleDbType.Double) And _
                    con.FieldTypeCheck(msName & SHORT_RULES_TABLE, "APR", OleDbType.Double) And _
                    con.FieldTypeCheck(msName & SHORT_RULES_TABLE, "SNR", OleDbType.Double) And _
                    con.FieldTypeCheck(msName & SHORT_RULES_TABLE, "WildersRisk", OleDbType.Double) And _
                    con.FieldTypeCheck(msName & SHORT_RULES_TABLE, "HitRate", OleDbType.Double) And _
                    con.FieldTypeCheck(msName & SHORT_RULES_TABLE, "AvgBarsInTrade", OleDbType.Double) And _
                    con.FieldTypeCheck(msName & SHORT_RULES_TABLE, "Excursion", OleDbType.Double) And _
                    con.FieldTypeCheck(msName & SHORT_RULES_TABLE, "NumActiveGenes", OleDbType.Integer) And _
                    con.FieldTypeCheck(msName & SHORT_RULES_TABLE, "Uniqueness", OleDbType.Double)
            If mbDynamic Then
                bOK = bOK And _
                        con.FieldTypeCheck(msName & SHORT_RULES_TABLE, "Date", OleDbType.Date) And _
                        con.FieldTypeCheck(msName & SHORT_RULES_TABLE, "StartDate", OleDbType.Date)
            End If
            For i = 1 To nShortGenes
                bOK = bOK And con.FieldTypeCheck(msName & SHORT_RULES_TABLE, "Gene" & CStr(i), OleDbType.Integer)
            Next
            If Not mbDynamic Then
                bOK = bOK And con.PrimaryKeyCheck(msName & SHORT_RULES_TABLE, New String() {"ID"})
            End If
            ' Same width rule as the long rules table: with nShortGenes = 8, static expects 21
            ' columns and dynamic 23.
            nCols = nShortGenes + 13
            If mbDynamic Then nCols += 2
            bOK = bOK And con.NumFieldCheck(msName & SHORT_RULES_TABLE, nCols)

            bOK = bOK And _
                    con.FieldTypeCheck(msName & SHORT_INFO_TABLE, "Iteration", OleDbType.Integer) And _
                    con.FieldTypeCheck(msName & SHORT_INFO_TABLE, "AvgFitness", OleDbType.Double) And _
                    con.FieldTypeCheck(msName & SHORT_INFO_TABLE, "RulesFound", OleDbType.Integer)
            If mbDynamic Then
                bOK = bOK And con.FieldTypeCheck(msName & SHORT_INFO_TABLE, "Date", OleDbType.Date)
            End If
            If Not mbDynamic Then
                bOK = bOK And con.PrimaryKeyCheck(msName & SHORT_INFO_TABLE, New String() {"Iteration"})
            End If
            nCols = 3
            If mbDynamic Then nCols += 1
            bOK = bOK And con.NumFieldCheck(msName & SHORT_INFO_TABLE, nCols)
        End If

        ' The connection is closed and disposed before the schema error is raised, so a failed
        ' validation does not leave it open.
        con.Close()
        con.Dispose()

        ' In non-DEBUG builds this raised error passes through the Catch filter below. Whether the
        ' caller sees it or it is only logged depends on what FilterNativeException returns.
        If Not (bOK) Then
            Err.Raise(-1, "CBlockGASignals.ValidateTables", "The strategy database has an incorrect schema, and cannot be loaded!")
        End If

#If Not DEBUG Then
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTMP)
            ' Logs the managed stack trace with the native details gathered into sTMP, passing
            ' False as the final LogError argument.
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTMP, False)
        End Try
#End If

    End Sub


    ''' <summary>
    ''' msName is the prefix of every table name checked in ValidateGATables. Changing it points
    ''' validation at a different set of tables in the same database.
    ''' </summary>
    Public Property Name() As String
        Get
            Const sPROC_NAME As String = C_MODULE & ".Name[Get]"
            Dim sTMP As String = String.Empty

#If Not DEBUG Then
            ' Same pattern as every getter here: in non-DEBUG builds an exception the filter
            ' accepts is logged. The getter then ends without a Return, so it yields the type's
            ' default value.
            Try
#End If
            Return msName
#If Not DEBUG Then
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTMP)
                Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTMP, False)
            End Try
#End If
        End Get
        Set(ByVal Value As String)
            Const sPROC_NAME As String = C_MODULE & ".Name[Set]"

            ' The setter stores the value as given; no length or content check is made.
            msName = Value
        End Set
    End Property

    ''' <summary>
    ''' Gene count stored as a Short, so it is limited to the Short range.
    ''' </summary>
    Public Property Genes() As Short
        Get
            Const sPROC_NAME As String = C_MODULE & ".Genes[Get]"
            Dim sTMP As String = String.Empty

#If Not DEBUG Then
            Try
#End If
            Return mnNumGenes
#If Not DEBUG Then
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTMP)
                Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTMP, False)
            End Try
#End If
        End Get
        Set(ByVal Value As Short)
            Const sPROC_NAME As String = C_MODULE & ".Genes[Set]"

            ' Stored without a range check, so zero or negative values are kept as given.
            mnNumGenes = Value
        End Set
    End Property

    ''' <summary>
    ''' Number of rules, also a Short, stored as given without a range check.
    ''' </summary>
    Public Property NoOfRules() As Short
        Get
            Const sPROC_NAME As String = C_MODULE & ".NoOfRules[Get]"
            Dim sTMP As String = String.Empty

#If Not DEBUG Then
            Try
#End If
            Return mnNoOfRules
#If Not DEBUG Then
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTMP)
                Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTMP, False)
            End Try
#End If
        End Get
        Set(ByVal Value As Short)
            Const sPROC_NAME As String = C_MODULE & ".NoOfRules[Set]"

            mnNoOfRules = Value
        End Set
    End Property

    ''' <summary>
    ''' Sets how many levels the grid tables are built for: a value of d makes ValidateGATables
    ''' expect d - 1 Bound columns in each grid table.
    ''' </summary>
    Public Property Discretization() As Short
        Get
            Const sPROC_NAME As String = C_MODULE & ".Discretization[Get]"
            Dim sTMP As String = String.Empty

#If Not DEBUG Then
            Try
#End If
            Return mnDiscretization
#If Not DEBUG Then
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTMP)
                Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTMP, False)
            End Try
#End If
        End Get
        Set(ByVal Value As Short)
            Const sPROC_NAME As String = C_MODULE & ".Discretization[Set]"

            ' No minimum is enforced here. A value of 1 or less makes the grid checks expect no
            ' Bound columns, only ID, Type and any Date column.
            mnDiscretization = Value
        End Set
    End Property

    ''' <summary>
    ''' Boolean flag stored in mbManual; nothing in this class reads it.
    ''' </summary>
    Public Property Manual() As Boolean
        Get
            Const sPROC_NAME As String = C_MODULE & ".Manual[Get]"
            Dim sTMP As String = String.Empty

#If Not DEBUG Then
            Try
#End If
            Return mbManual
#If Not DEBUG Then
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTMP)
                Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTMP, False)
            End Try
#End If
        End Get
        Set(ByVal Value As Boolean)
            Const sPROC_NAME As String = C_MODULE & ".Manual[Set]"

            mbManual = Value
        End Set
    End Property

    ''' <summary>
    ''' Population size as a Short, so values above 32767 cannot be stored.
    ''' </summary>
    Public Property PopulationSize() As Short
        Get
            Const sPROC_NAME As String = C_MODULE & ".PopulationSize[Get]"
            Dim sTMP As String = String.Empty

#If Not DEBUG Then
            Try
#End If
            Return mnPopulationSize
#If Not DEBUG Then
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTMP)
                Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTMP, False)
            End Try
#End If
        End Get
        Set(ByVal Value As Short)
            Const sPROC_NAME As String = C_MODULE & ".PopulationSize[Set]"

            mnPopulationSize = Value
        End Set
    End Property

    ''' <summary>
    ''' Iteration count as an Integer, stored without a range check.
    ''' </summary>
    Public Property Iterations() As Integer
        Get
            Const sPROC_NAME As String = C_MODULE & ".Iterations[Get]"
            Dim sTMP As String = String.Empty

#If Not DEBUG Then
            Try
#End If
            Return mnIterations
#If Not DEBUG Then
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTMP)
                Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTMP, False)
            End Try
#End If
        End Get
        Set(ByVal Value As Integer)
            Const sPROC_NAME As String = C_MODULE & ".Iterations[Set]"

            mnIterations = Value
        End Set
    End Property

    ''' <summary>
    ''' Although its name reads like an action, this is an Integer setting stored in mnReinitialize,
    ''' with no check on its value.
    ''' </summary>
    Public Property Reinitialize() As Integer
        Get
            Const sPROC_NAME As String = C_MODULE & ".Reinitialize[Get]"
            Dim sTMP As String = String.Empty

#If Not DEBUG Then
            Try
#End If
            Return mnReinitialize
#If Not DEBUG Then
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTMP)
                Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTMP, False)
            End Try
#End If
        End Get
        Set(ByVal Value As Integer)
            Const sPROC_NAME As String = C_MODULE & ".Reinitialize[Set]"

            mnReinitialize = Value
        End Set
    End Property

    ''' <summary>
    ''' msPath becomes the Jet Data Source in ValidateGATables, so it must name the strategy
    ''' database file before validation is called.
    ''' </summary>
    Public Property Path() As String
        Get
            Const sPROC_NAME As String = C_MODULE & ".Path[Get]"
            Dim sTMP As String = String.Empty

#If Not DEBUG Then
            Try
#End If
            Return msPath
#If Not DEBUG Then
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTMP)
                Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTMP, False)
            End Try
#End If
        End Get
        Set(ByVal Value As String)
            Const sPROC_NAME As String = C_MODULE & ".Path[Set]"

            ' Stored as given; a wrong path is only detected when the connection is opened.
            msPath = Value
        End Set
    End Property

    ''' <summary>
    ''' Value of the enuRunFor enumeration, stored in mnRunFor.
    ''' </summary>
    Public Property RunFor() As enuRunFor
        Get
            Const sPROC_NAME As String = C_MODULE & ".RunFor[Get]"
            Dim sTMP As String = String.Empty

#If Not DEBUG Then
            Try
#End If
            Return mnRunFor
#If Not DEBUG Then
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTMP)
                Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTMP, False)
            End Try
#End If
        End Get
        Set(ByVal Value As enuRunFor)
            Const sPROC_NAME As String = C_MODULE & ".RunFor[Set]"

            ' The setter does not check that Value is a defined member of enuRunFor.
            mnRunFor = Value
        End Set
    End Property

    ''' <summary>
    ''' mbDynamic decides the validated layout: extra Date (and StartDate) columns, and no primary
    ''' key checks on the grid, rules and info tables.
    ''' </summary>
    Public Property [Dynamic]() As Boolean
        Get
            Const sPROC_NAME As String = C_MODULE & ".Dynamic[Get]"
            Dim sTMP As String = String.Empty

#If Not DEBUG Then
            Try
#End If
            Return mbDynamic
#If Not DEBUG Then
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTMP)
                Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTMP, False)
            End Try
#End If
        End Get
        Set(ByVal Value As Boolean)
            Const sPROC_NAME As String = C_MODULE & ".Dynamic[Set]"

            ' Setting this after the tables have been created with the other layout makes
            ' ValidateGATables report a schema error.
            mbDynamic = Value
        End Set
    End Property

    ''' <summary>
    ''' Value of enuDynamicStepType, stored in mnDynamicStep; schema validation does not use it.
    ''' </summary>
    Public Property DynamicStep() As enuDynamicStepType
        Get
            Const sPROC_NAME As String = C_MODULE & ".DynamicStep[Get]"
            Dim sTMP As String = String.Empty

#If Not DEBUG Then
            Try
#End If
            Return mnDynamicStep
#If Not DEBUG Then
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTMP)
                Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTMP, False)
            End Try
#End If
        End Get
        Set(ByVal Value As enuDynamicStepType)
            Const sPROC_NAME As String = C_MODULE & ".DynamicStep[Set]"

            mnDynamicStep = Value
        End Set
    End Property

    ''' <summary>
    ''' Boolean flag stored in mbDontCare; the code shown here never reads it.
    ''' </summary>
    Public Property DontCare() As Boolean
        Get
            Const sPROC_NAME As String = C_MODULE & ".DontCare[Get]"
            Dim sTMP As String = String.Empty

#If Not DEBUG Then
            Try
#End If
            Return mbDontCare
#If Not DEBUG Then
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTMP)
                Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTMP, False)
            End Try
#End If
        End Get
        Set(ByVal Value As Boolean)
            Const sPROC_NAME As String = C_MODULE & ".DontCare[Set]"

            mbDontCare = Value
        End Set
    End Property

    ''' <summary>
    ''' Boolean flag stored in mbAutomatic; like the other flags, it does not change the validated
    ''' schema.
    ''' </summary>
    Public Property Automatic() As Boolean
        Get
            Const sPROC_NAME As String = C_MODULE & ".Automatic[Get]"
            Dim sTMP As String = String.Empty

#If Not DEBUG Then
            Try
#End If
            Return mbAutomatic
#If Not DEBUG Then
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTMP)
                Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTMP, False)
            End Try
#End If
        End Get
        Set(ByVal Value As Boolean)
            Const sPROC_NAME As String = C_MODULE & ".Automatic[Set]"

            mbAutomatic = Value
        End Set
    End Property

End Class
