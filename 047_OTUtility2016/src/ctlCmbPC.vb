Option Explicit On

Imports DrasaDex

' The periodicity/compression picker: a combo box listing the periods added to it (CPeriod) by
' their descriptions. Init and a choice of the user raise SelectedIndexChanged with the period;
' PeriodicityCompression shows a period without raising it. EOD leaves intraday periods out,
' ShowAll lists the periods that are not time based too, Short lists the short descriptions and
' Editable lets the user type a period ("15 Minutes", "2 Weeks").
Public Class ctlCmbPC
    Inherits UserControl

    Public Class ClickEventArgs
        Inherits EventArgs
        Public nPeriodicity As enuPeriodicity
        Public nCompression As Short
        Public Sub New(ByVal oPeriod As CPeriod)
            nPeriodicity = oPeriod.Periodicity
            nCompression = oPeriod.Compression
        End Sub
    End Class

    Public Event SelectedIndexChanged(ByVal Sender As Object, ByVal e As ClickEventArgs)

    Private WithEvents cmbPC As New ComboBox
    Private ReadOnly maoPeriods As New List(Of CPeriod)
    Private ReadOnly maoShown As New List(Of CPeriod)
    Private mbShowAll, mbEditable, mbEOD, mbShort, mbQuiet As Boolean
    Private mnPeriodicity As enuPeriodicity = enuPeriodicity.enuPeriodDaily
    Private mnCompression As Short = 1

    Public Sub New()
        cmbPC.Dock = DockStyle.Fill
        cmbPC.DropDownStyle = ComboBoxStyle.DropDownList
        Controls.Add(cmbPC)
        Height = cmbPC.Height
    End Sub

    Public Property ShowAll() As Boolean
        Get
            Return mbShowAll
        End Get
        Set(ByVal value As Boolean)
            mbShowAll = value : Fill()
        End Set
    End Property

    Public Property Editable() As Boolean
        Get
            Return mbEditable
        End Get
        Set(ByVal value As Boolean)
            mbEditable = value
            cmbPC.DropDownStyle = If(value, ComboBoxStyle.DropDown, ComboBoxStyle.DropDownList)
        End Set
    End Property

    Public Property EOD() As Boolean
        Get
            Return mbEOD
        End Get
        Set(ByVal value As Boolean)
            mbEOD = value : Fill()
        End Set
    End Property

    Public Property [Short]() As Boolean
        Get
            Return mbShort
        End Get
        Set(ByVal value As Boolean)
            mbShort = value : Fill()
        End Set
    End Property

    Public ReadOnly Property Periodicity() As enuPeriodicity
        Get
            Return mnPeriodicity
        End Get
    End Property

    Public ReadOnly Property Compression() As Short
        Get
            Return mnCompression
        End Get
    End Property

    Public Sub ResetCollection()
        maoPeriods.Clear()
        Fill()
    End Sub

    Public Sub Add(ByVal oPeriod As CPeriod)
        maoPeriods.Add(oPeriod)
        If Listed(oPeriod) Then Show(oPeriod)
    End Sub

    ' Selects the period and raises SelectedIndexChanged.
    Public Sub Init(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)
        Choose(Find(New CPeriod(nPeriodicity, nCompression)), True)
    End Sub

    ' Shows the period (adding it when the list lacks it) without raising SelectedIndexChanged.
    Public Sub PeriodicityCompression(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)
        Choose(Find(New CPeriod(nPeriodicity, nCompression)), False)
    End Sub

    Private Function Listed(ByVal oPeriod As CPeriod) As Boolean
        Return (mbShowAll OrElse oPeriod.TimeBased) AndAlso Not (mbEOD AndAlso oPeriod.Intraday)
    End Function

    Private Sub Show(ByVal oPeriod As CPeriod)
        maoShown.Add(oPeriod)
        cmbPC.Items.Add(If(mbShort, oPeriod.ShortDescriptionTL, oPeriod.DescriptionTL))
    End Sub

    Private Sub Fill()
        maoShown.Clear()
        cmbPC.Items.Clear()
        For Each oPeriod As CPeriod In maoPeriods
            If Listed(oPeriod) Then Show(oPeriod)
        Next
        Dim nIndex As Integer = maoShown.FindIndex(Function(o) o.Periodicity = mnPeriodicity AndAlso o.Compression = mnCompression)
        If nIndex >= 0 Then Choose(nIndex, False)
    End Sub

    ' The index of the shown period of that periodicity and compression; one not shown yet is added.
    Private Function Find(ByVal oPeriod As CPeriod) As Integer
        Dim nIndex As Integer = maoShown.FindIndex(Function(o) o.Periodicity = oPeriod.Periodicity AndAlso o.Compression = oPeriod.Compression)
        If nIndex >= 0 Then Return nIndex
        maoPeriods.Add(oPeriod)
        Show(oPeriod)
        Return maoShown.Count - 1
    End Function

    Private Sub Choose(ByVal nIndex As Integer, ByVal bRaise As Boolean)
        mnPeriodicity = maoShown(nIndex).Periodicity
        mnCompression = maoShown(nIndex).Compression
        mbQuiet = Not bRaise
        Try
            If cmbPC.SelectedIndex = nIndex Then
                cmbPC_SelectedIndexChanged(cmbPC, EventArgs.Empty)
            Else
                cmbPC.SelectedIndex = nIndex
            End If
        Finally
            mbQuiet = False
        End Try
    End Sub

    Private Sub cmbPC_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbPC.SelectedIndexChanged
        If cmbPC.SelectedIndex < 0 Then Exit Sub
        Dim oPeriod As CPeriod = maoShown(cmbPC.SelectedIndex)
        mnPeriodicity = oPeriod.Periodicity
        mnCompression = oPeriod.Compression
        If Not mbQuiet Then RaiseEvent SelectedIndexChanged(Me, New ClickEventArgs(oPeriod))
    End Sub

    ' A typed period is read when Enter is pressed or the box is left; text that names no period
    ' brings the chosen one back.
    Private Sub cmbPC_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles cmbPC.KeyDown
        If e.KeyCode = Keys.Enter Then ReadTyped()
    End Sub

    Private Sub cmbPC_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles cmbPC.Validated
        ReadTyped()
    End Sub

    Private Sub ReadTyped()
        If Not mbEditable OrElse cmbPC.SelectedIndex >= 0 AndAlso cmbPC.Text = CStr(cmbPC.SelectedItem) Then Exit Sub
        Dim nPeriodicity, nBasePeriodicity As enuPeriodicity
        Dim nCompression, nBaseCompression As Short
        Dim sParameters As String = Nothing
        If CPeriod.GetTimeframe(cmbPC.Text, If(mbShort, CPeriod.enuCPeriodDescription.Short, CPeriod.enuCPeriodDescription.Compact), nPeriodicity, nCompression, nBasePeriodicity, nBaseCompression, sParameters) AndAlso nCompression > 0 Then
            Choose(Find(New CPeriod(nPeriodicity, nCompression, nBasePeriodicity, nBaseCompression, sParameters)), True)
        Else
            Dim nIndex As Integer = maoShown.FindIndex(Function(o) o.Periodicity = mnPeriodicity AndAlso o.Compression = mnCompression)
            If nIndex >= 0 Then cmbPC.SelectedIndex = -1 : Choose(nIndex, False)
        End If
    End Sub

End Class
