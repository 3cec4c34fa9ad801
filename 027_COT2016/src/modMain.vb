Option Explicit On

' The COT program's start and globals: the database (goCOT), its connection and symbol list.
Public Module modMain

    Public goCOT As New CCOT
    Public gcnnADO As CADOConnection
    Public gdtSymbolsDataTable As DataTable
    Public goUtility As New CUtility
    Public gbStandALone As Boolean

    Public Sub Main()
        DrasaDex.modMain.goMouse = New CBusy
        Application.Run(New frmMain)
    End Sub

End Module
