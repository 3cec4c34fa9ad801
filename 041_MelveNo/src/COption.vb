Option Explicit On

Imports System.IO
Imports DrasaDex

' One option contract as its symbol, underlying, side, strike and expiry name it (no market data): the contract
' the option-data loader (CTempLoadOpraOptionData) and its dialog (frmTempOptionValidation) look up.
Public Class COption
    Implements IOption

    ''' <summary>
    ''' Symbol, OldSymbol and UnderlyingSymbol start as empty strings rather than Nothing, so
    ''' ToBinary can write a new COption before any value is set.
    ''' </summary>
    Public Property Symbol() As String = "" Implements IOption.Symbol
    Public Property OldSymbol() As String = "" Implements IOption.OldSymbol
    Public Property UnderlyingSymbol() As String = "" Implements IOption.UnderlyingSymbol
    ''' <summary>
    ''' The brackets are needed because Call is a Visual Basic keyword.
    ''' </summary>
    Public Property [Call]() As Boolean Implements IOption.Call
    Public Property StrikePrice() As Single Implements IOption.StrikePrice
    Public Property ExpirationDate() As Date Implements IOption.ExpirationDate
    ''' <summary>
    ''' A new COption has Unit 1 and IsFromRealChain True until CopyProperties or FromBinary sets
    ''' them.
    ''' </summary>
    Public Property Unit() As Integer = 1 Implements IOption.Unit
    Public Property IsFromRealChain() As Boolean = True Implements IOption.IsFromRealChain
    Public Property Type() As enuOptionType Implements IOption.Type

    ''' <summary>
    ''' IsRegular, IsWeekly and IsQuarterly each test Type, so at most one of them is True, and a
    ''' Type outside those three makes all of them False.
    ''' </summary>
    Public ReadOnly Property IsRegular() As Boolean Implements IOption.IsRegular
        Get
            Return Type = enuOptionType.enuRegular
        End Get
    End Property

    Public ReadOnly Property IsWeekly() As Boolean Implements IOption.IsWeekly
        Get
            Return Type = enuOptionType.enuWeekly
        End Get
    End Property

    Public ReadOnly Property IsQuarterly() As Boolean Implements IOption.IsQuarterly
        Get
            Return Type = enuOptionType.enuQuarterly
        End Get
    End Property

    ''' <summary>
    ''' Clone gives a separate COption filled through CopyProperties, so a property left out of
    ''' CopyProperties is also lost from clones.
    ''' </summary>
    Public Function Clone() As IOption Implements IOption.Clone
        Dim oClone As New COption
        oClone.CopyProperties(Me)
        Return oClone
    End Function

    ''' <summary>
    ''' The Is properties are not copied, because they follow from Type.
    ''' </summary>
    Public Sub CopyProperties(ByVal oSource As IOption) Implements IOption.CopyProperties
        Symbol = oSource.Symbol
        OldSymbol = oSource.OldSymbol
        UnderlyingSymbol = oSource.UnderlyingSymbol
        [Call] = oSource.Call
        StrikePrice = oSource.StrikePrice
        ExpirationDate = oSource.ExpirationDate
        Unit = oSource.Unit
        IsFromRealChain = oSource.IsFromRealChain
        Type = oSource.Type
    End Sub

    ''' <summary>
    ''' FromBinary reads back in exactly this order and with these types, so adding, removing or
    ''' reordering a field makes streams written before the change unreadable.
    ''' </summary>
    Public Sub ToBinary(ByVal oWriter As BinaryWriter) Implements IOption.ToBinary
        oWriter.Write(Symbol)
        oWriter.Write(OldSymbol)
        oWriter.Write(UnderlyingSymbol)
        oWriter.Write([Call])
        oWriter.Write(StrikePrice)
        ' The date is stored as the Int64 from Date.ToBinary, which keeps its DateTimeKind for
        ' Date.FromBinary.
        oWriter.Write(ExpirationDate.ToBinary)
        oWriter.Write(Unit)
        oWriter.Write(IsFromRealChain)
        ' Type is written as its Int32 value, and FromBinary casts that number back without
        ' checking it.
        oWriter.Write(CInt(Type))
    End Sub

    Public Sub FromBinary(ByVal oReader As BinaryReader) Implements IOption.FromBinary
        Symbol = oReader.ReadString
        OldSymbol = oReader.ReadString
        UnderlyingSymbol = oReader.ReadString
        [Call] = oReader.ReadBoolean
        StrikePrice = oReader.ReadSingle
        ExpirationDate = Date.FromBinary(oReader.ReadInt64)
        Unit = oReader.ReadInt32
        IsFromRealChain = oReader.ReadBoolean
        Type = CType(oReader.ReadInt32, enuOptionType)
    End Sub

    ' By symbol, as the chains sort their contracts.
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        ' The comparison ignores case, so "ABC" and "abc" sort as equal, and obj must be an
        ' IOption for the cast to succeed.
        Return String.Compare(Symbol, CType(obj, IOption).Symbol, StringComparison.OrdinalIgnoreCase)
    End Function

End Class
