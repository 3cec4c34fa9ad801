Option Explicit On

Imports System.IO

' The stored analysis results of one symbol: binary blocks keyed by period, date and name, one file
' each under the symbol's folder.
Public Class CVotingResultBase
    Private ReadOnly msFolder As String

    Public Sub New(ByVal sFolder As String)
        msFolder = sFolder
    End Sub

    Private Function FileName(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal dDate As Date, ByVal sName As String) As String
        Return Path.Combine(msFolder, CInt(nPeriodicity) & "_" & nCompression & "_" & dDate.ToString("yyyyMMddHHmm") & sName & ".bin")
    End Function

    Public Function LoadBinary(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal dDate As Date, ByVal sName As String) As Byte()
        Dim sFile As String = FileName(nPeriodicity, nCompression, dDate, sName)
        If Not File.Exists(sFile) Then Return Nothing
        Return File.ReadAllBytes(sFile)
    End Function

    ' abData may be a stream's whole buffer (zeros after the data); readers stop at their data's end.
    Public Sub SaveBinary(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal dDate As Date, ByVal sName As String, ByVal abData() As Byte)
        Directory.CreateDirectory(msFolder)
        File.WriteAllBytes(FileName(nPeriodicity, nCompression, dDate, sName), abData)
    End Sub
End Class
