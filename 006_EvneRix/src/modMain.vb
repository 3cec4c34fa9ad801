Option Strict On
Option Explicit On

Imports System
Imports DrasaDex.modOTError

' System.EnterpriseServices (for CStoreEngine) declares its own tagMSG in the root namespace, which this unused alias
' clashes with (BC31403); its target exists nowhere.
' Imports tagMSG = DrasaDex.modOTWin32.tagMSG

Module modMain

''' <summary>
''' The full and short project names hold the same value here.
''' </summary>
Friend Const PROJECT_NAME As String = "DataStoreEngine"
Friend Const PROJECT_NAME_SHORT As String = "DataStoreEngine"
Friend Const PROJECT_NAMESPACE As String = "EvneRix"

End Module
