Option Explicit On

' The gene editor of the GA signals block (frmBlockGASignals): the block's inputs, one formula a line; Add raises
' AddNewInput so the form can resize its GA, Remove takes the selected input out.
Public Class ctlAIEditor
    Inherits DrasaDex.ctlBase

    Public Event AddNewInput()

    Private ReadOnly lstInputs As New ListBox With {.Dock = DockStyle.Fill, .IntegralHeight = False}
    Private ReadOnly txtInput As New TextBox With {.Dock = DockStyle.Fill}
    Private ReadOnly cmdAdd As New Button With {.Text = "Add", .Dock = DockStyle.Right, .Width = 60}
    Private ReadOnly cmdRemove As New Button With {.Text = "Remove", .Dock = DockStyle.Right, .Width = 60}

    Public Sub New()
        Dim pnlEdit As New Panel With {.Dock = DockStyle.Bottom, .Height = 24}
        pnlEdit.Controls.AddRange(New Control() {txtInput, cmdAdd, cmdRemove})
        Controls.AddRange(New Control() {lstInputs, pnlEdit})
        AddHandler cmdAdd.Click, AddressOf cmdAdd_Click
        AddHandler cmdRemove.Click, Sub() If lstInputs.SelectedIndex >= 0 Then lstInputs.Items.RemoveAt(lstInputs.SelectedIndex)
    End Sub

    Protected Overrides Sub TranslateForm()
        cmdAdd.Text = DrasaDex.modLocalize.TL("Add", New String() {})
        cmdRemove.Text = DrasaDex.modLocalize.TL("Remove", New String() {})
    End Sub

    ' The inputs of the strategy's block (sStrategy) listed; bReadOnly keeps them as they are, bAllowAdd offers Add.
    Public Sub Initialize(ByVal colInputs As Collection, ByVal sStrategy As String, ByVal sVBAName As String, ByVal bReadOnly As Boolean, ByVal nType As OTUtility2016.modAITypes.enuAIType, ByVal bSingle As Boolean, ByVal bAllowAdd As Boolean, ByVal bWeights As Boolean, ByVal oParent As Object)
        lstInputs.Items.Clear()
        For Each oInput As Object In colInputs
            lstInputs.Items.Add(oInput)
        Next
        cmdAdd.Enabled = bAllowAdd AndAlso Not bReadOnly
        cmdRemove.Enabled = Not bReadOnly
        txtInput.Enabled = Not bReadOnly
    End Sub

    Public Sub GetValues(ByRef colInputs As Collection)
        colInputs = New Collection
        For Each oInput As Object In lstInputs.Items
            colInputs.Add(oInput)
        Next
    End Sub

    Private Sub cmdAdd_Click(ByVal sender As Object, ByVal e As EventArgs)
        If txtInput.Text.Trim = "" Then Exit Sub
        lstInputs.Items.Add(txtInput.Text.Trim)
        txtInput.Clear()
        RaiseEvent AddNewInput()
    End Sub

End Class
