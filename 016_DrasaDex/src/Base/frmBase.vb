' Base of the program's forms: on loading, a form sets up its own components and then translates its texts.
Public Class frmBase
    Inherits System.Windows.Forms.Form

    ' Mouse pointer codes and the cursors they stand for (index = code, Nothing = no own cursor).
    Private Shared ReadOnly maCursors() As Cursor = {Cursors.Default, Cursors.Arrow, Cursors.Cross, Cursors.IBeam, Cursors.Arrow, Cursors.SizeAll, Cursors.SizeNESW, Cursors.SizeNS, Cursors.SizeNWSE, Cursors.SizeWE, Cursors.UpArrow, Cursors.WaitCursor, Cursors.No, Cursors.AppStarting, Cursors.Help, Cursors.SizeAll}

    Protected Overridable Sub InitializeNSComponents()
    End Sub

    ' Sets every text of the form in the user's language; each form overrides it with its own texts.
    Protected Overridable Sub TranslateForm()
        Text = TL(Text)
    End Sub

    ' Lets a test run the form's translation without showing it.
    Public Sub TestTranslation()
        TranslateForm()
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        InitializeNSComponents()
        TranslateForm()
        MyBase.OnLoad(e)
    End Sub

    Public Shared Function ConvertMousePointerToCursor(ByVal nMousePointer As enuMousePointers) As Cursor
        If nMousePointer >= 0 AndAlso nMousePointer < maCursors.Length Then Return maCursors(nMousePointer)
        Return Cursors.Default
    End Function

    ' The code of a standard cursor; any other cursor is a custom one.
    Public Shared Function ConvertCursorToMousePointer(ByVal oCursor As Cursor) As enuMousePointers
        If oCursor Is Nothing Then Return enuMousePointers.enuDefault
        Dim n As Integer = Array.IndexOf(maCursors, oCursor)
        Return If(n < 0, enuMousePointers.enuCustom, CType(n, enuMousePointers))
    End Function

End Class
