Imports OTUtility2016

' The broker settings the engine keeps in its database (CDBUtils.BrokerageDBPath, table CDBUtils.INITableName):
' per broker the items "<broker>_UserID" and "<broker>_Password" of the section "Brokerage Settings" (see CTesting).
Public Class CBrokerSettings
	Implements IDisposable

	Private Const INI_SECTION_SETTINGS As String = "Brokerage Settings"
	Private Const INI_ITEM_USERID As String = "_UserID"

	Private moDB As dao.Database

	Public Sub New(sDBPath As String)
		moDB = goDBEngine().OpenDatabase(sDBPath)
	End Sub

	' The names of the brokers whose settings are stored, in table order; returns their count.
	Public Function GetNames(ByRef asNames() As String) As Integer
		Dim colNames As New List(Of String)
		moDB.TableDefs.Refresh()
		For Each td As dao.TableDef In moDB.TableDefs
			If String.Compare(td.Name, CDBUtils.INITableName, True) <> 0 Then Continue For
			Dim rs As dao.Recordset = moDB.OpenRecordset("SELECT [Section], [Item] FROM [" & CDBUtils.INITableName & "]")
			Do While Not rs.EOF
				Dim sItem As String = CStr(rs.Fields("Item").Value)
				If String.Compare(CStr(rs.Fields("Section").Value), INI_SECTION_SETTINGS, True) = 0 AndAlso sItem.EndsWith(INI_ITEM_USERID, StringComparison.OrdinalIgnoreCase) Then
					Dim sName As String = sItem.Substring(0, sItem.Length - INI_ITEM_USERID.Length)
					If sName.Length > 0 AndAlso Not colNames.Contains(sName, StringComparer.OrdinalIgnoreCase) Then colNames.Add(sName)
				End If
				rs.MoveNext()
			Loop
			rs.Close()
		Next
		asNames = colNames.ToArray()
		Return colNames.Count
	End Function

	Public Sub Dispose() Implements IDisposable.Dispose
		If moDB IsNot Nothing Then moDB.Close()
		moDB = Nothing
	End Sub

End Class
