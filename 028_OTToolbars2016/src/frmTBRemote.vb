' Lays out and drives a one-row strip of eleven buttons and options, each of which forwards a
' click to goToolbarExecute. The actions are a change back to real mode, viewing the focus list,
' picking a chart span (3, 6, 9 or 12 months, or all), entering long or short, closing a position
' and viewing the portfolio. SizeForm places every control side by side at the current button size
' and fits the form around them. It runs from Load with a default of 17 pixels, and again whenever
' ButtonSize is set. Every handler uses the same filtered Try that logs with native details, and
' the option handlers share mbUser to block nested chart-span calls.
Imports System.Math
Imports Microsoft.VisualBasic.CallType
Imports System.Runtime.InteropServices
Imports DrasaDex
Imports OTUtility2016

' This really isn't a toolbar at all, it is the little box that replaces the main trading screen
' when you change to "Remote Mode"

Friend Class frmTBRemote
    Inherits frmTBBase

    Const TOOLBARNAME As String = "Remote Toolbar" ' Name is used when creating command caption

    Private mnXOffset As Integer
    Private mnYOffset As Integer
    ''' <summary>
    ''' Set only while a ChartMonths call is running and cleared in a Finally, so an exception from
    ''' that call cannot leave every option blocked.
    ''' </summary>
    Private mbUser As Boolean   ' used to debounce radio button CHANGE events when we UNCHECK one after another
    ''' <summary>
    ''' Zero means the form has not been sized yet; Load applies the 17-pixel default only while
    ''' this is still zero, so a ButtonSize assigned before Load is kept.
    ''' </summary>
    Private mnButtonSize As Integer = 0

    Private Sub frmTBRemote_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sNativeInfo As String = String.Empty
        Try
            ' Skipping this when a size is already stored avoids overwriting a ButtonSize set
            ' before the form loaded; setting ButtonSize to 0 beforehand brings back the 17-pixel
            ' default.
            If mnButtonSize = 0 Then
                mnButtonSize = 17
                SizeForm(mnButtonSize)
            End If

            ' Toolbars have no title bar
            lblTitle.Hide()

            ' Toolbars have no close button
            cmdClose.Hide()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            ' Only exceptions for which FilterNativeException returns True are caught, because the
            ' When filter runs before the Catch; all others propagate to the caller. The text left
            ' in sNativeInfo is appended after the managed stack trace.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    Public Overrides ReadOnly Property TBName() As String
        Get
            TBName = TOOLBARNAME
        End Get
    End Property

    Public Property ButtonSize() As Integer
        Get
            ButtonSize = mnButtonSize
        End Get
        Set(ByVal Value As Integer)
            ' The field must be stored before SizeForm runs, because SizeForm reads mnButtonSize
            ' rather than its argument to choose font sizes.
            mnButtonSize = Value
            SizeForm(mnButtonSize)
        End Set
    End Property

    ''' <summary>
    ''' Lays the controls out left to right as squares of nSizePixels, starting 12 pixels from the
    ''' left edge. With 11 controls the width is 12 + 11 × size, so at 17 pixels the form is 199
    ''' wide and 17 high. Any control added to the row must also be given a place here, or it keeps
    ''' its designer position and falls outside the computed width.
    ''' </summary>
    Private Sub SizeForm(ByVal nSizePixels As Integer)
        Dim x As Integer = 12
        Dim y As Integer = 0
        Dim nWidth As Integer = nSizePixels
        Dim nHeight As Integer = nSizePixels
        Dim ctl As Control

        ' The handle label is pinned at (-2, -2), ahead of the 12-pixel offset where the button
        ' row begins.
        lblHandle.Location = New Point(-2, -2)
        SetDescriptionLabel(lblHandle)

        ' Place controls
        cmdRealMode.Location = New Point(x, y)
        cmdRealMode.Size = New Size(nWidth, nHeight)
        x += nWidth

        cmdViewFL.Location = New Point(x, y)
        cmdViewFL.Size = New Size(nWidth, nHeight)
        x += nWidth

        opt3.Location = New Point(x, y)
        opt3.Size = New Size(nWidth, nHeight)
        x += nWidth

        opt6.Location = New Point(x, y)
        opt6.Size = New Size(nWidth, nHeight)
        x += nWidth

        opt9.Location = New Point(x, y)
        opt9.Size = New Size(nWidth, nHeight)
        x += nWidth

        opt12.Location = New Point(x, y)
        opt12.Size = New Size(nWidth, nHeight)
        x += nWidth

        optAll.Location = New Point(x, y)
        optAll.Size = New Size(nWidth, nHeight)
        x += nWidth

        cmdLong.Location = New Point(x, y)
        cmdLong.Size = New Size(nWidth, nHeight)
        x += nWidth

        cmdShort.Location = New Point(x, y)
        cmdShort.Size = New Size(nWidth, nHeight)
        x += nWidth

        cmdExit.Location = New Point(x, y)
        cmdExit.Size = New Size(nWidth, nHeight)
        x += nWidth


        cmdPortfolio.Location = New Point(x, y)
        cmdPortfolio.Size = New Size(nWidth, nHeight)
        x += nWidth

        ' Set Width/Height of Form
        Me.Width = x
        ' The form is exactly one button tall, and x now holds the right edge of the last button,
        ' which becomes the form width.
        Me.Height = nHeight

        ' Only the form's top-level controls are visited. Each gets a new bold font in its
        ' existing family, sized from the stored button size through TIIf with the test
        ' mnButtonSize > 20: 12 or 10 points for CheckBoxes, 10 or 8 for everything else.
        For Each ctl In Me.Controls
            If TypeOf ctl Is CheckBox Then
                ctl.Font = New Font(ctl.Font.FontFamily, TIIf(mnButtonSize > 20, 12, 10), FontStyle.Bold)
            Else
                ctl.Font = New Font(ctl.Font.FontFamily, TIIf(mnButtonSize > 20, 10, 8), FontStyle.Bold)
            End If
        Next ctl
    End Sub

    ''' <summary>
    ''' Overridden with an empty body, so the base form's translation step changes no text on this
    ''' strip.
    ''' </summary>
    Protected Overrides Sub TranslateForm()
    End Sub

    Private Sub cmdRealMode_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRealMode.Click
        Dim sNativeInfo As String = String.Empty
        Try
            ' This handler and the other button handlers below follow one pattern: forward to
            ' goToolbarExecute, then call HideFocus. If the forwarded call throws, HideFocus is
            ' skipped and the exception goes to the shared filtered Catch.
            goToolbarExecute.RemoteChangeMode(enuMode.REAL_MODE)

            HideFocus()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    Private Sub cmdViewFL_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdViewFL.Click
        Dim sNativeInfo As String = String.Empty
        Try
            goToolbarExecute.ViewFocuslist()

            HideFocus()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    Private Sub cmdLong_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdLong.Click
        Dim sNativeInfo As String = String.Empty
        Try
            goToolbarExecute.BrokerageEnterLong()

            HideFocus()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    Private Sub cmdShort_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdShort.Click
        Dim sNativeInfo As String = String.Empty
        Try
            goToolbarExecute.BrokerageEnterShort()

            HideFocus()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    Private Sub cmdExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdExit.Click
        Dim sNativeInfo As String = String.Empty
        Try
            goToolbarExecute.BrokerageClosePosition()

            HideFocus()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    Private Sub cmdPortfolio_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPortfolio.Click
        Dim sNativeInfo As String = String.Empty
        Try
            goToolbarExecute.BrokerageViewPortfolio()

            HideFocus()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    Private Sub opt3_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles opt3.CheckedChanged
        Dim sNativeInfo As String = String.Empty
        Try
            ' HideFocus runs before the guard, so it also runs for change events raised while
            ' another option's ChartMonths call is in progress.
            HideFocus()

            ' Exits when this event was raised while some option handler is already inside
            ' ChartMonths. Only the outermost change reaches goToolbarExecute.
            If mbUser = True Then Exit Sub
            Try
                mbUser = True

                ' The handler passes its fixed span whenever a change event gets past the guard;
                ' it does not read the option's Checked state first.
                goToolbarExecute.ChartMonths(3)

            Finally
                mbUser = False
            End Try

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    Private Sub opt6_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles opt6.CheckedChanged
        Dim sNativeInfo As String = String.Empty
        Try
            HideFocus()

            If mbUser = True Then Exit Sub
            Try
                mbUser = True
                ' Same guarded pattern as opt3, with a span of 6.
                goToolbarExecute.ChartMonths(6)
            Finally
                mbUser = False
            End Try

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    Private Sub opt9_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles opt9.CheckedChanged
        Dim sNativeInfo As String = String.Empty
        Try
            HideFocus()

            If mbUser = True Then Exit Sub
            Try
                mbUser = True
                ' Same guarded pattern as opt3, with a span of 9.
                goToolbarExecute.ChartMonths(9)
            Finally
                mbUser = False
            End Try

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    Private Sub opt12_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles opt12.CheckedChanged
        Dim sNativeInfo As String = String.Empty
        Try
            HideFocus()

            If mbUser = True Then Exit Sub
            Try
                mbUser = True
                ' Same guarded pattern as opt3, with a span of 12.
                goToolbarExecute.ChartMonths(12)
            Finally
                mbUser = False
            End Try

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    Private Sub optAll_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optAll.CheckedChanged
        Dim sNativeInfo As String = String.Empty
        Try
            HideFocus()
            If mbUser = True Then Exit Sub
            Try
                mbUser = True
                ' The All option passes -1 in place of a month count. Other values are passed
                ' directly by the 3, 6, 9 and 12 handlers.
                goToolbarExecute.ChartMonths(-1)
            Finally
                mbUser = False
            End Try

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub
End Class
