Option Explicit On

Imports DrasaDex

' Lists the chart templates (the template manager's names); Delete removes the selected one's file.
Public Class frmManageTemplates
    Inherits frmBase

    Private ReadOnly lstTemplates As New ListBox With {.Name = "lstTemplates", .Left = 12, .Top = 12, .Width = 220, .Height = 200}
    Private ReadOnly cmdDelete As New Button With {.Name = "cmdDelete", .Left = 244, .Top = 12, .Width = 90}
    ''' <summary>
    ''' Close carries the Cancel result and is the CancelButton, so Esc closes the dialog as well.
    ''' </summary>
    Private ReadOnly cmdClose As New Button With {.Name = "cmdClose", .Left = 244, .Top = 186, .Width = 90, .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Controls.AddRange(New Control() {lstTemplates, cmdDelete, cmdClose})
        ClientSize = New System.Drawing.Size(346, 224)
        CancelButton = cmdClose
        ' Delete has no DialogResult, so the dialog stays open after a deletion. Its handler is
        ' wired here because the field is not WithEvents.
        AddHandler cmdDelete.Click, AddressOf cmdDelete_Click
    End Sub

    Protected Overrides Sub TranslateForm()
        Text = TL("Manage Templates")
        cmdDelete.Text = TL("&Delete") : cmdClose.Text = TL("&Close")
    End Sub

    Protected Overrides Sub OnLoad(e As EventArgs)
        Dim asNames() As String = Nothing
        lstTemplates.Items.Clear()
        ' Names are added only when GetTemplateNames reports more than zero; otherwise the list
        ' stays empty.
        If goChartTemplateMgr.GetTemplateNames(asNames) > 0 Then lstTemplates.Items.AddRange(asNames)
        MyBase.OnLoad(e)
    End Sub

    Private Sub cmdDelete_Click(sender As Object, e As EventArgs)
        If lstTemplates.SelectedItem Is Nothing Then Exit Sub
        ' The template is found by the name shown in the list. Its file is deleted only if it
        ' exists, and the list entry is removed either way.
        Dim sFile As String = goChartTemplateMgr.GetTemplate(CStr(lstTemplates.SelectedItem), False).Path
        If IO.File.Exists(sFile) Then IO.File.Delete(sFile)
        lstTemplates.Items.Remove(lstTemplates.SelectedItem)
    End Sub

End Class
