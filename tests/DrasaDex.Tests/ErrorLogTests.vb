Imports System.IO

' Mono 6.8 throws NotImplementedException from Marshal.GetExceptionPointers(), so the filters here get IntPtr.Zero.
Imports Xunit

Public Class ErrorLogTests

    Private Class FilteredTestException
        Inherits Exception
    End Class

    <Fact>
    Public Sub LogErrorWritesTheEntryToTheLogFile()
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "drasadex-" & Guid.NewGuid().ToString("N"))
        Dim sNative As String = String.Empty
        modOTError.InitError(sDir, "Logs\Test.log")
        Try
            Throw New InvalidOperationException("disk on fire")
        Catch ex As Exception When modOTError.FilterNativeException(IntPtr.Zero, sNative)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNative, False)
        End Try
        Dim sLog As String = File.ReadAllText(Path.Combine(sDir, "Logs", "Test.log"))
        Assert.Contains("disk on fire", sLog)
        Assert.Contains("System.InvalidOperationException", sLog)
        Assert.True(modOTError.ErrorOccurred())
        modOTError.ResetError()
        Assert.False(modOTError.ErrorOccurred())
    End Sub

    <Fact>
    Public Sub FilteredExceptionPassesTheCatchFilter()
        Dim sNative As String = String.Empty
        Dim sCaughtBy As String = ""
        modOTError.AddFilterException("FilteredTestException")
        For Each oEx As Exception In {New FilteredTestException(), New ArgumentException()}
            Try
                Try
                    Throw oEx
                Catch ex As Exception When modOTError.FilterNativeException(IntPtr.Zero, sNative)
                    sCaughtBy &= "filter:" & ex.GetType().Name & ";"
                End Try
            Catch ex As Exception
                sCaughtBy &= "outer:" & ex.GetType().Name & ";"
            End Try
        Next
        Assert.Equal("outer:FilteredTestException;filter:ArgumentException;", sCaughtBy)
    End Sub

End Class
