' Partial form class with a constructor that builds the designer-defined controls, plus a
' picture-box array and two scale fields.
Option Compare Binary
Option Explicit On

Imports DrasaDex
Imports OTReportingEngine2016
Imports OTOmniVestAPI2016
Imports OTUtility2016
Imports OTLoadSave2016
Imports OTEditor2016
Imports OTToolbars2016
Imports MelveNo.modExport


Partial Public Class mdiMain

	''' <summary>
	''' VB bounds are inclusive, so this holds five picture boxes, indexed 0 to 4.
	''' </summary>
	Private mpicToolpad(4) As System.Windows.Forms.PictureBox
	Private mfTPPX As Single = 15.0!
	Private mfTPPY As Single = 15.0!

	''' <summary>
	''' Designer-created controls exist only after InitializeComponent runs.
	''' </summary>
	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

	End Sub

End Class
