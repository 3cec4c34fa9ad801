' Declares one leg of a multi-leg order, with its symbol, symbol type, option contract, order
' action, last price and quantity. Legs are comparable, so they can be sorted, and copy themselves
' through Clone or CopyProperties. They also write to and read from binary streams, and FromBinary
' must read fields in the order ToBinary writes them.
Option Explicit On

Imports System.IO

<System.Runtime.InteropServices.Guid("C893C930-567E-4016-9E35-03DEB87D0847")>
    Public Interface IMultiLeg
    Inherits IComparable

    'UICOMPLETED
    Function Clone() As IMultiLeg

    'UICOMPLETED
    Sub CopyProperties(ByVal oMultiLegSource As IMultiLeg)

    'UICOMPLETED
    Sub ToBinary(ByVal oWriter As BinaryWriter)

    'UICOMPLETED
    Sub FromBinary(ByVal oReader As BinaryReader)

    'UICOMPLETED
    Property Symbol() As String

    'UICOMPLETED
    Property SymbolType() As enuSymbolType

    'UICOMPLETED
    Property OptionContract() As IOption

    'UICOMPLETED
    Property OrderAction() As IOrder.enuOrderAction

    'UICOMPLETED
    Property LastPrice() As Double

    'UICOMPLETED
    Property Quantity() As Single

End Interface
