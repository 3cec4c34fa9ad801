Imports DrasaDex
Imports OTBrokerageEngine2016
Imports OTTradePlanEngine2016
Imports Xunit

Public Class TradePlanTemplateTests

    Public Sub New()
        modOTError.InitError(IO.Path.GetTempPath(), "OTBrokerageEngine2016.Tests.log")
    End Sub

    ' Edit > Trade Plans, Edit...: the template dialog given the name, OK; the message shown is handed back
    Private Shared Function EditSelected(frm As frmTradePlans, sName As String) As String
        Return BrokerManagerTests.MessageOf(Sub() frm.lstTemplates.Parent.Controls.OfType(Of FlowLayoutPanel).Single().Controls.OfType(Of Button).First(Function(b) b.Text = TL("Edit...")).PerformClick(), sName)
    End Function

    ' Edit > Trade Plans: a template edited to an empty name is refused and stays as it was; a rename that is accepted replaces it.
    <Fact>
    Public Sub RefusedEdit_KeepsTheTemplate()
        Dim oManager As IBrokerManager = New CBrokerManager, sError As String = ""
        Assert.True(oManager.TradePlanManager.SaveTemplate(New CTradePlanTemplate With {.TemplateName = "Refused edit", .Quantity = 50}, sError), sError)
        oManager.TradePlanManager.ManageTemplates(False, sError)
        Dim frm As frmTradePlans = Application.OpenForms.OfType(Of frmTradePlans).Last()
        frm.lstTemplates.SelectedItem = "Refused edit"
        Assert.Equal(TL("The template needs a name."), EditSelected(frm, ""))
        Assert.Contains("Refused edit", frm.lstTemplates.Items.Cast(Of String))
        frm.lstTemplates.SelectedItem = "Refused edit"
        Assert.Null(EditSelected(frm, "Accepted edit"))
        Assert.Contains("Accepted edit", frm.lstTemplates.Items.Cast(Of String))
        Assert.DoesNotContain("Refused edit", frm.lstTemplates.Items.Cast(Of String))
        frm.Close()
        oManager.Dispose()
    End Sub

End Class
