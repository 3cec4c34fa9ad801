Imports System.IO
Imports Xunit

' Broker.ConnectionNames: the brokers whose settings the engine keeps in the brokerage database, plus the two built-in names, sorted.
Public Class BrokerTests

    <Fact>
    Public Sub ConnectionNamesListStoredBrokers()
        ' The error log is set up first because the brokerage code may write to it.
        DrasaDex.modOTError.InitError(Path.GetTempPath(), "OmniPilotTests.log")
        Dim sDir As String = OTUtility2016.modAppUtils.AppPath() & "/Brokerage"
        Directory.CreateDirectory(sDir)
        ' Deleting the database first keeps broker names from earlier runs out of the result.
        ' File.Delete does nothing if the file is absent.
        File.Delete(sDir & "/Brokerage.otd")
        ' Using closes the store before ConnectionNames reads it.
        Using oIni As New OTUtility2016.CIni(OTBrokerageEngine2016.CDBUtils.BrokerageDBPath, OTBrokerageEngine2016.CDBUtils.INITableName)
            oIni.SaveData("Brokerage Settings", "Zeta_UserID", "u")
            oIni.SaveData("Brokerage Settings", "Zeta_Password", "p")
            oIni.SaveData("Brokerage Settings", "Default Broker", "Zeta")
            ' Alpha's key lies outside "Brokerage Settings" and is expected to be left out. Zeta,
            ' named by three keys, appears once.
            oIni.SaveData("Other", "Alpha_UserID", "u")
        End Using
        Assert.Equal(New String() {"Elite Broker", "GXTrader", "Zeta"}, OTOmniPilotLanguage2016.Broker.ConnectionNames())
    End Sub

End Class
