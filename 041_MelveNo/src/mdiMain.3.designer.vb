<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class mdiMain
	Inherits System.Windows.Forms.Form

End Class
