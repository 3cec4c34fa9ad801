Option Explicit On

' One day of an optionable's modeled/downloaded history.
Public Structure TypeOptionableHistoryRecord
    Dim dDate As Date
End Structure
