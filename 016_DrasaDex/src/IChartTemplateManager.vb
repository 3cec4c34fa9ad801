' Looks up chart templates by name, optionally creating missing ones, and lists template names.
Option Explicit On

Public Interface IChartTemplateManager
    Function GetDefaultTemplate() As String
    Function GetTemplate(sName As String, bCreateIfMissing As Boolean) As IChartTemplate
    Function GetTemplateNames(ByRef asNames() As String) As Integer
End Interface
