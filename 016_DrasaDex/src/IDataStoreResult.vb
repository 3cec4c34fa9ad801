' Declares one stored data-set result, identified by instrument, timeframe and an Id string, that
' writes itself to a binary stream and reads itself back. FromBinary must read the fields in the
' same order ToBinary writes them, or a saved result cannot be reloaded.
Option Explicit On
Option Strict On

Imports System.IO

''' <summary>
''' Compression is Integer here, so under Option Strict it needs an explicit CShort to reach Short
''' timeframe parameters, and values outside -32768 to 32767 then throw.
''' </summary>
<System.Runtime.InteropServices.Guid("1C2432B4-3157-4FAC-AE61-DE3159E7F831")>
    Public Interface IDataStoreResult

    'UICOMPLETED
    ReadOnly Property Symbol() As String

    'UICOMPLETED
    ReadOnly Property Country() As String

    'UICOMPLETED
    ReadOnly Property Exchange() As String

    'UICOMPLETED
    ReadOnly Property SymbolType() As enuSymbolType

    'UICOMPLETED
    ReadOnly Property Periodicity() As enuPeriodicity

    'UICOMPLETED
    ReadOnly Property Compression() As Integer

    'UICOMPLETED
    ReadOnly Property Id() As String

    'UICOMPLETED
    Sub ToBinary(ByVal oWriter As BinaryWriter)

    'UICOMPLETED
    Sub FromBinary(ByVal oBin As BinaryReader)

End Interface
