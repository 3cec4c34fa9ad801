Imports System.Windows.Forms
Imports DrasaDex

Namespace Global.OTTradePlanEngine2016

	' The trade plans window in its plainest form (the engine's own forms are not in the files), shown by the trade-plan
	' manager's ManageTemplates: its templates (New, Edit: a property sheet over the template) and its active plans (Close).
	Public Class frmTradePlans
		Inherits Form

		''' <summary>
		''' Every template and plan read or change goes through this manager; the form keeps no copy
		''' of its own beyond the rows that RefreshLists last wrote.
		''' </summary>
		Private ReadOnly moManager As CTradePlanManager
		Public ReadOnly lstTemplates As New ListBox With {.Dock = DockStyle.Fill}
		Public ReadOnly lvPlans As New ListView With {.View = View.Details, .FullRowSelect = True, .Dock = DockStyle.Fill}

		Public Sub New(oManager As CTradePlanManager)
			moManager = oManager
			Text = TL("Trade Plans")
			Width = 640 : Height = 360
			' The seven headers must stay in the same order as the seven cells RefreshLists puts
			' in each row.
			For Each sColumn In {"Account", "Symbol", "Action", "Quantity", "Entry", "Template", "Order"}
				lvPlans.Columns.Add(TL(sColumn), 85)
			Next
			Dim oSplit As New SplitContainer With {.Dock = DockStyle.Fill}
			oSplit.Panel1.Controls.Add(lstTemplates)
			' Both buttons go through RunTemplate, so a failure shows its text and both lists
			' reload afterwards; Edit does nothing with no selection and passes the selected
			' entry's text as the template's name.
			oSplit.Panel1.Controls.Add(Bar(TL("Templates"), Button(TL("New..."), Sub() RunTemplate(Function(ByRef s As String) moManager.CreateTemplate(ITradePlanTemplate.enuTemplateTarget.enuStocksFutures, s))),
				Button(TL("Edit..."), Sub() If lstTemplates.SelectedItem IsNot Nothing Then RunTemplate(Function(ByRef s As String) moManager.EditTemplate(CStr(lstTemplates.SelectedItem), False, s)))))
			oSplit.Panel2.Controls.Add(lvPlans)
			' Each bar is added after its Fill control, and WinForms docks later-added controls
			' first, so the bar takes the top edge and the list fills what is left.
			oSplit.Panel2.Controls.Add(Bar(TL("Active trade plans"), Button(TL("Close Plan"), AddressOf ClosePlan)))
			Controls.Add(oSplit)
			AddHandler Load, Sub() oSplit.SplitterDistance = 180 ' once the window has its size
		End Sub

		Private Shared Function Button(sText As String, delClick As Action) As Button
			Dim cmd As New Button With {.Text = sText, .AutoSize = True}
			' The lambda wraps the Action so a parameterless delegate can serve as a Click
			' handler.
			AddHandler cmd.Click, Sub() delClick()
			Return cmd
		End Function

		Private Shared Function Bar(sTitle As String, ParamArray acmd() As Button) As FlowLayoutPanel
			Dim oBar As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True}
			oBar.Controls.Add(New Label With {.Text = sTitle, .AutoSize = True, .Padding = New Padding(0, 6, 0, 0)})
			oBar.Controls.AddRange(acmd)
			Return oBar
		End Function

		' A template's New or Edit, which hands its error text back
		Private Delegate Function TemplateRun(ByRef sError As String) As Boolean

		''' <summary>
		''' A False result with empty error text shows no message box; the lists reload in every
		''' case.
		''' </summary>
		Private Sub RunTemplate(delRun As TemplateRun)
			Dim sError As String = ""
			If Not delRun(sError) AndAlso sError.Length > 0 Then MessageBox.Show(Me, sError, Text)
			RefreshLists()
		End Sub

		''' <summary>
		''' Only the first selected row is acted on, and the plan is named to the manager by the
		''' fields of the CTradePlan that RefreshLists stored in the row's Tag.
		''' </summary>
		Private Sub ClosePlan()
			If lvPlans.SelectedItems.Count = 0 Then Return
			Dim oPlan As CTradePlan = CType(lvPlans.SelectedItems(0).Tag, CTradePlan), sError As String = ""
			If Not moManager.CloseTradePlan(oPlan.Account, oPlan.Symbol, oPlan.Country, oPlan.Exchange, oPlan.SymbolType, True, sError) Then MessageBox.Show(Me, sError, Text)
		End Sub

		Public Sub RefreshLists()
			lstTemplates.Items.Clear()
			lstTemplates.Items.AddRange(moManager.TemplateNames().ToArray())
			lvPlans.Items.Clear()
			For Each o In moManager.Plans(False)
				' Substring(3) drops the first three characters of the action's enum name, so a
				' name like enuBuy shows as Buy; the plan object goes into Tag for ClosePlan.
				lvPlans.Items.Add(New ListViewItem({o.Account, o.Symbol, o.Order.nOrderAction.ToString().Substring(3), o.Order.fQuantity.ToString(), o.EntryPrice.ToString(), o.TemplateName, o.OrderToken}) With {.Tag = o})
			Next
		End Sub

		' The template dialog: its settings on a property sheet; True on OK.
		Public Shared Function EditTemplate(oTemplate As ITradePlanTemplate) As Boolean
			' The PropertyGrid writes each change straight into oTemplate as it is made, so Cancel
			' leaves those changes in place; the result only tells the caller which button closed
			' the dialog.
			Using frm As New Form With {.Text = TL("Trade Plan Template"), .Width = 360, .Height = 320, .FormBorderStyle = FormBorderStyle.FixedDialog, .StartPosition = FormStartPosition.CenterParent}
				Dim cmdOK As New Button With {.Text = TL("OK"), .DialogResult = DialogResult.OK}, cmdCancel As New Button With {.Text = TL("Cancel"), .DialogResult = DialogResult.Cancel}
				frm.Controls.Add(New PropertyGrid With {.Dock = DockStyle.Fill, .SelectedObject = oTemplate, .ToolbarVisible = False})
				Dim oBar As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .AutoSize = True, .FlowDirection = FlowDirection.RightToLeft}
				' With right-to-left flow, Cancel, added first, sits at the right edge and OK to
				' its left.
				oBar.Controls.AddRange({cmdCancel, cmdOK})
				frm.Controls.Add(oBar)
				' Enter and Esc close the dialog through these buttons, whose DialogResult ends
				' ShowDialog; Using disposes the form once it returns.
				frm.AcceptButton = cmdOK : frm.CancelButton = cmdCancel
				Return frm.ShowDialog() = DialogResult.OK
			End Using
		End Function

	End Class

End Namespace
