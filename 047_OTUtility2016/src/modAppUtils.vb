Option Explicit On

' Where the program runs from, its name, and small form and file-name helpers.
Public Module modAppUtils

    ' A combo/list box entry: the text shown and the value it stands for.
    Public Class ListItem
        Public oData As Object
        Public sCaption As String
        Public Sub New(ByVal vData As Object, ByVal sItemText As String)
            oData = vData
            sCaption = sItemText
        End Sub
        Public Overrides Function ToString() As String
            Return sCaption
        End Function
    End Class

    ' The program's folder, without a trailing separator.
    Public Function AppPath() As String
        Return AppDomain.CurrentDomain.BaseDirectory.TrimEnd("\"c, "/"c)
    End Function

    Public Function AppName() As String
        Return DrasaDex.PRODUCT_NAME_FULL
    End Function

    Public Function FileExists(ByVal sFile As String) As Boolean
        Return Not String.IsNullOrEmpty(sFile) AndAlso IO.File.Exists(sFile)
    End Function

    ' Height a form of the given border style adds above and below its client area.
    Public Function GetCaptionHeight(ByVal nBorderStyle As FormBorderStyle) As Integer
        Select Case nBorderStyle
            Case FormBorderStyle.None : Return 0
            Case FormBorderStyle.FixedToolWindow, FormBorderStyle.SizableToolWindow : Return SystemInformation.ToolWindowCaptionHeight + 2 * SystemInformation.FixedFrameBorderSize.Height
            Case FormBorderStyle.Sizable : Return SystemInformation.CaptionHeight + 2 * SystemInformation.FrameBorderSize.Height
            Case Else : Return SystemInformation.CaptionHeight + 2 * SystemInformation.FixedFrameBorderSize.Height
        End Select
    End Function

    ' False when sName is empty or holds one of \/:?*"<>|, a control character or one of
    ' sMoreInvalid; sError then says why.
    Public Function ValidFileName(ByVal sName As String, ByVal sMoreInvalid As String, ByRef sError As String) As Boolean
        If String.IsNullOrEmpty(sName) OrElse sName.Trim.Length = 0 Then sError = "The name is empty." : Return False
        For Each c As Char In sName
            If "\/:?*""<>|".IndexOf(c) >= 0 OrElse Char.IsControl(c) OrElse (Not String.IsNullOrEmpty(sMoreInvalid) AndAlso sMoreInvalid.IndexOf(c) >= 0) Then
                sError = "The name may not contain '" & c & "'."
                Return False
            End If
        Next
        Return True
    End Function

    ' The name without the characters a file name cannot hold (\ / : ? * " < > |).
    Public Function FileNameFixup(ByVal sName As String) As String
        Return String.Concat(sName.Where(Function(c) "\/:?*""<>|".IndexOf(c) < 0))
    End Function

    ' The name without the characters a table name cannot hold (' " [ ] | ` . ! ;).
    Public Function SafeTableName(ByVal sName As String) As String
        Return String.Concat(sName.Where(Function(c) "'""[]|`.!;".IndexOf(c) < 0))
    End Function

End Module
