' Holds assembly-wide shared state: a mouse object field and the trace file name.
Option Strict On
Option Explicit On
Option Infer Off




Module modGeneral

  Friend goMouse As DrasaDex.INSMouse
  ''' <summary>
  ''' Built from PROJECT_NAME_SHORT in modMain, so it resolves to "MoneyZone.txt".
  ''' </summary>
  Public Const VBTRACETXTFILE As String = PROJECT_NAME_SHORT & ".txt"

End Module
