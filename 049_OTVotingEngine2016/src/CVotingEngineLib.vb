Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Reflection
Imports DrasaDex

' The voting engine's library object: error logging set-up, and the plug-in loader that finds the
' plottables (indicators, systems, stops, simulation methods) of the DLLs in the Plugins folder,
' fills modSDK's registries and creates plottables by ProgId (RootNamespace.Class).
<System.Runtime.InteropServices.Guid(CVotingEngineLibClassId)>
Public Class CVotingEngineLib
    Implements IVotingEngineLib

    ''' <summary>
    ''' Maps a ProgId (a type's full name) to its type, ignoring case. RegisterAssembly fills it for
    ''' plug-in types, and CreatePlottableObject adds types it finds elsewhere.
    ''' </summary>
    Private Shared mcolTypes As New Dictionary(Of String, Type)(StringComparer.OrdinalIgnoreCase)
    ''' <summary>
    ''' The presence of a key marks an assembly as already registered. Its value is the ID of the
    ''' library class found in that assembly, or 0 when there is none.
    ''' </summary>
    Private Shared mcolLibraryIDs As New Dictionary(Of Assembly, Integer)
    Private Shared mcolLibraries As New List(Of CLibraryBase)

    Public Sub InitError(ByVal sPath As String, ByVal sLogFileName As String)
        modOTError.InitError(sPath, sLogFileName)
    End Sub

    Public Function ErrorOccurred() As Boolean
        Return modOTError.ErrorOccurred()
    End Function

    Public Sub ResetError()
        modOTError.ResetError()
    End Sub

    Public Sub AddFilterException(ByVal sExceptionTypeName As String)
        modOTError.AddFilterException(sExceptionTypeName)
    End Sub

    Public Sub AddFilterException(ByVal sExceptionTypeName As String, ByVal nMaxHits As Integer)
        modOTError.AddFilterException(sExceptionTypeName, nMaxHits)
    End Sub

    ''' <summary>
    ''' The second collection frees objects whose finalizers ran during the wait.
    ''' </summary>
    Public Sub ForceGC()
        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.Collect()
    End Sub

    Public Shared ReadOnly Property Libraries() As List(Of CLibraryBase)
        Get
            Return mcolLibraries
        End Get
    End Property

    ' Loads every DLL of sFolder (the program's Plugins folder when empty), registers its plottables
    ' and hands DrasaDex the plottable factory. Returns the number of plottables registered.
    Public Shared Function LoadPlugins(Optional ByVal sFolder As String = "") As Integer
        Dim nCount As Integer
        If sFolder = "" Then sFolder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Plugins")
        ' The factory is handed over before the folder check, so DrasaDex can create plottables
        ' even when no plug-in folder exists.
        DrasaDex.modMain.gdelCreatePlottable = AddressOf CreatePlottableForDelegate
        If Not Directory.Exists(sFolder) Then Return 0
        For Each sFile As String In Directory.GetFiles(sFolder, "*.dll")
            Try
                ' A DLL that fails to load is logged and skipped, and the count still includes the
                ' other DLLs.
                nCount += RegisterAssembly(Assembly.LoadFrom(sFile))
            Catch ex As Exception
                modOTError.Log("Plug-in not loaded: {0}: {1}", sFile, ex.Message)
            End Try
        Next
        Return nCount
    End Function

    Public Shared Function RegisterAssembly(ByVal oAssembly As Assembly) As Integer
        Dim nCount As Integer
        Dim aoTypes() As Type
        ' Registering the same assembly again adds nothing and counts 0.
        If mcolLibraryIDs.ContainsKey(oAssembly) Then Return 0
        Try
            aoTypes = oAssembly.GetTypes()
        Catch ex As ReflectionTypeLoadException
            ' When some types fail to load, the types that did load are still registered.
            aoTypes = Array.FindAll(ex.Types, Function(t) t IsNot Nothing)
        End Try
        ' The assembly is marked before its classes are scanned, so it stays registered with ID 0
        ' when it has no library class.
        mcolLibraryIDs(oAssembly) = 0
        ' Library classes are handled in a first pass so that their ID is known when the second
        ' pass stamps the plottables; if there are several, the last one's ID is kept.
        For Each t As Type In aoTypes
            If t.IsSubclassOf(GetType(CLibraryBase)) AndAlso Not t.IsAbstract AndAlso t.GetConstructor(Type.EmptyTypes) IsNot Nothing Then
                Dim oLib As CLibraryBase = CType(Activator.CreateInstance(t), CLibraryBase)
                mcolLibraries.Add(oLib)
                mcolLibraryIDs(oAssembly) = oLib.LibraryID
            End If
        Next
        For Each t As Type In aoTypes
            If Not t.IsPublic OrElse t.IsAbstract OrElse Not t.IsSubclassOf(GetType(CPlottableBase)) OrElse t.GetConstructor(Type.EmptyTypes) Is Nothing Then Continue For
            Dim sProgId As String = t.FullName
            Dim oPlottable As CPlottableBase
            Try
                ' An instance is needed to read the plottable's Name and kind; if creation throws,
                ' the type is logged and not registered.
                oPlottable = CType(Activator.CreateInstance(t), CPlottableBase)
            Catch ex As Exception
                modOTError.Log("Plottable not created: {0}: {1}", sProgId, ex.Message)
                Continue For
            End Try
            ' The type is cached before the duplicate-name checks, so a plottable whose name is
            ' taken can still be created by its ProgId.
            mcolTypes(sProgId) = t
            StampLibrary(oPlottable)
            Dim sName As String = If(oPlottable.Name <> "", oPlottable.Name, t.Name)
            If TypeOf oPlottable Is CIndicatorBase Then
                ' The first plottable registered under a name keeps it; later ones with that name
                ' are not counted.
                If gcolAllIndicators.ContainsKey(sName) Then Continue For
                gcolAllIndicators.Add(sName, sProgId)
                gcolAllIndicatorObjects.Add(sName, CType(oPlottable, CIndicatorBase))
            ElseIf TypeOf oPlottable Is CSystemBase Then
                If gcolAllSystems.ContainsKey(sName) Then Continue For
                gcolAllSystems.Add(sName, sProgId)
                gcolAllSystemObjects.Add(sName, CType(oPlottable, CSystemBase))
            ElseIf TypeOf oPlottable Is CSimulationMethodBase Then
                If gcolAllMethods.ContainsKey(sName) Then Continue For
                ' Simulation methods are listed by ProgId only, without a stored object.
                gcolAllMethods.Add(sName, sProgId)
            End If
            ' Plottables of any other kind are counted even though none of the three registries
            ' lists them.
            nCount += 1
        Next
        Return nCount
    End Function

    ' A plottable takes the licence number of the library (CSystemsLib) it comes with, so the
    ' callers' licence gate sees it.
    Private Shared Sub StampLibrary(ByVal oPlottable As CPlottableBase)
        Dim nID As Integer
        ' A plottable that already has a nonzero ID keeps it; one whose assembly was never
        ' registered is left at 0.
        If oPlottable.LibraryID = 0 AndAlso mcolLibraryIDs.TryGetValue(oPlottable.GetType().Assembly, nID) Then oPlottable.LibraryID = nID
    End Sub

    ' A new plottable of the class sProgId names (RootNamespace.Class); Nothing for an unknown one.
    Public Shared Function CreatePlottableObject(ByVal sProgId As String) As CPlottableBase
        Dim t As Type = Nothing
        If String.IsNullOrEmpty(sProgId) Then Return Nothing
        If Not mcolTypes.TryGetValue(sProgId, t) Then
            ' An unknown ProgId is looked up, ignoring case, in every assembly already loaded in
            ' the domain, and a match is cached for later calls.
            For Each oAssembly As Assembly In AppDomain.CurrentDomain.GetAssemblies()
                t = oAssembly.GetType(sProgId, False, True)
                If t IsNot Nothing Then Exit For
            Next
            If t Is Nothing OrElse t.IsAbstract OrElse Not t.IsSubclassOf(GetType(CPlottableBase)) Then Return Nothing
            mcolTypes(sProgId) = t
        End If
        Dim oPlottable As CPlottableBase = CType(Activator.CreateInstance(t), CPlottableBase)
        StampLibrary(oPlottable)
        Return oPlottable
    End Function

    ' sLibraryIdentifier is a ProgId or an indicator's display name.
    Public Shared Function CreateIndicatorObject(ByVal sLibraryIdentifier As String) As CIndicatorBase
        ' A registered display name is replaced by its ProgId; any other string is treated as a
        ' ProgId. A plottable that is not an indicator gives Nothing.
        If sLibraryIdentifier IsNot Nothing AndAlso gcolAllIndicators.ContainsKey(sLibraryIdentifier) Then sLibraryIdentifier = CStr(gcolAllIndicators(sLibraryIdentifier))
        Return TryCast(CreatePlottableObject(sLibraryIdentifier), CIndicatorBase)
    End Function

    Private Shared Function CreatePlottableForDelegate(ByVal sClassName As String) As INSPlottable
        Return CreatePlottableObject(sClassName)
    End Function

    Public Function CreateIndicatorObjectByName(ByVal sIndicatorName As String) As CIndicatorBase Implements IVotingEngineLib.CreateIndicatorObjectByName
        Return CreateIndicatorObject(sIndicatorName)
    End Function

    ''' <summary>
    ''' The caller receives the shared registries themselves, so changes made through them affect
    ''' every user.
    ''' </summary>
    Public Sub GetSDKCollections(ByRef colMethods As SortedList, ByRef colIndicators As SortedList, ByRef colSystems As SortedList)
        colMethods = gcolAllMethods
        colIndicators = gcolAllIndicators
        colSystems = gcolAllSystems
    End Sub

    ''' <summary>
    ''' Only display names are keys here, so a ProgId is not found.
    ''' </summary>
    Public Function ContainsIndicator(ByVal sName As String) As Boolean
        Return gcolAllIndicators.ContainsKey(sName)
    End Function

End Class
