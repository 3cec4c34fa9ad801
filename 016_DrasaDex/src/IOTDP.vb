Option Explicit On

''' <summary>
''' IOTDP inherits INSDP, so an implementer must provide INSDP's members in addition to those
''' declared here.
''' </summary>
<System.Runtime.InteropServices.Guid(IOTDPGUID)>
Public Interface IOTDP
    Inherits INSDP

    ' Bar-series members callers use on IOTDP beyond INSDP (as CNSDPBase holds them).
    ReadOnly Property NumRec() As Integer
    ReadOnly Property Symbol() As String
    ReadOnly Property Country() As String
    ReadOnly Property Exchange() As String
    ReadOnly Property SymbolType() As enuSymbolType
    ReadOnly Property Periodicity() As enuPeriodicity
    ReadOnly Property Compression() As Short
    ReadOnly Property TradePeriodPC() As INSTradePeriodPC
    ''' <summary>
    ''' Date is bracketed because it is a Visual Basic keyword; callers still write oDP.Date(lRec).
    ''' </summary>
    ReadOnly Property [Date](ByVal lRec As Integer) As Date
    Function ConvertDateToTBO(ByVal dDate As Date, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As Single
    Function ConvertTBOToDate(ByVal fTBO As Single, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As Date
    ''' <summary>
    ''' oCOT and oSeasonality are typed Object, so no compile-time type check applies to them.
    ''' bRealTime is Optional and defaults to False.
    ''' </summary>
    Sub Initialize(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal dTickSize As Double, ByVal oPeriod As IPeriod, ByVal oTradePeriod As INSTradePeriodPC, ByVal oDPMgr As IOTDPMgr, ByVal oCOT As Object, ByVal oSeasonality As Object, Optional ByVal bRealTime As Boolean = False)
    Function ReduceDataByStartDate(ByVal dStartDate As Date) As Boolean
    Sub ProcessDP(ByVal bRecalc As Boolean, ByVal bNotify As Boolean, ByVal nStartRec As Integer, ByVal bRealTime As Boolean)
    Function GetSymbolObject() As INSSymbol
    ''' <summary>
    ''' When nNumRec is omitted, Copy receives Integer.MaxValue (2147483647). The result is the
    ''' concrete CNSDPBase, not an interface.
    ''' </summary>
    Function Copy(Optional ByVal nNumRec As Integer = Integer.MaxValue) As CNSDPBase
    ReadOnly Property TBO(ByVal lRec As Integer) As Integer
    ''' <summary>
    ''' FindRecordByTBO takes the Integer form that the TBO property yields, not the Single that
    ''' ConvertDateToTBO returns.
    ''' </summary>
    Function FindRecordByTBO(ByVal lTBO As Integer) As Integer
End Interface
