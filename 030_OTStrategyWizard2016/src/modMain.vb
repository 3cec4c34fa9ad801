' Module holding shared contact text constants that other code can display.
Imports System.Reflection
Imports System.Windows.Forms
Imports DrasaDex
Imports DrasaDex.modOTError
Imports OTUtility2016

Public Module modMain

    Public Const AUTHOR_ADDRESS As String = "Jane Sample, PO Box 100, Exampletown, CA 00000"
    Public Const AUTHOR_ADDRESS_FULL As String = AUTHOR_ADDRESS & " , Phone #555-0100, author@mail.example"

End Module
