Option Strict Off
Option Explicit On

Partial Class mdiMain
#Region "Windows Form Designer generated code "	
	Public WithEvents ImageListAnimation As System.Windows.Forms.ImageList
#End Region 
End Class
