Imports System.IO

Imports Xunit

Public Class ErrorLogTests

    Private Class FilteredTestException
        Inherits Exception
    End Class

    ''' <summary>
    ''' A unique folder per test instance keeps tests from reading each other's log.
    ''' </summary>
    Private ReadOnly sDir As String = Path.Combine(Path.GetTempPath(), "drasadex-" & Guid.NewGuid().ToString("N"))

    ' As the program's start does, the error log is set up before the code that catches runs.
    Public Sub New()
        ' The log name is relative to sDir, so the entry lands in sDir\Logs\Test.log, which is
        ' read back below.
        modOTError.InitError(sDir, "Logs\Test.log")
    End Sub

    <Fact>
    Public Sub LogErrorWritesTheEntryToTheLogFile()
        Dim sNative As String = String.Empty
        Try
            Throw New InvalidOperationException("disk on fire")
        Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNative)
            ' The native information that the filter put in sNative is appended to the managed
            ' stack trace in the log entry.
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNative, False)
        End Try
        Dim sLog As String = File.ReadAllText(Path.Combine(sDir, "Logs", "Test.log"))
        Assert.Contains("disk on fire", sLog)
        Assert.Contains("System.InvalidOperationException", sLog)
        ' The flag stays set after LogError until ResetError clears it.
        Assert.True(modOTError.ErrorOccurred())
        modOTError.ResetError()
        Assert.False(modOTError.ErrorOccurred())
    End Sub

    <Fact>
    Public Sub FilteredExceptionPassesTheCatchFilter()
        Dim sNative As String = String.Empty
        Dim sCaughtBy As String = ""
        ' For a registered type name, FilterNativeException returns False, so that exception skips
        ' the inner Catch and reaches the outer one, while ArgumentException is caught by the
        ' filtered Catch.
        modOTError.AddFilterException("FilteredTestException")
        For Each oEx As Exception In {New FilteredTestException(), New ArgumentException()}
            Try
                Try
                    Throw oEx
                Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNative)
                    sCaughtBy &= "filter:" & ex.GetType().Name & ";"
                End Try
            Catch ex As Exception
                sCaughtBy &= "outer:" & ex.GetType().Name & ";"
            End Try
        Next
        Assert.Equal("outer:FilteredTestException;filter:ArgumentException;", sCaughtBy)
    End Sub

End Class
