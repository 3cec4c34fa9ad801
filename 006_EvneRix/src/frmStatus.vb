Option Strict On
Option Explicit On

Imports System.Windows
Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.Win32
Imports System.Diagnostics
Imports System.Collections
Imports Microsoft.VisualBasic

Imports DrasaDex.modOTError
Imports DrasaDex.modProjectErrors
Imports DrasaDex.modSharedMemoryIPC
Imports DrasaDex.modProjectDefinitions
Imports DrasaDex.modOTDebug


Partial Public Class frmStatus
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' This is True only when the app is really exiting. While it is False, closing the form just
    ''' hides it.
    ''' </summary>
    Private mbClosing As Boolean
    Private moEngine As CStoreEngine

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' This runs the default My.Forms instance, so the handlers below all act on that one form. The error log (whose
    ''' module serves the Catch filters) is set up first.
    ''' </summary>
    <STAThread()>
    Public Shared Shadows Sub Main()
        InitError(AppDomain.CurrentDomain.BaseDirectory, "Logs\" & PROJECT_NAMESPACE & ".log")
        System.Windows.Forms.Application.Run(My.Forms.frmStatus)
    End Sub

    Private Sub frmStatus_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Const lProcId As Long = 2559
        
        Dim bFilterNativeError As Boolean
        Dim sFilterStack As String = ""

        Try
            Me.Text = "EvneRix"

            ' The tray tooltip copies the caption set just above, so set the caption first.
            NotifyIcon.Text = Me.Text
            NotifyIcon.ContextMenu = ContextMenuPopup
            ' Once the form has loaded, TimerStatus ticks every 10000 ms, which is 10 seconds.
            TimerStatus.Enabled = True
            moEngine = New CStoreEngine
            moEngine.Initialize()

        Catch ex As Exception When FilterNativeException(GetExceptionPointers(), sFilterStack) = True
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sFilterStack, True)
        End Try

    End Sub


    Private Sub frmStatus_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Const lProcId As Long = 2561
        
        Dim bFilterNativeError As Boolean
        Dim sFilterStack As String = ""

        Try

            'Set cancel to true so that form will not close until end process from system tray is called
            If Me.mbClosing Then
                'The app is closing
                NotifyIcon.Visible = False

                ' The icon is hidden and disposed so that it does not stay in the tray after the
                ' process ends.
                NotifyIcon.Dispose()
                If moEngine IsNot Nothing Then moEngine.Dispose1()
            Else
                ' Cancelling keeps the process alive in the tray, and only mbClosing lets a close
                ' go through.
                e.Cancel = True

                'Hide the program form when the user attempts to close the program
                Me.Hide()
                ' This keeps the tray menu label in step with the hidden window.
                mnuShow.Text = "Show"
            End If

        Catch ex As Exception When FilterNativeException(GetExceptionPointers(), sFilterStack) = True
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sFilterStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' Message 17 is answered yes here without raising Closing, so the session may end and nothing
    ''' is released yet. Message 22 sets mbClosing and closes only when the session is ending. That
    ''' message still goes on to the base handler afterwards.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        If m.Msg = 17 Then
            m.Result = New IntPtr(1)
            Return
        ElseIf m.Msg = 22 Then
            If m.WParam <> IntPtr.Zero Then
                mbClosing = True
                Me.Close()
            End If
        End If

        MyBase.WndProc(m)
    End Sub

    Private Sub frmStatus_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Const lProcId As Long = 2564
        
        Dim bFilterNativeError As Boolean
        Dim sFilterStack As String = ""

        Try
        Catch ex As Exception When FilterNativeException(GetExceptionPointers(), sFilterStack) = True
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sFilterStack, True)
        End Try
    End Sub

    Private Sub TimerStatus_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerStatus.Tick
        Const lProcId As Long = 2565
        
        Dim bFilterNativeError As Boolean
        Dim sFilterStack As String = ""

        Try

        Catch ex As Exception When FilterNativeException(GetExceptionPointers(), sFilterStack) = True
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sFilterStack, True)
        End Try
    End Sub

#Region "System Tray Reaction"

    ''' <summary>
    ''' A double-click always restores, centres and focuses the window, whatever its state, and
    ''' relabels the menu to Hide.
    ''' </summary>
    Private Sub NotifyIcon_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NotifyIcon.DoubleClick
        Const lProcId As Long = 2558
        
        Dim bFilterNativeError As Boolean
        Dim sFilterStack As String = ""

        Try

            WindowState = FormWindowState.Normal
            CenterToScreen()
            Me.Show()
            Activate()
            mnuShow.Text = "Hide"

        Catch ex As Exception When FilterNativeException(GetExceptionPointers(), sFilterStack) = True
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sFilterStack, True)
        End Try
    End Sub


    ''' <summary>
    ''' The flag must be set before Close, or the Closing handler will cancel the close and hide the
    ''' form.
    ''' </summary>
    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Const lProcId As Long = 2560
        
        Dim bFilterNativeError As Boolean
        Dim sFilterStack As String = ""

        Try

            mbClosing = True
            Me.Close()

        Catch ex As Exception When FilterNativeException(GetExceptionPointers(), sFilterStack) = True
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sFilterStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' This toggles on WindowState and visibility. A Minimized or hidden form is restored and shown,
    ''' and any other state is minimized.
    ''' </summary>
    Private Sub mnuShow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuShow.Click
        Const lProcId As Long = 2563
        
        Dim bFilterNativeError As Boolean
        Dim sFilterStack As String = ""

        Try

            If WindowState = FormWindowState.Minimized OrElse Not Me.Visible Then
                WindowState = FormWindowState.Normal
                Me.Activate()
                CenterToScreen()
                Me.Show()
                mnuShow.Text = "Hide"
            Else
                WindowState = FormWindowState.Minimized
                mnuShow.Text = "Show"
            End If

        Catch ex As Exception When FilterNativeException(GetExceptionPointers(), sFilterStack) = True
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sFilterStack, True)
        End Try
    End Sub

#End Region

End Class
