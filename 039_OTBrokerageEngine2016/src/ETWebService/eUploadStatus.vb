Namespace ETWebService

	' The state of a strategy's upload that UploadStatus reports (041 ETWebService4.vb).
	<System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://fenvelio.com/")>
	Public Enum eUploadStatus
		<System.Runtime.Serialization.EnumMember> Started
		<System.Runtime.Serialization.EnumMember> Completed
		<System.Runtime.Serialization.EnumMember> Failed
	End Enum

End Namespace
