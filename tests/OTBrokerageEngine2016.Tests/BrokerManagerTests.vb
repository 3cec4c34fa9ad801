Imports DrasaDex
Imports OTBrokerageEngine2016
Imports Xunit

Public Class BrokerManagerTests

    Public Sub New()
        modOTError.InitError(IO.Path.GetTempPath(), "OTBrokerageEngine2016.Tests.log")
    End Sub

    <Fact>
    Public Sub ListsTheStoredBrokersAndWidensTheChartOnceConnected()
        Dim oManager As IBrokerManager = New CBrokerManager
        Try
            Dim oIni As New OTUtility2016.CIni(CDBUtils.BrokerageDBPath, CDBUtils.INITableName)
            oIni.SaveData("Brokerage Settings", "Interactive Brokers_UserID", "u1")
            oIni.SaveData("Brokerage Settings", "Interactive Brokers_Password", "p1")
            Dim asBrokers() As String = Nothing
            Assert.Equal(2, oManager.BrokerList(asBrokers))
            Assert.Equal({"Interactive Brokers", "Paper"}, asBrokers)

            Dim oDP As New CNSDPBase
            Assert.Equal("Paper", oManager.DefaultBroker.Name)
            Assert.Equal(0, oManager.ChevronAreaWidth("C1", Nothing, oDP))
            oManager.DefaultBroker.Connect("u", "p", "Paper", "", 0, 0, "", "", 60, 0, "", "", "", "", False, "")
            Assert.True(oManager.ChevronAreaWidth("C1", Nothing, oDP) > 0)
        Finally
            oManager.Dispose()
        End Try
    End Sub

End Class
