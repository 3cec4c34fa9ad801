Option Explicit On

Imports System.IO
Imports System.Text

' Shared error service: every part logs caught exceptions here (Catch ... When FilterNativeException(...)
' then LogError). The log is a text file under the program's folder (InitError sets it).
Public Module modOTError

    ''' <summary>
    ''' LogError checks both flags and shows no error form while either is set.
    ''' </summary>
    Public gbExitingApplication As Boolean
    Public gbKillingApplication As Boolean

    ''' <summary>
    ''' moLock guards the log path, the error flag, the filter list and the error-form list;
    ''' mbRestartApp is set and read without it.
    ''' </summary>
    Private ReadOnly moLock As New Object
    Private msLogFile As String
    Private mbErrorOccurred As Boolean
    Private mbRestartApp As Boolean
    Private ReadOnly mcolFilters As New List(Of KeyValuePair(Of String, Integer))
    Private ReadOnly mcolErrorForms As New List(Of Form)

    ''' <summary>
    ''' Used as the wildcard error number, so a filter added without nErrorNr matches every error of
    ''' its type.
    ''' </summary>
    Private Const ANY_ERROR As Integer = Integer.MinValue

    ' Mono has no Marshal.GetExceptionPointers (it throws NotImplementedException), and every Catch
    ' filter of the program calls it before FilterNativeException: under Mono it answers IntPtr.Zero.
    Sub New()
        ' Type.GetType finds Mono.Runtime only under Mono; on any other runtime the module
        ' constructor returns and nothing is patched.
        If Type.GetType("Mono.Runtime") Is Nothing Then Return
        ' The prefix is looked up by name as a static non-public method, so renaming
        ' NoExceptionPointers leaves GetMethod returning Nothing.
        Dim oPrefix As New HarmonyLib.HarmonyMethod(GetType(modOTError).GetMethod("NoExceptionPointers", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic))
        Call New HarmonyLib.Harmony("DrasaDex.modOTError").Patch(GetType(Runtime.InteropServices.Marshal).GetMethod("GetExceptionPointers"), oPrefix)
    End Sub

    ''' <summary>
    ''' Harmony fills __result as the patched method's return value and skips the original when the
    ''' prefix returns False.
    ''' </summary>
    Private Function NoExceptionPointers(ByRef __result As IntPtr) As Boolean
        __result = IntPtr.Zero
        Return False
    End Function

    Public ReadOnly Property LogFile() As String
        Get
            ' Without InitError the log defaults to a Logs folder under the program folder, named
            ' after the app domain: App.exe gives Logs/App.log.
            If String.IsNullOrEmpty(msLogFile) Then
                msLogFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Logs", Path.GetFileNameWithoutExtension(AppDomain.CurrentDomain.FriendlyName) & ".log")
            End If
            Return msLogFile
        End Get
    End Property

    Public Sub InitError(ByVal sPath As String, ByVal sLogFileName As String)
        If String.IsNullOrEmpty(sPath) Then sPath = AppDomain.CurrentDomain.BaseDirectory
        ' sLogFileName must not be Nothing; backslashes become the platform separator and leading
        ' separators are trimmed so Path.Combine does not treat it as rooted: on Linux
        ' \Logs\run.log becomes Logs/run.log.
        sLogFileName = sLogFileName.Replace("\"c, Path.DirectorySeparatorChar).TrimStart(Path.DirectorySeparatorChar)
        SyncLock moLock
            msLogFile = Path.Combine(sPath.Replace("\"c, Path.DirectorySeparatorChar), sLogFileName)
            mbErrorOccurred = False
        End SyncLock
    End Sub

    Public Sub AddFilterException(ByVal sExceptionTypeName As String, Optional ByVal nErrorNr As Integer = ANY_ERROR)
        SyncLock moLock
            mcolFilters.Add(New KeyValuePair(Of String, Integer)(sExceptionTypeName, nErrorNr))
        End SyncLock
    End Sub

    ' Catch filter: False lets an exception registered with AddFilterException pass on uncaught;
    ' True catches it and gives the exception details for the log. VB (and the C# callers, through
    ' SetProjectError) hand the exception to Err before the filter runs.
    Public Function FilterNativeException(ByVal pExceptionPointers As IntPtr, ByRef sNativeStack As String) As Boolean
        Dim oEx As Exception = Err.GetException()
        If oEx IsNot Nothing Then
            SyncLock moLock
                For Each oFilter In mcolFilters
                    ' Type names match by short or full name, ignoring case, so ioexception
                    ' matches System.IO.IOException.
                    If String.Equals(oFilter.Key, oEx.GetType().Name, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(oFilter.Key, oEx.GetType().FullName, StringComparison.OrdinalIgnoreCase) Then
                        ' The number matches the filter when it equals either Err.Number or the
                        ' exception's HResult, so a filter can be keyed by either.
                        If oFilter.Value = ANY_ERROR OrElse oFilter.Value = Err.Number OrElse oFilter.Value = oEx.HResult Then Return False
                    End If
                Next
            End SyncLock
            ' Example: an IOException with HResult -2146232800 gives System.IO.IOException
            ' (HRESULT 0x80131620), plus the inner exception on a new line when one exists.
            sNativeStack = oEx.GetType().FullName & " (HRESULT 0x" & oEx.HResult.ToString("X8") & ")" & If(oEx.InnerException Is Nothing, "", vbNewLine & "Inner: " & oEx.InnerException.ToString())
        Else
            sNativeStack = "Exception pointers: 0x" & pExceptionPointers.ToString("X")
        End If
        Return True
    End Function

    Public Function LogError(ByVal ex As Exception, ByVal nErrorNumber As Integer, ByVal sDescription As String, ByVal sStack As String, Optional ByVal bShowMessage As Boolean = False) As MsgBoxResult
        Dim sb As New StringBuilder
        sb.AppendLine(New String("-"c, 80))
        sb.AppendFormat("{0:yyyy-MM-dd HH:mm:ss.fff} ERROR {1}: {2}", Date.Now, nErrorNumber, sDescription).AppendLine()
        If ex IsNot Nothing Then
            sb.AppendFormat("{0}: {1}", ex.GetType().FullName, ex.Message).AppendLine()
            If ex.TargetSite IsNot Nothing Then sb.AppendFormat("Source: {0}.{1}", ex.TargetSite.DeclaringType, ex.TargetSite.Name).AppendLine()
        End If
        sb.AppendLine(sStack)
        SyncLock moLock
            mbErrorOccurred = True
        End SyncLock
        WriteLog(sb.ToString())
        ' Application.MessageLoop is per thread, so the form appears only when LogError runs on a
        ' thread with a running message loop.
        If bShowMessage AndAlso Not gbExitingApplication AndAlso Not gbKillingApplication AndAlso Application.MessageLoop Then ShowErrorForm(sDescription, sb.ToString())
        ' The result is Ok whatever happened, so callers cannot use it to branch.
        Return MsgBoxResult.Ok
    End Function

    Public Sub LogError(ByVal ex As Exception, ByVal nErrorNumber As Integer, ByVal sDescription As String, ByVal bShowMessage As Boolean)
        ' This overload takes the stack from the exception itself, or an empty line when ex is
        ' Nothing.
        LogError(ex, nErrorNumber, sDescription, If(ex Is Nothing, "", ex.StackTrace), bShowMessage)
    End Sub

    Public Sub Log(ByVal sFormat As String, ByVal ParamArray aoArgs() As Object)
        ' With no arguments sFormat is written as is, so braces in it cause no FormatException:
        ' Log("{x}") writes {x}.
        WriteLog(String.Format("{0:yyyy-MM-dd HH:mm:ss.fff} {1}", Date.Now, If(aoArgs Is Nothing OrElse aoArgs.Length = 0, sFormat, String.Format(sFormat, aoArgs))) & vbNewLine)
    End Sub

    Public Sub LogHeader(ByVal sSource As String)
        WriteLog(New String("="c, 80) & vbNewLine & String.Format("{0:yyyy-MM-dd HH:mm:ss} {1}", Date.Now, sSource) & vbNewLine & New String("="c, 80) & vbNewLine)
    End Sub

    Public Sub LogHeader(ByVal sCustomerName As String, ByVal sAppName As String, ByVal sAppDescription As String, ByVal sOSDescription As String, ByVal sVersion As String)
        LogHeader(String.Join(vbNewLine, sAppName & " " & sVersion, sAppDescription, sCustomerName, sOSDescription))
    End Sub

    Public Function ErrorOccurred() As Boolean
        SyncLock moLock
            Return mbErrorOccurred
        End SyncLock
    End Function

    Public Sub ResetError()
        SyncLock moLock
            mbErrorOccurred = False
        End SyncLock
    End Sub

    Public Sub CloseAllErrorForms()
        Dim afrm() As Form
        SyncLock moLock
            ' The list is copied and cleared under the lock but the forms close after it is
            ' released; their FormClosed handlers then remove them from an already empty list,
            ' which does nothing.
            afrm = mcolErrorForms.ToArray()
            mcolErrorForms.Clear()
        End SyncLock
        For Each frm In afrm
            ' A form owned by another thread is closed through BeginInvoke, which posts the close
            ' and does not wait for it.
            If frm.InvokeRequired Then frm.BeginInvoke(New MethodInvoker(AddressOf frm.Close)) Else frm.Close()
        Next
    End Sub

    ' True once the user asked for a restart from an error form.
    Public Function RestartApp() As Boolean
        Return mbRestartApp
    End Function

    Private Sub WriteLog(ByVal sText As String)
        SyncLock moLock
            Try
                Directory.CreateDirectory(Path.GetDirectoryName(LogFile))
                File.AppendAllText(LogFile, sText)
            Catch ex As IOException
                ' I/O and access errors fall back to Trace output; any other exception propagates
                ' to the caller.
                Trace.WriteLine(sText)
            Catch ex As UnauthorizedAccessException
                Trace.WriteLine(sText)
            End Try
        End SyncLock
    End Sub

    Private Sub ShowErrorForm(ByVal sTitle As String, ByVal sText As String)
        Dim frm As New Form With {.Text = sTitle, .Width = 600, .Height = 400, .StartPosition = FormStartPosition.CenterScreen}
        Dim txt As New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .Dock = DockStyle.Fill, .Text = sText}
        Dim pnl As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 36}
        Dim cmdClose As New Button With {.Text = "Close"}
        Dim cmdRestart As New Button With {.Text = "Restart"}
        AddHandler cmdClose.Click, Sub() frm.Close()
        AddHandler cmdRestart.Click, Sub()
                                         ' The restart flag is only set here; CloseAllErrorForms
                                         ' then closes this form along with every other open error
                                         ' form.
                                         mbRestartApp = True
                                         CloseAllErrorForms()
                                     End Sub
        AddHandler frm.FormClosed, Sub()
                                       SyncLock moLock
                                           mcolErrorForms.Remove(frm)
                                       End SyncLock
                                   End Sub
        pnl.Controls.AddRange({cmdClose, cmdRestart})
        frm.Controls.Add(txt)
        frm.Controls.Add(pnl)
        SyncLock moLock
            mcolErrorForms.Add(frm)
        End SyncLock
        frm.Show()
    End Sub

    ' An exception caught where no error number applies (041 frmAddQuickIndicator).
    Public Sub LogException(ByVal ex As Exception, ByVal bShowMessage As Boolean)
        ' ex must not be Nothing: its Message becomes the description and the error number is 0.
        LogError(ex, 0, ex.Message, bShowMessage)
    End Sub

End Module
