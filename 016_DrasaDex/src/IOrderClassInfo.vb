' Declares the settings one leg of a multi-leg order carries: its leg number, order class, option
' expiration, in-the-money flag, offset, roll, contract, share of quantity, and whether it is long
' or a leg.
Option Strict Off
Option Explicit On

Public Interface IOrderClassInfo

    Property LegID() As Integer
    Property OrderClass() As IOrder.enuOrderClass
    Property OptionExpiration() As Integer
    Property OptionITM() As Boolean
    Property OptionOffsetAmount() As Single
    Property OptionRoll() As Integer
    Property OptionContract() As IOption
    Property QuantityPercent() As Single
    Property IsLong() As Boolean
    Property IsLeg() As Boolean

End Interface
