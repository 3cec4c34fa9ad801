Option Explicit On

' Text styles of the rows an owner-drawn list adds next.
Public Enum enuOwnerDrawn
    ''' <summary>
    ''' enuStyleNormal is 0. It is the style a new list starts with and the one Clear returns to.
    ''' </summary>
    enuStyleNormal
    ''' <summary>
    ''' Rows in this style draw only their caption, flush left; their value is never drawn.
    ''' </summary>
    enmStyleTitle
End Enum

' A read-only list of caption/value rows drawn in two columns; Add(style) sets the style of the rows added after it.
Public Class ctlListBoxOwnerDrawn
    Inherits ListBox

    ''' <summary>
    ''' Each list item is a CRow. Its ToString, caption and value joined by a space, is the text the
    ''' ListBox itself sees for the item.
    ''' </summary>
    Private Class CRow
        Public sCaption As String, sValue As String, nFontStyle As FontStyle, oColor As Color, nStyle As enuOwnerDrawn
        Public Overrides Function ToString() As String
            Return sCaption & " " & sValue
        End Function
    End Class

    ''' <summary>
    ''' The style is stamped onto each row when it is added, so changing it later does not restyle
    ''' rows already in the list.
    ''' </summary>
    Private mnStyle As enuOwnerDrawn = enuOwnerDrawn.enuStyleNormal

    Public Sub New()
        ' OwnerDrawFixed gives every row the same height and sends all painting through
        ' OnDrawItem.
        DrawMode = DrawMode.OwnerDrawFixed
        ' SelectionMode.None keeps the list read-only, since no row can be selected.
        SelectionMode = SelectionMode.None
    End Sub

    Public Overloads Sub Add(ByVal nStyle As enuOwnerDrawn)
        mnStyle = nStyle
    End Sub

    Public Overloads Sub Add(ByVal sCaption As String, ByVal sValue As String, Optional ByVal nFontStyle As FontStyle = FontStyle.Regular, Optional ByVal oColor As Color = Nothing)
        ' An omitted colour arrives as Color.Empty, so the row takes the list's ForeColor as it is
        ' at the moment of adding.
        Items.Add(New CRow With {.sCaption = sCaption, .sValue = sValue, .nFontStyle = nFontStyle, .oColor = If(oColor.IsEmpty, ForeColor, oColor), .nStyle = mnStyle})
    End Sub

    Public Sub Clear()
        Items.Clear()
        ' Resetting the style means rows added after Clear are normal until Add(style) is called
        ' again.
        mnStyle = enuOwnerDrawn.enuStyleNormal
    End Sub

    Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
        e.DrawBackground()
        ' The background is painted before this check, so an invalid index still leaves a blank
        ' row rather than stale pixels.
        If e.Index < 0 OrElse e.Index >= Items.Count Then Exit Sub
        Dim oRow As CRow = DirectCast(Items(e.Index), CRow)
        Using oFont As New Font(Font, oRow.nFontStyle), oBrush As New SolidBrush(oRow.oColor)
            If oRow.nStyle = enuOwnerDrawn.enmStyleTitle Then
                e.Graphics.DrawString(oRow.sCaption, oFont, oBrush, e.Bounds.X, e.Bounds.Y)
            Else
                e.Graphics.DrawString(oRow.sCaption, oFont, oBrush, e.Bounds.X + 8, e.Bounds.Y)
                ' Values start at the row's horizontal middle. For a 200-pixel-wide row, captions
                ' start at X+8 and values at X+100, so a long caption runs under its value.
                e.Graphics.DrawString(oRow.sValue, oFont, oBrush, e.Bounds.X + e.Bounds.Width \ 2, e.Bounds.Y)
            End If
        End Using
    End Sub

End Class
