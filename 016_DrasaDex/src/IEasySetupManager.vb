' Declares the store of named easy setups, with a default, a global default and a switch that
' selects the default setup when there is no signal. Setups load from a path, save, compile and
' are edited, and a setup is found by name through the Default Setup property or TryGetSetup.
' Timeframes are coded to strings and decoded back, colours convert between an index and a value,
' including a GDI form, and GetRuleFormula hands out a rule's formula by setup, column and rule
' priority. ExtractDrawInfo and ExtractTooltipInfo unpack a setup data string for the active
' timeframe.
Option Explicit On
<System.Runtime.InteropServices.Guid("D5C0E8BD-26BC-4B4C-89DA-02D2582DA257")>
Public Interface IEasySetupManager

    'UICOMPLETED
    Property DefaultSetup() As String

    'UICOMPLETED
    Property GlobalDefaultSetup() As String

    'UICOMPLETED
    Property UseDefaultSetupWhenNoSignal() As Boolean


    'UICOMPLETED
    ReadOnly Property NumSquaresDefined() As Integer

    'UICOMPLETED
    ReadOnly Property Setups() As IList(Of IEasySetup)

    'UICOMPLETED
    Default ReadOnly Property Setup(ByVal sName As String) As IEasySetup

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
    Function TryGetSetup(ByVal sName As String, ByRef oSetup As IEasySetup) As Boolean

    'UICOMPLETED
    Function CodeTimeframe(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As String

    'UICOMPLETED
    Function DecodeTimeframe(ByVal sCode As String, ByRef nPeriodicity As enuPeriodicity, ByRef nCompression As Short) As Boolean

    'UICOMPLETED
    Function GetColorIndex(ByVal nColor As Integer) As Integer

    'UICOMPLETED
    Function GetColor(ByVal nColorIndex As Integer) As Integer

    'UICOMPLETED
    Function GetColorGDI(ByVal nColorIndex As Integer) As Integer

    'UICOMPLETED
    Function GetRuleFormula(ByVal sSetupName As String, ByVal nColumn As Integer, ByVal nRulePriority As Integer, ByRef sFormula As String) As Boolean


    'UICOMPLETED
    Function ExtractDrawInfo(ByVal nActivePeriodicity As enuPeriodicity, ByVal nActiveCompression As Integer, ByVal sSetupData As String, ByRef anColors() As Integer, ByRef abCurrentTimeframe() As Boolean) As Integer

    'UICOMPLETED
    Function ExtractTooltipInfo(ByVal nActivePeriodicity As enuPeriodicity, ByVal nActiveCompression As Integer, ByVal sSetupData As String, ByVal nSubColIndex As Integer) As String

End Interface
