' Sets edition and version labels and clips the form to a custom outline in Initialize, then moves
' it upward on Load, logging exceptions the filter accepts.
Imports DrasaDex

Friend Class frmSplash
    Inherits System.Windows.Forms.Form

	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub

	Public Sub Initialize(ByVal sEdition As String, ByVal sVersion As String)
		Dim maskPath As New Drawing2D.GraphicsPath
		' Size must be set first because the mask shapes below are computed from Width and Height.
		Me.Size = New Size(384, 256)
		lblEdition.Text = sEdition
		lblVersion.Text = sVersion
		maskPath.FillMode = Drawing2D.FillMode.Winding
		' Winding unions the shapes: at 384x256 the body ends at row 237, and the strip and pie
		' add a lower tab from x 261 to 384.
		maskPath.AddRectangle(Rectangle.FromLTRB(0, 0, Me.Width, Me.Height - 19))
		maskPath.AddRectangle(Rectangle.FromLTRB(Me.Width - 123, Me.Height - 19, Me.Width - 19, Me.Height))
		maskPath.AddPie(Rectangle.FromLTRB(Me.Width - 40, Me.Height - 44, Me.Width, Me.Height), 0, 90)
		Me.Region = New Region(maskPath)
	End Sub

    Private Sub frmSplash_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim sTmp As String = vbNullString

        Try

            'put the splash screen approximately in the center of the screen
            Top = Top - 100

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sTmp)
            ' Runs only when the filter returns True, with sTmp appended to the logged stack
            ' trace.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sTmp, True)
        End Try
    End Sub
End Class
