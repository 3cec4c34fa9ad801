Option Explicit On

Imports DrasaDex
Imports OTUtility2016

' The chart templates: one database file (table "Template") a template under AppPath\ChartTemplates and its
' sub-folders, named by the file; each is opened once and shared by the charts that show it.
<ComClass(CChartTemplateMgr.ClassId, CChartTemplateMgr.InterfaceId)>
Public Class CChartTemplateMgr
  Implements IChartTemplateManager

  Public Const ClassId As String = CChartTemplateMgrClassID
  Public Const InterfaceId As String = CChartTemplateMgrInterfaceID

  Public Enum enuTemplateCategory
    enuDefault = 0
    enuCustom
    enuStrategy
  End Enum

  Public Const STRATEGY_TEMPLATE As String = "Strategy"
  Public Const DEFAULT_TEMPLATE As String = "Default"
  Private Const msTEMPLATE_DIR As String = "\ChartTemplates"
  Private Const msTEMPLATE_EXT As String = ".otd"
  Private Const msTEMPLATE_TABLE As String = "Template"

  Private ReadOnly mcolTemplates As New Dictionary(Of String, CChartTemplate)(StringComparer.OrdinalIgnoreCase)

  Public ReadOnly Property TemplateFolder() As String
    Get
      Return modAppUtils.AppPath & msTEMPLATE_DIR
    End Get
  End Property

  Public ReadOnly Property TemplateTree() As CDirectoryTree
    Get
      Return New CDirectoryTree(TemplateFolder, "*" & msTEMPLATE_EXT)
    End Get
  End Property

  ' The file of the template sName, in the templates folder or one of its sub-folders; Nothing when there is none.
  Private Function TemplateFile(ByVal sName As String) As String
    If Not IO.Directory.Exists(TemplateFolder) Then Return Nothing
    Return IO.Directory.GetFiles(TemplateFolder, sName & msTEMPLATE_EXT, IO.SearchOption.AllDirectories).FirstOrDefault
  End Function

  ' The template sName; with bCreateIfMissing an unknown name gets a new template of the default settings, saved
  ' in the templates folder; else Nothing. The strategy template is the default template's copy marked so.
  Public Function GetTemplate(ByVal sName As String, ByVal bCreateIfMissing As Boolean) As CChartTemplate
    Dim oTemplate As CChartTemplate = Nothing
    If String.IsNullOrEmpty(sName) Then Return Nothing
    If mcolTemplates.TryGetValue(sName, oTemplate) Then Return oTemplate
    If String.Compare(sName, STRATEGY_TEMPLATE, True) = 0 Then
      oTemplate = DefaultTemplateObj.Clone
      oTemplate.Name = STRATEGY_TEMPLATE
      oTemplate.StrategyTemplate = True
    Else
      Dim sFile As String = TemplateFile(sName)
      If sFile Is Nothing And Not bCreateIfMissing Then Return Nothing
      oTemplate = New CChartTemplate
      If sFile Is Nothing Then
        IO.Directory.CreateDirectory(TemplateFolder)
        oTemplate.Name = sName
        oTemplate.SaveAs(TemplateFolder & "\" & sName & msTEMPLATE_EXT, msTEMPLATE_TABLE)
      Else
        oTemplate.Open(sFile, msTEMPLATE_TABLE, sName)
      End If
    End If
    mcolTemplates(sName) = oTemplate
    Return oTemplate
  End Function

  ' A chart's own template, kept in table sTable of the database sPath (a chart book's custom templates).
  Public Function CreateCustomTemplate(ByVal sPath As String, ByVal sTable As String) As CChartTemplate
    CreateCustomTemplate = New CChartTemplate
    CreateCustomTemplate.Open(sPath, sTable, "")
    CreateCustomTemplate.Custom = True
  End Function

  ' A copy of oTemplate saved as the template sName (a template of that name replaced once confirmed); Nothing when not.
  Public Function SaveTemplateAs(ByVal oTemplate As CChartTemplate, ByVal sName As String) As CChartTemplate
    If String.IsNullOrEmpty(sName) Then Return Nothing
    If TemplateFile(sName) IsNot Nothing AndAlso New frmConfirmReplace().ShowDialog() = DialogResult.No Then Return Nothing
    Dim oNew As CChartTemplate = oTemplate.Clone
    oNew.Name = sName : oNew.Custom = False : oNew.StrategyTemplate = False
    IO.Directory.CreateDirectory(TemplateFolder)
    oNew.SaveAs(If(TemplateFile(sName), TemplateFolder & "\" & sName & msTEMPLATE_EXT), msTEMPLATE_TABLE)
    mcolTemplates(sName) = oNew
    Return oNew
  End Function

  Public ReadOnly Property DefaultTemplateObj() As CChartTemplate
    Get
      Return GetTemplate(GetDefaultTemplate(), True)
    End Get
  End Property

  Public Function GetDefaultTemplate() As String Implements IChartTemplateManager.GetDefaultTemplate
    Return DEFAULT_TEMPLATE
  End Function

  Private Function IChartTemplateManager_GetTemplate(ByVal sName As String, ByVal bCreateIfMissing As Boolean) As IChartTemplate Implements IChartTemplateManager.GetTemplate
    Return GetTemplate(sName, bCreateIfMissing)
  End Function

  Public Function GetTemplateNames(ByRef asNames() As String) As Integer Implements IChartTemplateManager.GetTemplateNames
    If IO.Directory.Exists(TemplateFolder) Then
      asNames = IO.Directory.GetFiles(TemplateFolder, "*" & msTEMPLATE_EXT, IO.SearchOption.AllDirectories).Select(Function(s) IO.Path.GetFileNameWithoutExtension(s)).OrderBy(Function(s) s, StringComparer.OrdinalIgnoreCase).ToArray
    Else
      asNames = New String() {}
    End If
    Return asNames.Length
  End Function

End Class

' The one template manager of the program, made on first use; the other parts reach it as goChartTemplateManager.
Friend Module modChartTemplates
  Private moChartTemplateMgr As CChartTemplateMgr

  Friend ReadOnly Property goChartTemplateMgr() As CChartTemplateMgr
    Get
      If moChartTemplateMgr Is Nothing Then
        moChartTemplateMgr = New CChartTemplateMgr
        modUtilityMain.goChartTemplateManager = moChartTemplateMgr
      End If
      Return moChartTemplateMgr
    End Get
  End Property
End Module
