' Wraps a chart control in a child window of the main window and exposes the control's symbol,
' dates, bar counts and periodicity to the rest of the program, directly and through the
' IWindowInfo interface used to move and query windows. Activation, deactivation, loading and
' closing keep three pieces of shared state in step: the global active-chart reference, the main
' window's ChartHasFocus flag and the toolbar's quick-chart symbol. Setters that change what the
' chart shows forward the change to the control and then relist the strategies tree so it matches
' the new range. Handlers and most accessors catch only the exceptions accepted by the
' native-exception filter, and log them with the native details that filter gathers.
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports OTUtility2016
Imports OTToolbars2016

<Microsoft.VisualBasic.ComClass("FD301274-A40E-468E-B82E-B2D25475F662", "DB74C417-A51B-48D4-AF9F-C5D535EE8CB4", "F60F9E2B-E666-4D25-9051-C2DBE3940987")> _
Partial Public Class frmChart
    Implements DrasaDex.IWindowInfo

    ''' <summary>
    ''' Identifier stored and returned through WindowID; nothing in this form assigns it, so it
    ''' keeps whatever value the last caller set, or 0.
    ''' </summary>
    Private mnWindowID As Short
    ''' <summary>
    ''' Becomes True only in the FormClosed handler, after the control has been destructed;
    ''' IsFormClosed reports it to holders of a reference.
    ''' </summary>
    Private mbClosed As Boolean = False
    ''' <summary>
    ''' When False, activation leaves the shared active-chart state alone, while deactivation still
    ''' clears it; it starts as True.
    ''' </summary>
    Private mbRaiseActivateEvent As Boolean = True

    ' A chart is a child window of the main window (as ShowVB6 shows one), tiled and listed there
    Public Sub New()
        InitializeComponent()
        ' If the main window does not exist yet, the chart starts without a parent; ShowVB6
        ' assigns the parent again before showing.
        If gmdiMain IsNot Nothing Then MdiParent = gmdiMain
    End Sub

    ' pass along to ctl
    Private Sub ctlChart_TitleChanged(ByVal sTitle As String) Handles mctlChart.TitleChanged

        ' The same pattern recurs in every member below: sNativeInfo goes to FilterNativeException
        ' inside the When clause, which runs before the stack unwinds, so
        ' Marshal.GetExceptionPointers still describes the failing frame. Only exceptions the
        ' filter accepts are caught and logged with that text appended; any others propagate to
        ' the caller.
        Dim sNativeInfo As String = String.Empty
        Try
            ' The control box is refreshed along with the caption, so in simulation mode the
            ' caption buttons stay hidden after every title change.
            Text = sTitle
            ShowMinMaxButton(goGlobals.Mode <> DrasaDex.enuMode.SIMULATION_MODE)
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    Private Sub Form_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyClass.Activated

        Dim sNativeInfo As String = String.Empty
        Try
            ' And does not short-circuit, so both operands are evaluated; in optimize mode, or
            ' while RaiseActivateEvent is False, none of the shared state below is touched.
            If (goGlobals.Mode <> DrasaDex.enuMode.en_Optimize) And mbRaiseActivateEvent Then

                gfrmActiveChart = Me

                If mctlChart IsNot Nothing Then
                    ' The toolbar receives the focused chart's symbol only when the control is
                    ' present; otherwise it keeps its previous value.
                    goToolBars.TB.QuickChartActiveSymbol = mctlChart.Symbol
                End If

                gmdiMain.ChartHasFocus = True

                ' Runs after gfrmActiveChart and ChartHasFocus have been updated, so it sees this
                ' chart as the active one.
                goOTProcessCallback.SetupChartControls()
            End If

            ' Sits outside the If, so the control box is set in every mode, even when the
            ' activation state is skipped.
            ShowMinMaxButton(goGlobals.Mode <> DrasaDex.enuMode.SIMULATION_MODE)
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    Private Sub Form_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyClass.Deactivate

        Dim sNativeInfo As String = String.Empty
        Try
            ' Cleared unconditionally, even for charts whose RaiseActivateEvent is False, so a
            ' deactivated chart does not stay registered as active until another chart's
            ' activation sets it again.
            gfrmActiveChart = Nothing
            goToolBars.TB.QuickChartActiveSymbol = ""
            gmdiMain.ChartHasFocus = False
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    Private Sub Form_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyClass.KeyDown

        Dim sNativeInfo As String = String.Empty
        Try
            ' Key code and modifiers are passed as plain integers; for example Ctrl+F5 arrives as
            ' 116 and 131072, the values of Keys.F5 and Keys.Control.
            goOTProcessCallback.frmFocusListCheckKeyDown(CInt(e.KeyCode), CInt(e.Modifiers))
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub


    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyClass.Load

        Dim sNativeInfo As String = String.Empty
        Try
            ' Periodicity and compression come from the global main settings before the bar count
            ' is set. 60 is also the value the SymbolObject setter checks for and replaces with
            ' the configured chart days.
            mctlChart.PeriodicityCompression(goGlobals.MainPeriodicity, goGlobals.MainCompression)
            mctlChart.NumBarsDisplayed = 60

            ' A newly loaded chart takes focus outside optimize mode; the toolbar symbol is
            ' cleared here, and Form_Activate later fills it from the control's symbol.
            If (goGlobals.Mode <> DrasaDex.enuMode.en_Optimize) Then
                gfrmActiveChart = Me
                gmdiMain.ChartHasFocus = True
                goToolBars.TB.QuickChartActiveSymbol = ""
            End If


            ' Lab mode maximizes the chart and optimize mode minimizes it; the two modes differ,
            ' so at most one of these applies.
            If goGlobals.Mode = DrasaDex.enuMode.LAB_MODE Then
                WindowState = FormWindowState.Maximized
            End If

            If goGlobals.Mode = DrasaDex.enuMode.en_Optimize Then
                WindowState = FormWindowState.Minimized
            End If
            ' The signals and indicators tree below the chart, over the chart's bars
            oSID.Initialize(Handle, Nothing) : oSID.AddSIDToGraph() : oSID.Dock = DockStyle.Bottom : oSID.Height = 100
            ' Among sibling controls, WinForms docks from the back of the z-order, so bringing the
            ' Fill-docked chart to the front lets it take the space left by bottom-docked ones.
            ' The strategies list is then built from the chart's data for the 60 bars just set.
            mctlChart.Dock = DockStyle.Fill : mctlChart.BringToFront() : oSID.ListStrategies(mctlChart.Chart.DP, mctlChart.NumBarsDisplayed)
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    Private Sub Form_QueryUnload(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyClass.FormClosing

        Dim sNativeInfo As String = String.Empty
        Try
            ' Only UserClosing closes of a shown chart are intercepted (under Mono a Close() from code is
            ' one too). Charts hidden first (CPage.CloseCharts) or the MDI parent closing skip both branches.
            If e.CloseReason = CloseReason.UserClosing And Visible Then
                ' Only user-initiated closes of a visible chart reach this choice, so any other
                ' close goes straight on to FormClosed.
                If goGlobals.Mode = DrasaDex.enuMode.LAB_MODE Then ' do nothing
                    ' Cancelling keeps the chart open and visible, so the user cannot close a
                    ' chart during a lab session.
                    e.Cancel = True
                Else
                    ' The close is not cancelled here: the chart is hidden before the main window
                    ' retiles, so it is already invisible while the other windows are arranged,
                    ' and FormClosed then runs.
                    Me.Hide()
                    gmdiMain.Retile(False, False)
                End If
            End If
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    Private Sub Form_Unload(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyClass.FormClosed

        Dim sNativeInfo As String = String.Empty
        Try
            ' Clears the same shared state as Form_Deactivate, then tears the control down.
            ' mbClosed is set only after Destruct returns, so if Destruct throws, IsFormClosed
            ' stays False.
            gfrmActiveChart = Nothing
            gmdiMain.ChartHasFocus = False
            goToolBars.TB.QuickChartActiveSymbol = "" ' 7/30/2007
            mctlChart.Destruct()
            mbClosed = True
            Me.Hide()

            ' Runs last, after the shared active-chart state has been cleared, the control
            ' destructed and the form hidden.
            goOTProcessCallback.SetupChartControls() ' 2/10/2017 only active on destroy
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' Location and Size are set in two steps, so the window moves first and resizes second. For a
    ''' child window of the main window, both are relative to the parent's client area.
    ''' </summary>
    Public Sub MoveIt(ByVal nLeft As Integer, ByVal nTop As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer) Implements DrasaDex.IWindowInfo.MoveIt

        Dim sNativeInfo As String = String.Empty
        Try
            Location = New Drawing.Point(nLeft, nTop)
            Size = New System.Drawing.Size(nWidth, nHeight)
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            ' The handlers above pass True as the last LogError argument, while this method and
            ' the accessors below pass False.
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    <System.Obsolete("To be called from VB6 only")> Public Sub ShowVB6()

        Dim sNativeInfo As String = String.Empty
        Try
            ' The parent is assigned again because the constructor skips this when the main window
            ' did not exist at construction time.
            MdiParent = gmdiMain
            Show()
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    Friend Sub ShowMinMaxButton(ByVal bShow As Boolean)
        ' ControlBox governs the whole caption-button set, so passing False (as callers do in
        ' simulation mode) hides the close, minimize and maximize buttons together.
        Me.ControlBox = bShow
    End Sub

    ''' <summary>
    ''' Read by Form_Activate. Set it to False to let the chart be activated without becoming the
    ''' global active chart and without triggering SetupChartControls.
    ''' </summary>
    Public Property RaiseActivateEvent() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                Return mbRaiseActivateEvent
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal bRaiseActivateEvent As Boolean)
            mbRaiseActivateEvent = bRaiseActivateEvent
        End Set
    End Property

#Region "IWindowInfo Implementation"

    Private ReadOnly Property IWindowInfo_Handle() As Integer Implements DrasaDex.IWindowInfo.Handle
        Get
            ' The window's IntPtr handle is narrowed to a 32-bit Integer to fit the interface.
            Return Me.Handle.ToInt32()
        End Get
    End Property

    Public Property WindowID() As Short Implements DrasaDex.IWindowInfo.WindowID
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                ' Assigning to the property name sets the return value; several getters below use
                ' this form instead of Return.
                WindowID = mnWindowID
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal nWindowID As Short)
            mnWindowID = nWindowID
        End Set
    End Property

    Private Property IWindowInfo_WindowState() As Short Implements DrasaDex.IWindowInfo.WindowState
        Get
            ' FormWindowState converts directly to Short: Normal is 0, Minimized 1 and Maximized
            ' 2. The setter casts a Short back the same way, so passing 2 maximizes the chart.
            IWindowInfo_WindowState = CShort(WindowState)
        End Get
        Set(ByVal value As Short)
            WindowState = CType(value, FormWindowState)
        End Set
    End Property

    ''' <summary>
    ''' Left, Top, Width and Height give the outer bounds, including border and caption; the Scale
    ''' properties below give the client area.
    ''' </summary>
    Private ReadOnly Property IWindowInfo_Height() As Integer Implements DrasaDex.IWindowInfo.Height
        Get
            Return Me.Height
        End Get
    End Property

    Private ReadOnly Property IWindowInfo_Left() As Integer Implements DrasaDex.IWindowInfo.Left
        Get
            Return Me.Left
        End Get
    End Property

    Private ReadOnly Property IWindowInfo_Top() As Integer Implements DrasaDex.IWindowInfo.Top
        Get
            Return Me.Top
        End Get
    End Property

    Private ReadOnly Property IWindowInfo_Width() As Integer Implements DrasaDex.IWindowInfo.Width
        Get
            Return Me.Width
        End Get
    End Property

    ''' <summary>
    ''' ClientRectangle is in client coordinates, so ScaleLeft and ScaleTop are always 0, and the
    ''' width and height exclude border and caption.
    ''' </summary>
    Private ReadOnly Property IWindowInfo_ScaleHeight() As Integer Implements DrasaDex.IWindowInfo.ScaleHeight
        Get
            Return ClientRectangle.Height
        End Get
    End Property

    Private ReadOnly Property IWindowInfo_ScaleLeft() As Integer Implements DrasaDex.IWindowInfo.ScaleLeft
        Get
            Return ClientRectangle.Left
        End Get
    End Property

    Private ReadOnly Property IWindowInfo_ScaleTop() As Integer Implements DrasaDex.IWindowInfo.ScaleTop
        Get
            Return ClientRectangle.Top
        End Get
    End Property

    Private ReadOnly Property IWindowInfo_ScaleWidth() As Integer Implements DrasaDex.IWindowInfo.ScaleWidth
        Get
            Return ClientRectangle.Width
        End Get
    End Property

    Public ReadOnly Property IsFormClosed() As Boolean Implements DrasaDex.IWindowInfo.IsFormClosed
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                ' In getters like this one, if the filter catches an exception the getter ends
                ' without assigning a value, and the caller gets the type's default: False, 0,
                ' Date.MinValue or Nothing.
                IsFormClosed = mbClosed
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    Private Sub IWindowInfo_Close() Implements DrasaDex.IWindowInfo.Close
        ' Runs the FormClosing and FormClosed handlers above; whether the close is intercepted
        ' depends on the CloseReason and visibility checks there.
        Close()
    End Sub
    Private Sub IWindowInfo_Refresh() Implements DrasaDex.IWindowInfo.Refresh
        Me.Refresh()
    End Sub

    Public Property ChartDate() As Date
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                Return mctlChart.RightDate
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal dDate As Date)
            ' Moves the right-most date shown. The strategies tree is relisted only once it has a
            ' parent control; before that, only the chart changes.
            mctlChart.RightDate = dDate
            If oSID.Parent IsNot Nothing Then oSID.ListStrategies(mctlChart.Chart.DP, mctlChart.NumBarsDisplayed)
        End Set
    End Property

    Public ReadOnly Property LastBarDate() As Date
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                Return mctlChart.LastBarDate
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    Public Property ChartDays() As Integer
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                Return mctlChart.NumBarsDisplayed
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal nBars As Integer)
            ' A new bar count changes the visible range, so the strategies list is rebuilt with
            ' the new count whenever the tree is attached.
            mctlChart.NumBarsDisplayed = nBars
            If oSID.Parent IsNot Nothing Then oSID.ListStrategies(mctlChart.Chart.DP, mctlChart.NumBarsDisplayed)
        End Set
    End Property

    Public ReadOnly Property Periodicity() As DrasaDex.enuPeriodicity
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                Return mctlChart.Periodicity
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    Public ReadOnly Property Compression() As Short
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                Return mctlChart.Compression
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    Public ReadOnly Property NumBars() As Integer
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                Return mctlChart.NumBars
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    Public ReadOnly Property FirstDateOffset() As Integer
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                Return mctlChart.FirstDateOffset
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property


    '*** Member Property/Method Accessors in VB* ***

    Public ReadOnly Property Chart() As CChart
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                ' The object whose DP is handed to ListStrategies throughout this form; it returns
                ' Nothing if the filter catches an exception.
                Return mctlChart.Chart
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    Public ReadOnly Property ctlChart() As ctlChart
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                Return mctlChart
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property
    Public ReadOnly Property oSID() As ctlSID
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                ' Every oSID reference in this form goes through this getter, so the tree used is
                ' always the one held by mctlChart.
                oSID = mctlChart.oSID
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    Public ReadOnly Property Symbol() As String
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                Symbol = mctlChart.Symbol
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    Public ReadOnly Property Country() As String
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                Country = mctlChart.Country
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    Public ReadOnly Property Exchange() As String
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                Exchange = mctlChart.Exchange
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    Public ReadOnly Property SymbolType() As DrasaDex.enuSymbolType
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                SymbolType = mctlChart.SymbolType
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    Public Property SymbolObject() As OTProcess2016.CSymbol
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                SymbolObject = mctlChart.SymbolObject()
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal oSymbol As OTProcess2016.CSymbol)

            ' A chart still at the 60 bars set by Form_Load takes the configured chart days when
            ' its symbol is set. For example, with ChartDays at 250 the chart widens to 250 bars,
            ' while a count such as 100 is kept. A count of exactly 60, even if chosen
            ' deliberately, is also replaced.
            If mctlChart.NumBarsDisplayed = 60 Then
                mctlChart.NumBarsDisplayed = goOTProcessCallback.ChartDays
            End If

            ' In a lab session the chart is drawn up to the lab date, as Mode > Lab draws the open charts.
            If goGlobals.LabModeBegin Then mctlChart.RightDate = goGlobals.OT_Now()

            ' The symbol is applied after the bar count and right date are settled, so it loads
            ' with that range. The tree is then relisted and the callback asked to update the
            ' chart date.
            mctlChart.SymbolObject = oSymbol
            If oSID.Parent IsNot Nothing Then oSID.ListStrategies(mctlChart.Chart.DP, mctlChart.NumBarsDisplayed)
            goOTProcessCallback.UpdateChartDate()
        End Set
    End Property

    Public ReadOnly Property TotalBars() As Integer
        Get
            Dim sNativeInfo As String = String.Empty
            Try

                ' Counts the trade bars from the chart's first date to the trade period's market
                ' date. Without a symbol or a TP, the default trade period for the main
                ' periodicity and compression is used.
                Dim oTP As DrasaDex.INSTradePeriodPC
                Dim dLastDate As Date
                ' Or evaluates both operands, so mctlChart.TP is read even when SymbolObject is
                ' Nothing.
                If (mctlChart.SymbolObject Is Nothing) Or (mctlChart.TP Is Nothing) Then
                    oTP = goTradePeriodMgr.DefaultTP(goGlobals.MainPeriodicity, goGlobals.MainCompression)
                Else
                    oTP = mctlChart.TP
                End If
                dLastDate = OTProcess2016.CProcessUtils.GetMarketDateTP(oTP)

                Dim dFirstDate As Date = mctlChart.FirstDate                ' sometimes blank in backtest/simulation

                ' Both dates must pass the 1970 cutoff. An unset Date holds Date.MinValue and
                ' fails the test, so a blank first date returns 0 rather than a count from year 1.
                If dLastDate > #1/1/1970# And dFirstDate > #1/1/1970# Then
                    Return oTP.NumTradeBarsBetween(dFirstDate, dLastDate)
                Else
                    Return 0
                End If

            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    Public ReadOnly Property TP() As DrasaDex.INSTradePeriodPC
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                Return mctlChart.TP
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    Public Sub PeriodicityCompression(ByVal nPeriodicity As DrasaDex.enuPeriodicity, ByVal nCompression As Short)
        Dim sNativeInfo As String = String.Empty
        Try
            ' The tree is rebuilt after the control has applied the new periodicity and
            ' compression, using its data and current bar count.
            mctlChart.PeriodicityCompression(nPeriodicity, nCompression)
            If oSID.Parent IsNot Nothing Then oSID.ListStrategies(mctlChart.Chart.DP, mctlChart.NumBarsDisplayed)
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    Public Sub PrintChart()
        Dim sNativeInfo As String = String.Empty
        Try
            ' Passes False in optimize mode and True in every other mode; the control decides what
            ' the flag changes.
            mctlChart.PrintChart(goGlobals.Mode <> DrasaDex.enuMode.en_Optimize)
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    Public Sub ReLoad()
        Dim sNativeInfo As String = String.Empty
        Try
            ' Chart controls are set up again after the reload, so they match the reloaded chart.
            mctlChart.ReLoad()
            goOTProcessCallback.SetupChartControls() ' 2/10/2017
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

#End Region
End Class
