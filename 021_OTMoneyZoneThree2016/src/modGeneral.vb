''' <summary>
''' Declares one public text-file name constant that any code in the project can read, since members
''' of a module need no qualifier.
''' </summary>
Module modGeneral

    ' General
    Public Const VBTRACETXTFILE As String = "MoneyZone3.txt"

End Module
