Option Explicit On

' The results databases the analysis writes to (CGlobals.goDBResults/goDBResultsDSS) and small
' helpers callers use as modUtility.X.
Public Module modUtility

    Friend moDBResults As dao.Database
    Friend moDBResultsDSS As dao.Database

    ' The results databases as the parts name them unqualified (same as CGlobals.goDBResults/goDBResultsDSS).
    Public Function goDBResults() As dao.Database
        Return moDBResults
    End Function

    Public Function goDBResultsDSS() As dao.Database
        Return moDBResultsDSS
    End Function

    ' A typed IIf: TIIf(n > 0, n, 0).
    Public Function TIIf(Of T)(ByVal bCondition As Boolean, ByVal vTrue As T, ByVal vFalse As T) As T
        Return If(bCondition, vTrue, vFalse)
    End Function

    ' The library's error log is DrasaDex.modOTError's (one per process).
    Public Sub InitError(ByVal sPath As String, ByVal sLogFileName As String)
        DrasaDex.modOTError.InitError(sPath, sLogFileName)
    End Sub

    Public Sub AddFilterException(ByVal sExceptionTypeName As String, Optional ByVal nErrorNr As Integer = -1)
        If nErrorNr = -1 Then DrasaDex.modOTError.AddFilterException(sExceptionTypeName) Else DrasaDex.modOTError.AddFilterException(sExceptionTypeName, nErrorNr)
    End Sub

    Public Function ErrorOccurred() As Boolean
        Return DrasaDex.modOTError.ErrorOccurred()
    End Function

    ' The values as text joined by the separator.
    Public Function ValConcat(ByVal sSeparator As String, ByVal ParamArray avValues() As Object) As String
        Return String.Join(sSeparator, Array.ConvertAll(avValues, Function(v) CStr(v)))
    End Function

    ' Puts oForm inside the window hWndParent (an MDI parent takes it as an MDI child); IntPtr.Zero leaves it on its own.
    Public Sub MakeChildWindow(ByVal oForm As System.Windows.Forms.Form, ByVal hWndParent As IntPtr)
        Dim oParent As System.Windows.Forms.Control = System.Windows.Forms.Control.FromHandle(hWndParent)
        If oParent Is Nothing Then Exit Sub
        If TypeOf oParent Is System.Windows.Forms.Form AndAlso CType(oParent, System.Windows.Forms.Form).IsMdiContainer Then
            oForm.MdiParent = CType(oParent, System.Windows.Forms.Form)
        Else
            oForm.TopLevel = False
            oParent.Controls.Add(oForm)
        End If
    End Sub

    Public Sub ShowTitleBar(ByVal oForm As System.Windows.Forms.Form, ByVal bShow As Boolean)
        oForm.FormBorderStyle = If(bShow, System.Windows.Forms.FormBorderStyle.Sizable, System.Windows.Forms.FormBorderStyle.None)
    End Sub

End Module
