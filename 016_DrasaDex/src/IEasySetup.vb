' Declares a named easy setup that holds a list of columns; TryGetColumn looks a column up by its
' ordinal, hands it out through ByRef and returns a Boolean.
Option Explicit On

<System.Runtime.InteropServices.Guid("5F19E879-62CA-4C55-90BB-7D085DCA58EB")>
Public Interface IEasySetup

    'UICOMPLETED
    ReadOnly Property Name() As String

    'UICOMPLETED
    ReadOnly Property Columns() As IList(Of IEasySetupColumn)

    'UICOMPLETED
    Function TryGetColumn(ByVal nOrdinal As Integer, ByRef oColumn As IEasySetupColumn) As Boolean

End Interface
