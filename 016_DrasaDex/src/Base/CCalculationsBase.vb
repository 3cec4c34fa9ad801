Option Explicit On

' A calculation a data provider keeps for its callers under its type, term and parameters (e.g. a simulation
' method's equity curve, which the simulation names and fills and the equity-curve drawing reads): values and
' arrays of numbers by index.
Public Class CCalculationsBase
    Public ReadOnly CalculationType As enuDPCalculationType
    Public ReadOnly Term As enuTerm
    Public ReadOnly Parameters As Single()
    Private ReadOnly mcolStrings As New Dictionary(Of Integer, String)
    Private ReadOnly mcolBooleans As New Dictionary(Of Integer, Boolean)
    Private ReadOnly mcolArrays As New Dictionary(Of Integer, Single())

    Public Sub New(ByVal nType As enuDPCalculationType, ByVal nTerm As enuTerm, ByVal afParameters() As Single)
        CalculationType = nType : Term = nTerm : Parameters = If(afParameters, New Single() {})
    End Sub

    Public Property StringValue(ByVal nIndex As Integer) As String
        Get
            Dim s As String = Nothing
            Return If(mcolStrings.TryGetValue(nIndex, s), s, "")
        End Get
        Set(ByVal value As String)
            mcolStrings(nIndex) = value
        End Set
    End Property

    Public Property BooleanValue(ByVal nIndex As Integer) As Boolean
        Get
            Dim b As Boolean
            Return mcolBooleans.TryGetValue(nIndex, b) AndAlso b
        End Get
        Set(ByVal value As Boolean)
            mcolBooleans(nIndex) = value
        End Set
    End Property

    ' An array not yet set is empty.
    Public Function ArraySingleData(ByVal nArrayIndex As Short) As Single()
        Dim af() As Single = Nothing
        Return If(mcolArrays.TryGetValue(nArrayIndex, af), af, New Single() {})
    End Function

    Public Sub SetArraySingleData(ByVal nArrayIndex As Short, ByRef afData() As Single)
        mcolArrays(nArrayIndex) = afData
    End Sub
End Class
