' A calculation a series keeps over its bars (a moving average of one field, a simulation method's equity
' curve ...), found again by its type, term and parameters: its result arrays and the named values set on it.
Public Class CCalculationsBase

    Protected mnType As enuDPCalculationType
    Protected mnTerm As enuTerm
    Protected mafParams() As Single
    Protected mcolArrays As New Dictionary(Of Short, Single())
    Protected mcolStrings As New Dictionary(Of Integer, String)
    Protected mcolBooleans As New Dictionary(Of Integer, Boolean)

    Public Sub New(nType As enuDPCalculationType, nTerm As enuTerm, afParams() As Single)
        mnType = nType : mnTerm = nTerm : mafParams = If(afParams, New Single() {})
    End Sub

    Public ReadOnly Property CalculationType As enuDPCalculationType
        Get
            Return mnType
        End Get
    End Property

    Public ReadOnly Property ParameterValue(nIndex As Integer) As Single
        Get
            Return mafParams(nIndex)
        End Get
    End Property

    ' The result array nArrayIndex; Nothing before anything has set it.
    Public Function ArraySingleData(nArrayIndex As Short) As Single()
        Dim af() As Single = Nothing
        mcolArrays.TryGetValue(nArrayIndex, af)
        Return af
    End Function

    Public Sub SetArraySingleData(nArrayIndex As Short, ByRef afData() As Single)
        mcolArrays(nArrayIndex) = afData
    End Sub

    Public Property StringValue(nIndex As Integer) As String
        Get
            Dim s As String = ""
            mcolStrings.TryGetValue(nIndex, s)
            Return s
        End Get
        Set(value As String)
            mcolStrings(nIndex) = value
        End Set
    End Property

    Public Property BooleanValue(nIndex As Integer) As Boolean
        Get
            Dim b As Boolean
            mcolBooleans.TryGetValue(nIndex, b)
            Return b
        End Get
        Set(value As Boolean)
            mcolBooleans(nIndex) = value
        End Set
    End Property

    ' Works the result out from the bars of oDP; a calculation whose arrays are set by its owner (the
    ' equity curve) keeps them.
    Public Overridable Sub Calculate(oDP As CNSDPBase)
        If mnType = enuDPCalculationType.enuDPCalculationTypeCOTNetLongData Then
            ' From the commodity's COT reports the series carries (015 CCOTData.Item).
            Dim oCOT As IOTCOTCommodityData = TryCast(oDP.COTCmdtyData, IOTCOTCommodityData)
            If oCOT IsNot Nothing Then mcolArrays(0) = oCOT.NetLongs(oDP.ArrDate, oDP.NumRec)
            Exit Sub
        End If
        If mnType <> enuDPCalculationType.enuDPCalculationTypeSimpleMovAvg OrElse mafParams.Length < 2 Then Exit Sub
        ' Parameters: the periods and the bar field (enuDPField) averaged; bars before a full window stay 0.
        Dim nPeriods As Integer = CInt(mafParams(0))
        Dim afField() As Single
        Select Case CType(mafParams(1), enuDPField)
            Case enuDPField.Open : afField = oDP.ArrOpen
            Case enuDPField.High : afField = oDP.ArrHigh
            Case enuDPField.Low : afField = oDP.ArrLow
            Case enuDPField.Volume : afField = oDP.ArrVolume
            Case enuDPField.OpenInt : afField = oDP.ArrOpenInt
            Case Else : afField = oDP.ArrClose
        End Select
        If afField Is Nothing OrElse afField.Length < oDP.NumRec Then Exit Sub
        Dim afAvg(oDP.NumRec - 1) As Single, dSum As Double
        For i As Integer = 0 To oDP.NumRec - 1
            dSum += afField(i)
            If i >= nPeriods Then dSum -= afField(i - nPeriods)
            If nPeriods > 0 AndAlso i >= nPeriods - 1 Then afAvg(i) = CSng(dSum / nPeriods)
        Next
        mcolArrays(0) = afAvg
    End Sub

End Class

' A field of the bars.
Public Enum enuDPField
    Open
    High
    Low
    Close
    Volume
    OpenInt
End Enum
