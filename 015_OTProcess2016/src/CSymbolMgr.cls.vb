' Keeps a registry of live symbol objects and a cache of recordset field-name lists for the whole
' process. Symbols are added one at a time, removed singly or by matching identity fields, and
' told as a group to release or acquire their focus list. RecordsetFields fills the cache lazily
' on first request per recordset and symbol type, and ResetFields empties it so later calls
' rebuild from the current recordset. Errors are logged rather than raised, so failed calls return
' defaults such as 0 or Nothing.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports DrasaDex
<Microsoft.VisualBasic.ComClass("699A9D6D-D71B-494D-BC3F-95F976C47539", "DF2F5A11-E8A5-4339-BF53-09843A4AD8CE")> _
Partial Public Class CSymbolMgr

    ' Symbols Manager

    Private mcolFields As SortedList(Of String, String) ' list of the field items in each recordset

    Public Sub New()
        MyBase.New()

        ' Both collections exist from construction on, so the Nothing checks below only matter if
        ' mcolSymbols is later cleared to Nothing.
        mcolSymbols = New List(Of CSymbol)
        mcolFields = New SortedList(Of String, String)

    End Sub

    Public Sub ResetFields()
        Const sPROC As String = "ResetFields"

        Dim sNativeInfo As String = String.Empty

        Try

            mcolFields.Clear()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Sub

    Public Sub AddSymbolObjectReference(ByVal oSymbol As CSymbol)
        Const sPROC As String = "AddSymbolObjectReference"

        Try

            If mcolSymbols Is Nothing Then Exit Sub
            ' Contains compares with Equals, so an object already held is not registered twice.
            If mcolSymbols.Contains(oSymbol) Then Exit Sub

            mcolSymbols.Add(oSymbol)

        Catch ex As Exception
            LogError(ex, Err.Number, Err.Description, ex.StackTrace)
        End Try

    End Sub

    Public Sub RemoveAllSymbolObjectReferences(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As DrasaDex.enuSymbolType)
        Const sPROC As String = "RemoveAllSymbolObjectReferences"

        Try

            If mcolSymbols Is Nothing Then Exit Sub

            ' Matches are gathered first and removed in a second loop, because removing from a
            ' List inside its own For Each throws InvalidOperationException.
            Dim oSmbList As New List(Of CSymbol)
            Dim oSmb As CSymbol

            For Each oSmb In mcolSymbols
                ' And does not short-circuit, so all four properties are read for every symbol,
                ' and a symbol is taken only when all four match.
                If oSmb.Symbol = sSymbol And oSmb.Country = sCountry And oSmb.Exchange = sExchange And oSmb.SymType = nSymbolType Then
                    oSmbList.Add(oSmb)
                End If
            Next

            For Each oSmb In oSmbList
                ' A non-empty Symbol here is treated as a symbol still in use, which is logged
                ' before it is disposed anyway.
                If oSmb.Symbol <> String.Empty Then
                    Log("CSymbolsMgr.RemoveAllSymbolObjectReferences: Symbol {0} still open.", sSymbol)
                End If
                oSmb.Dispose()
                RemoveSymbolObjectReference(oSmb)
            Next

        Catch ex As Exception
            LogError(ex, Err.Number, Err.Description, ex.StackTrace)
        End Try

    End Sub

    Public Sub RemoveSymbolObjectReference(ByVal oSymbol As CSymbol)
        Const sPROC As String = "RemoveSymbolObjectReference"

        Try

            If mcolSymbols Is Nothing Then Exit Sub

            ' List.Remove drops only the first matching entry and does nothing if the object is
            ' absent.
            mcolSymbols.Remove(oSymbol)

        Catch ex As Exception
            LogError(ex, Err.Number, Err.Description, ex.StackTrace)
        End Try

    End Sub

    Public Sub SymbolsReleaseFocusList()
        Const sPROC As String = "SymbolsReleaseFocusList"

        Dim oSmb As CSymbol

        Try

            ' If mcolSymbols were Nothing, building the copy would throw ArgumentNullException,
            ' which is caught and logged.
            For Each oSmb In New List(Of CSymbol)(mcolSymbols) ' done like this b/c if a symbol joins the pane group, it will force this list to drop the pane object from the collection in iterations
                oSmb.ReleaseFocusList()
            Next

        Catch ex As Exception
            LogError(ex, Err.Number, Err.Description, ex.StackTrace)
        End Try

    End Sub

    Public Sub SymbolsAcquireFocusList()
        Const sPROC As String = "SymbolsAcquireFocusList"

        Dim oSmb As CSymbol

        Try

            For Each oSmb In New List(Of CSymbol)(mcolSymbols)
                oSmb.AcquireFocusList()
            Next

        Catch ex As Exception
            LogError(ex, Err.Number, Err.Description, ex.StackTrace)
        End Try

    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Const sPROC As String = "Count"

            Try

                ' If the read fails, the exception is logged and the property returns 0.
                Count = mcolSymbols.Count

            Catch ex As Exception
                LogError(ex, Err.Number, Err.Description, ex.StackTrace)
            End Try

        End Get
    End Property

    Public Function SymbolStackTrace() As String
        Const sPROC As String = "SymbolStackTrace"

        Try

            Dim sTrace As String = ""
            Dim i As Integer
            Dim oSymbol As CSymbol

            For i = 0 To mcolSymbols.Count - 1
                oSymbol = mcolSymbols.Item(i)
                ' For a symbol "ABC" each block starts with "--- ABC ---...", followed by its
                ' stored trace or " Stacktrace - Nothing" and a blank line.
                sTrace &= "--- " & oSymbol.Symbol & " ---------------------------------------" & ControlChars.CrLf
                If oSymbol.moStackTrace Is Nothing Then
                    sTrace &= " Stacktrace - Nothing" & ControlChars.CrLf & ControlChars.CrLf
                Else
                    sTrace &= oSymbol.moStackTrace.ToString & ControlChars.CrLf & ControlChars.CrLf
                End If
            Next i

            Return sTrace

        Catch ex As Exception
            ' After a logged error the function returns Nothing, not a partial trace.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace)
        End Try

    End Function

    Public Function RecordsetFields(ByVal rs As dao.Recordset, ByVal nSymbolType As DrasaDex.enuSymbolType) As String
        Const sPROC As String = "RecordsetFields"

        Dim sNativeInfo As String = String.Empty

        Try

            Dim sKey As String
            Dim sFields As String

            ' The key joins the recordset name and the enum name, e.g. recordset "Daily" with type
            ' Stock gives "Daily;Stock", so one recordset can cache separate entries per symbol
            ' type.
            sKey = rs.Name & ";" & nSymbolType.ToString()

            If mcolFields.ContainsKey(sKey) = True Then
                RecordsetFields = mcolFields.Item(sKey)
            Else
                sFields = RecordsetSearchString(rs)
                mcolFields.Add(sKey, sFields)
                RecordsetFields = sFields
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    Private Function RecordsetSearchString(ByVal rs As dao.Recordset) As String
        Const sPROC As String = "RecordsetSearchString"

        Dim i As Integer
        Dim sRecordset As String

        If Not rs Is Nothing Then
            For i = 0 To rs.Fields.Count - 1
                ' For fields Date and Close the loop gives "|DATE|CLOSE" and the line after adds
                ' the closing pipe, so a whole name can be found by searching for "|CLOSE|".
                sRecordset = sRecordset & "|" & UCase(rs.Fields(i).Name)
            Next i
            sRecordset = sRecordset & "|"
        End If

        ' A Nothing recordset returns Nothing, and one with no fields returns "|".
        RecordsetSearchString = sRecordset

    End Function

    Friend Sub DumpAllSymbols()

        ' The listing is built only while tracing is on, as "Client.Symbol|" pairs after the
        ' object count.
        If gbTraceData = True Then
            Dim sMsg As String = String.Empty

            Dim oSmb As CSymbol
            For Each oSmb In mcolSymbols
                sMsg &= oSmb.Client & "." & oSmb.Symbol & "|"
            Next
            Log("SymbolsManager usage: {0} symbol objects. {1}", mcolSymbols.Count, sMsg)
        End If

    End Sub

End Class
