Option Strict On
Option Explicit On

''' <summary>
''' Error and message log of the program: lines go to ERROR_LOG under the program folder, which is
''' started afresh once it grows past LIMITLOGSIZE bytes.
''' </summary>
Public Module modOTError

    ''' <summary>
    ''' Exception filter of every Catch: True lets the Catch take the exception. There is no native
    ''' information to add under the managed runtime, so sNativeInfo is left empty.
    ''' </summary>
    Public Function FilterNativeException(ByVal pExceptionPointers As IntPtr, ByRef sNativeInfo As String) As Boolean
        sNativeInfo = String.Empty
        Return True
    End Function

    ''' <summary>
    ''' Writes the error to the log and, when bShow is set, shows it.
    ''' </summary>
    Public Function LogError(ByVal ex As Exception, ByVal nNumber As Integer, ByVal sDescription As String, ByVal sStack As String, ByVal bShow As Boolean) As MsgBoxResult
        Log("ERROR " & nNumber & ": " & sDescription & vbCrLf & ex.ToString & vbCrLf & sStack)
        If bShow Then
            Return MsgBox(sDescription, MsgBoxStyle.Exclamation, PRODUCT_NAME_FULL_SHORT)
        End If
        Return MsgBoxResult.Ok
    End Function

    Public Sub Log(ByVal sMsg As String)
        Try
            Dim sFile As String = System.IO.Path.Combine(AppPath(), ERROR_LOG.Replace("\"c, System.IO.Path.DirectorySeparatorChar))
            System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(sFile))
            If System.IO.File.Exists(sFile) AndAlso New System.IO.FileInfo(sFile).Length > LIMITLOGSIZE Then
                System.IO.File.Delete(sFile)
            End If
            System.IO.File.AppendAllText(sFile, Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & sMsg & vbCrLf)
        Catch ex As System.IO.IOException
            ' The log can't be written (folder read-only or file locked): the message is dropped.
        Catch ex As UnauthorizedAccessException
        End Try
    End Sub

End Module
