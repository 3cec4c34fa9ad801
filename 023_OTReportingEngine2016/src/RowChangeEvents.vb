' The row-change event constructors the generated DataSets raise their events with.

Partial Public Class AccountData
    Partial Public Class AccountsRowChangeEvent
        ''' <summary>
        ''' Stores the changed row and the DataRowAction that says how it changed, so a row-change
        ''' handler can tell an add, a change and a delete apart.
        ''' </summary>
        Public Sub New(ByVal row As AccountsRow, ByVal action As Global.System.Data.DataRowAction)
            Me.eventRow = row
            Me.eventAction = action
        End Sub
    End Class
    Partial Public Class TransactionsRowChangeEvent
        ''' <summary>
        ''' Each DataSet nests its own TransactionsRowChangeEvent, so this one takes AccountData's
        ''' TransactionsRow and is a different type from the classes of the same name in
        ''' PositionData and TransactionData.
        ''' </summary>
        Public Sub New(ByVal row As TransactionsRow, ByVal action As Global.System.Data.DataRowAction)
            Me.eventRow = row
            Me.eventAction = action
        End Sub
    End Class
End Class

Partial Public Class PositionData
    Partial Public Class PositionsRowChangeEvent
        Public Sub New(ByVal row As PositionsRow, ByVal action As Global.System.Data.DataRowAction)
            Me.eventRow = row
            Me.eventAction = action
        End Sub
    End Class
    Partial Public Class TransactionsRowChangeEvent
        ''' <summary>
        ''' Takes PositionData's own TransactionsRow, which is distinct from the transaction rows of
        ''' the other DataSets.
        ''' </summary>
        Public Sub New(ByVal row As TransactionsRow, ByVal action As Global.System.Data.DataRowAction)
            Me.eventRow = row
            Me.eventAction = action
        End Sub
    End Class
End Class

Partial Public Class TransactionData
    Partial Public Class TransactionsRowChangeEvent
        Public Sub New(ByVal row As TransactionsRow, ByVal action As Global.System.Data.DataRowAction)
            Me.eventRow = row
            Me.eventAction = action
        End Sub
    End Class
End Class

Partial Public Class Equity
    Partial Public Class Equity_StatisticsRowChangeEvent
        ''' <summary>
        ''' Like the other constructors, it only records the row and the action. Raising the event
        ''' is left to the table that creates it.
        ''' </summary>
        Public Sub New(ByVal row As Equity_StatisticsRow, ByVal action As Global.System.Data.DataRowAction)
            Me.eventRow = row
            Me.eventAction = action
        End Sub
    End Class
    Partial Public Class Equity_TradesRowChangeEvent
        ''' <summary>
        ''' Holds a trade row of the Equity DataSet together with the action applied to it.
        ''' </summary>
        Public Sub New(ByVal row As Equity_TradesRow, ByVal action As Global.System.Data.DataRowAction)
            Me.eventRow = row
            Me.eventAction = action
        End Sub
    End Class
End Class
