Option Strict Off
Option Explicit On

Imports DrasaDex
Imports OTUtility2016
Imports System.Drawing.Printing
Imports C1.Win.C1Chart
Imports C1.Win.C1Chart3D
Imports System.Math
Imports OTVotingEngine2016

Module modMain
	
	Friend Const PROJECT_NAME As String = "Strategy Wizard"
	Friend Const PROJECT_NAME_SHORT As String = "StrategyWizard"
	Friend Const PROJECT_NAMESPACE As String = "OTStrategyWizard2016"
	Friend Const PROJECT_ASSEMBLY_KEY As String = "X:\VB60\Dlls\StrategyFinder.snk"

    Friend Const WIZARD As String = "Strategy Wizard"
    Friend Const MAKER As String = "Strategy Maker"

    Friend goSecurity As New CSecurity

    ' There is no COM here: a ProgId names a class of the program, found by its ProgId attribute or full
    ' name in the loaded assemblies, then in the libraries beside the program.
    Friend Function CreateObject(ByVal sProgId As String) As Object
        ' Assemblies already loaded come first in the search list, so a matching type in them wins
        ' over one in a DLL loaded from disk.
        Dim aoAssemblies As New List(Of System.Reflection.Assembly)(AppDomain.CurrentDomain.GetAssemblies())
        For Each sFile As String In IO.Directory.GetFiles(AppPath(), "*.dll")
            ' A DLL is loaded only if no loaded assembly has the same file path, compared ignoring
            ' case; dynamic assemblies have no file location, so they are left out of that
            ' comparison.
            If Not aoAssemblies.Exists(Function(a) Not a.IsDynamic AndAlso String.Equals(a.Location, sFile, StringComparison.OrdinalIgnoreCase)) Then
                ' Native or non-.NET files in the folder raise BadImageFormatException and are
                ' skipped without error.
                Try
                    aoAssemblies.Add(System.Reflection.Assembly.LoadFrom(sFile))
                Catch ex As BadImageFormatException
                End Try
            End If
        Next
        For Each oAssembly As System.Reflection.Assembly In aoAssemblies
            Dim aoTypes() As Type
            Try
                aoTypes = oAssembly.GetTypes()
            Catch ex As System.Reflection.ReflectionTypeLoadException
                ' If some types in an assembly fail to load, the ones that did load are still
                ' searched and the null entries are dropped.
                aoTypes = Array.FindAll(ex.Types, Function(t) t IsNot Nothing)
            End Try
            For Each oType As Type In aoTypes
                Dim oProgId As System.Runtime.InteropServices.ProgIdAttribute = CType(Attribute.GetCustomAttribute(oType, GetType(System.Runtime.InteropServices.ProgIdAttribute)), System.Runtime.InteropServices.ProgIdAttribute)
                ' A ProgId attribute replaces the full name for matching, so such a type is never
                ' found by its full name; Activator needs a public parameterless constructor.
                If String.Equals(If(oProgId Is Nothing, oType.FullName, oProgId.Value), sProgId, StringComparison.OrdinalIgnoreCase) Then Return Activator.CreateInstance(oType)
            Next
        Next
        ' Reached only when no type matched; the plain Exception type gives callers nothing more
        ' specific to catch.
        Throw New Exception("Cannot create ActiveX component '" & sProgId & "'.")
    End Function

    Public Const AUTHOR_ADDRESS As String = "Jane Sample, PO Box 100, Exampletown, CA 00000"
    Public Const AUTHOR_ADDRESS_FULL As String = AUTHOR_ADDRESS & " , Phone #555-0100, author@mail.example"
End Module

''' <summary>
''' Values are explicit, so stored or compared numbers keep their meaning if members are reordered.
''' </summary>
Public Enum enuOptimizationMethod
    enuLinear = 0
    enuCustom = 1
    enuFixedValue = 2
End Enum
