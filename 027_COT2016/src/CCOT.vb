Option Explicit On

' The Commitments-of-Traders database (Database\cot32.otd): a table Symbols (Symbol, Name, Exchange) and
' one table a symbol with its weekly reports (Date and the long and short positions of the commercial,
' non-commercial and non-reportable traders).
Public Class CCOT
    Implements IDisposable

    Private Const SYMBOLS_TABLE As String = "Symbols"
    Private Const REPORT_FIELDS As String = "[Date] DATETIME PRIMARY KEY, [CommercialLong] DOUBLE, [CommercialShort] DOUBLE, [NonCommercialLong] DOUBLE, [NonCommercialShort] DOUBLE, [NonReportableLong] DOUBLE, [NonReportableShort] DOUBLE"

    Private msPath As String

    ' Opens the database (False when it is missing or read-only) and reads its symbol list.
    Public Function Initialize(ByVal sPath As String) As Boolean
        If Not IO.File.Exists(sPath) OrElse (IO.File.GetAttributes(sPath) And IO.FileAttributes.ReadOnly) <> 0 Then Return False
        Dispose()
        msPath = sPath
        gcnnADO = New CADOConnection("Data Source=" & sPath)
        gdtSymbolsDataTable = gcnnADO.GetDataTable("SELECT * FROM [" & SYMBOLS_TABLE & "] ORDER BY [Symbol]", SYMBOLS_TABLE)
        Return True
    End Function

    ' Gives each listed symbol its report table when it has none yet.
    Public Sub AddMissingReportTables()
        For Each oRow As DataRow In gdtSymbolsDataTable.Rows
            Dim sSymbol As String = CStr(oRow(0))
            If InStr(sSymbol, "]") = 0 AndAlso Not gcnnADO.TableExists(sSymbol) Then gcnnADO.ExecuteNonQuery("CREATE TABLE [" & sSymbol & "] (" & REPORT_FIELDS & ")")
        Next
    End Sub

    ' Adds the reports of Database\COT\<symbol>.csv (a line a week: date and the six positions) that the
    ' symbol's table lacks.
    Public Sub Update()
        Dim sFolder As String = IO.Path.Combine(IO.Path.GetDirectoryName(msPath), "COT")
        AddMissingReportTables()
        For Each oRow As DataRow In gdtSymbolsDataTable.Rows
            Dim sSymbol As String = CStr(oRow(0))
            Dim sFile As String = IO.Path.Combine(sFolder, sSymbol & ".csv")
            If InStr(sSymbol, "]") = 0 AndAlso IO.File.Exists(sFile) Then
                For Each sLine As String In IO.File.ReadAllLines(sFile)
                    Dim asField() As String = sLine.Split(","c)
                    Dim dDate As Date
                    If asField.Length = 7 AndAlso Date.TryParse(asField(0), Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dDate) Then
                        gcnnADO.Execute("PARAMETERS pDate DateTime, p1 Double, p2 Double, p3 Double, p4 Double, p5 Double, p6 Double; INSERT INTO [" & sSymbol & "] SELECT pDate, p1, p2, p3, p4, p5, p6 WHERE NOT EXISTS (SELECT 1 FROM [" & sSymbol & "] WHERE [Date] = pDate)", dDate, Val(asField(1)), Val(asField(2)), Val(asField(3)), Val(asField(4)), Val(asField(5)), Val(asField(6)))
                    End If
                Next
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If gcnnADO IsNot Nothing Then gcnnADO.Close()
        gcnnADO = Nothing
    End Sub

End Class
