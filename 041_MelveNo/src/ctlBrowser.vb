' Wraps a browser control in a COM-visible base user control so a host can load HTML into it, size
' and place it, and send clicked links to the shell. Each public method forwards to the base class
' or the browser. Exceptions are caught only when the native-exception filter accepts them, and
' are logged instead of rethrown. Any navigation other than about:blank is cancelled and, if it is
' an absolute http, https or mailto URI, opened externally.
Option Explicit On

<Microsoft.VisualBasic.ComClass("539F205B-241E-4B44-A941-F5E17D3BB00A", "34C1A8A6-F644-464C-8A73-31581C96A339", "098B5552-3A36-45E9-9A37-4078B99947D1")> _
<Security.SecuritySafeCritical()> _
<Security.Permissions.PermissionSet(Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
Public Class ctlBrowser
    Inherits DrasaDex.ctlVB6UserControlBase

    Public Overloads Sub Dispose()
        Dim sNativeInfo As String = String.Empty
        Try

            MyBase.Dispose()

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
            ' Reached only when the filter returns True after being given the native exception
            ' pointers and sNativeInfo, whose text is appended to the logged stack trace.
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    Public Overloads Sub Initialize(ByVal hWndParent As IntPtr)
        Dim sNativeInfo As String = String.Empty
        Try

            MyBase.Initialize(hWndParent)

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    Public Sub SetContent(ByVal sHTML As String)
        Dim sNativeInfo As String = String.Empty
        Try

            ' Assigning DocumentText navigates the browser to about:blank, which the Navigating
            ' handler lets through.
            wbBrowser.DocumentText = sHTML

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    Public Overloads Sub SetPosition(ByVal nLeft As Integer, ByVal nTop As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer)
        Dim sNativeInfo As String = String.Empty
        Try

            ' Each value is divided by 15 and rounded to the nearest integer, e.g. 1507 gives
            ' 100.47, so 100.
            MyBase.SetPosition(CInt(nLeft / 15), CInt(nTop / 15), CInt(nWidth / 15), CInt(nHeight / 15))

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    Private Sub wbBrowser_Navigating(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs) Handles wbBrowser.Navigating
        Dim sNativeInfo As String = String.Empty
        Try
            Dim lURL As String

            lURL = e.Url.ToString

            'Allow used to navigate within help document
            If lURL = "about:blank" Then Exit Sub

            ' Every other navigation is cancelled, so the loaded content stays shown. The code
            ' below only decides whether to open the target outside the control.
            e.Cancel = True

            If lURL.StartsWith("about:") Then
                ' Strips the six-character about: prefix so a prefixed http link becomes a plain
                ' http URL.
                lURL = lURL.Remove(0, 6)
            End If

            Dim oUri As System.Uri = Nothing
            ' Anything not absolute, or with another scheme such as file, is silently dropped.
            If System.Uri.TryCreate(lURL, System.UriKind.Absolute, oUri) AndAlso _
               (oUri.Scheme = System.Uri.UriSchemeHttp OrElse _
                oUri.Scheme = System.Uri.UriSchemeHttps OrElse _
                oUri.Scheme = System.Uri.UriSchemeMailto) Then
                System.Diagnostics.Process.Start(oUri.AbsoluteUri)
            End If

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
            ' Passes True as the last argument, where the other methods pass False.
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

End Class
