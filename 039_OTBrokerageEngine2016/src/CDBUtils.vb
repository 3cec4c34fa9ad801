Imports OTUtility2016

' Where the brokerage engine keeps its database (the path 031 Broker.vb names) and the table of its settings.
Public Class CDBUtils
	Public Const INITableName As String = "INI"

	Public Shared Function BrokerageDBPath() As String
		Return AppPath() & "\Brokerage\Brokerage.otd"
	End Function
End Class
