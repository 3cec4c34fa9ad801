' A user control that shows one field object as a text label and reports mouse activity on it to
' its owner. Mouse events from the control and from its inner label both go to the same three
' handlers, which re-raise them as the control's own events with the control as sender. Assigning
' Field rebuilds the label's text, colour and font. RowID is only stored for callers, and
' SetSelected shows or hides a single-line border to mark selection.
Imports DrasaDex
Imports OTUtility2016

Public Class ctlFLField

    Public Event FieldMouseMove(ByVal sender As ctlFLField, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event FieldMouseUp(ByVal sender As ctlFLField, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event FieldMouseDown(ByVal sender As ctlFLField, ByVal e As System.Windows.Forms.MouseEventArgs)

    Private moField As CFLField
    ''' <summary>
    ''' Set and read only through RowID; nothing in this control uses the value itself.
    ''' </summary>
    Private mnRowID As Integer

    Private Sub ctlFLField_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim strStack As String = String.Empty

        Try

            ' The handlers are attached here in Load rather than in the constructor, so mouse
            ' events that occur before the control first loads are not forwarded.
            AddHandler Me.MouseDown, AddressOf Me.HandlesMouseDownEvent
            AddHandler Me.MouseMove, AddressOf Me.HandlesMouseMoveEvent
            AddHandler Me.MouseUp, AddressOf Me.HandlesMouseUpEvent

            ' The label covers the control's surface, so its events are routed too. The
            ' MouseEventArgs are passed on unchanged, so for these the coordinates are relative to
            ' the label, not to the control.
            AddHandler Me.lblField.MouseDown, AddressOf Me.HandlesMouseDownEvent
            AddHandler Me.lblField.MouseMove, AddressOf Me.HandlesMouseMoveEvent
            AddHandler Me.lblField.MouseUp, AddressOf Me.HandlesMouseUpEvent

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), strStack)
            ' The When filter runs before the stack unwinds, letting FilterNativeException capture
            ' native stack text into strStack. This block runs only if the filter returns True;
            ' otherwise the exception keeps propagating.
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strStack, True)
        Finally

        End Try
    End Sub

    Private Sub HandlesMouseDownEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim strStack As String = String.Empty

        Try

            ' Me is passed as sender, so listeners get this control whichever of the two sources
            ' produced the event.
            RaiseEvent FieldMouseDown(Me, e)

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), strStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strStack, True)
        Finally

        End Try
    End Sub

    Private Sub HandlesMouseUpEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim strStack As String = String.Empty

        Try

            RaiseEvent FieldMouseUp(Me, e)

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), strStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strStack, True)
        Finally

        End Try
    End Sub

    Private Sub HandlesMouseMoveEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim strStack As String = String.Empty

        Try

            RaiseEvent FieldMouseMove(Me, e)

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), strStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strStack, True)
        Finally

        End Try
    End Sub


    Public Property Field() As CFLField
        Get
            Dim strStack As String = String.Empty

            Try

                Return moField

            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), strStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strStack, False)
            Finally

            End Try

        End Get

        Set(ByVal value As CFLField)
            ' SetLabel reads members of the new value straight away, so the value must not be
            ' Nothing.
            moField = value

            SetLabel()
        End Set
    End Property

    Private Sub SetLabel()
        ' The prefix is followed by a space only when it is non-empty. For example, prefix "Sum"
        ' and column "Amount" give "Sum Amount", while an empty prefix gives just "Amount".
        lblField.Text = modUtility.TIIf(moField.Prefix.Length > 0, moField.Prefix & " ", "") & moField.Column

        If moField.CustomColor Then
            ' The integer is read as packed ARGB, so its high byte sets the alpha.
            lblField.ForeColor = Color.FromArgb(moField.Color)
        Else
            lblField.ForeColor = Color.Black
        End If

        If moField.CustomFont Then
            ' The font keeps its name, and only its size and style change. Bold (1) and Italic (2)
            ' are ORed together, so both flags give 3, and neither gives Regular (0). When
            ' CustomFont is False, the earlier font is left in place.
            lblField.Font = New Font(lblField.Font.Name, moField.FontSize, CType(CInt(IIf(moField.FontBold, FontStyle.Bold, 0)) Or CInt(IIf(moField.FontItalic, FontStyle.Italic, 0)), FontStyle))
        End If

        ' Both controls are invalidated so the new text, colour and font are repainted.
        lblField.Invalidate()
        Me.Invalidate()
    End Sub

    Public Property RowID() As Integer
        Get
            Dim strStack As String = String.Empty

            Try

                Return mnRowID

            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), strStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strStack, False)
            Finally

            End Try

        End Get

        Set(ByVal value As Integer)
            mnRowID = value
        End Set
    End Property

    Public Sub SetSelected(ByVal bSelected As Boolean)
        Dim strStack As String = String.Empty

        Try

            If bSelected Then
                Me.BorderStyle = BorderStyle.FixedSingle
            Else
                Me.BorderStyle = BorderStyle.None
            End If
            ' Refresh repaints at once, so the border change shows without waiting for the next
            ' paint cycle.
            Me.Refresh()

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), strStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strStack, False)
        Finally

        End Try
    End Sub
End Class
