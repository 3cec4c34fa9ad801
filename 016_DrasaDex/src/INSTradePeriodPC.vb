Option Explicit On

<System.Runtime.InteropServices.Guid(INSTradePeriodPCGUID)>
Public Interface INSTradePeriodPC
    ReadOnly Property NumBarsPerYear() As Integer
    ReadOnly Property Exchange() As String
    ''' <summary>
    ''' This ConvertDateToTBO takes only a date and returns a Single. IOTDP.ConvertDateToTBO adds a
    ''' periodicity and a compression, and IOTDP.TBO is an Integer.
    ''' </summary>
    Function ConvertDateToTBO(ByVal dDate As Date) As Single
    Function MakeTradeDate(ByVal dDate As Date) As Date
    Function MakeOpenDate(ByVal dDate As Date) As Date
    Function MakeCloseDate(ByVal dDate As Date) As Date
    Function NextTradeDate(ByVal dDate As Date) As Date
    Function PrevTradeDate(ByVal dDate As Date) As Date
    Function DateBarsAfter(ByVal dDate As Date, ByVal nBars As Integer) As Date
    Function NumTradeBarsBetween(ByVal dStartDate As Date, ByVal dEndDate As Date) As Integer
    Function IsValidDate(ByVal dDate As Date) As Boolean
    ''' <summary>
    ''' GetDateBounds returns both bounds through ByRef parameters, so the caller's two Date
    ''' variables can be overwritten rather than a value being returned.
    ''' </summary>
    Sub GetDateBounds(ByRef dMinDate As Date, ByRef dMaxDate As Date)
    Function IsHoliday(ByVal dDate As Date) As Boolean
    ReadOnly Property NumSessions() As Integer
    ReadOnly Property HasOvernightSessions() As Boolean
    ''' <summary>
    ''' AdjustDailyDate is a Sub, so its result comes back only through the ByRef dTradeDate. dDate
    ''' is passed by value.
    ''' </summary>
    Sub AdjustDailyDate(ByVal dDate As Date, ByVal bNext As Boolean, ByRef dTradeDate As Date)
End Interface
