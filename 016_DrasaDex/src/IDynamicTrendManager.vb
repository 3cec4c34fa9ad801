' Declares the store of named dynamic trends, which loads from a path, saves, compiles, edits and
' is disposed, and which finds a trend by name through the Default Trend property or TryGetTrend.
' CodeTimeframe turns a periodicity and compression pair into a string code, and DecodeTimeframe
' turns it back, reporting with a Boolean. ExtractDrawInfo unpacks a trend data string for the
' active timeframe into colour and value arrays and a display flag, and returns an Integer.
Option Explicit On

Imports DrasaDex.CIndicatorLibBase

<System.Runtime.InteropServices.Guid("459A035D-95AE-4B72-A769-9F728CC5DD41")>
    Public Interface IDynamicTrendManager

    'UICOMPLETED
    Property DefaultTrend() As String

    'UICOMPLETED
    ReadOnly Property Trends() As IList(Of IDynamicTrend)

    'UICOMPLETED
    Default ReadOnly Property Trend(ByVal sName As String) As IDynamicTrend

    'UICOMPLETED
    Sub Load(ByVal sPath As String)

    'UICOMPLETED
    Sub Save()

    'UICOMPLETED
    Sub Compile()

    'UICOMPLETED
    Sub Dispose()

    'UICOMPLETED
    Function Edit() As Boolean

    'UICOMPLETED
    Function TryGetTrend(ByVal sName As String, ByRef oTrend As IDynamicTrend) As Boolean

    'UICOMPLETED
    Function CodeTimeframe(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As String

    'UICOMPLETED
    Function DecodeTimeframe(ByVal sCode As String, ByRef nPeriodicity As enuPeriodicity, ByRef nCompression As Short) As Boolean

    'UICOMPLETED
    Function ExtractDrawInfo(ByVal nActivePeriodicity As enuPeriodicity, ByVal nActiveCompression As Integer, ByVal sDynamicTrendData As String, ByRef bDisplayNumericValues As Boolean, ByRef anColors() As Integer, ByRef anValues() As Integer) As Integer


    ' Implemented by 041 CDynamicTrendManager.
    Sub SetTrend(oTrend As IDynamicTrend)
    ''' <summary>
    ''' Add takes a trend object, while Remove, Delete, Rename and Contains all work by name, so the
    ''' trend name acts as the key; Contains and IsValidTrendName give Booleans a caller can test
    ''' before Add or Rename.
    ''' </summary>
    Sub Add(oTrend As IDynamicTrend)
    Sub Remove(sName As String)
    Sub Delete(sName As String)
    Sub Rename(sOldName As String, sNewName As String)
    Function Contains(sName As String) As Boolean
    Function IsValidTrendName(sTrendName As String) As Boolean
End Interface
