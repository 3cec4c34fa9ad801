' About dialog that fills its texts from the assembly title, CSecurity's licensee name and
' customer number, and TL translations. The OK button closes it.
#Region "Imports"
Imports DrasaDex

#End Region

Partial Public Class frmAbout
	Inherits frmBase

    ''' <summary>
    ''' The When filter runs before the stack unwinds and receives the native exception pointers.
    ''' The text in sErrorNativeStack is added after the managed trace when the error is logged.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim sErrorNativeStack As String = String.Empty
        Try

            Close()
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sErrorNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sErrorNativeStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' Overrides the base form's translation step. The assembly title fills both the window
    ''' caption, through TL's %1 placeholder, and the product label.
    ''' </summary>
    Protected Overrides Sub TranslateForm()
        Dim atAttribute As System.Reflection.AssemblyTitleAttribute
        Dim acAttribute As System.Reflection.AssemblyCopyrightAttribute

        Dim oSecurity As New CSecurity
        atAttribute = System.Attribute.GetCustomAttribute(System.Reflection.Assembly.GetExecutingAssembly, GetType(System.Reflection.AssemblyTitleAttribute))
        acAttribute = System.Attribute.GetCustomAttribute(System.Reflection.Assembly.GetExecutingAssembly, GetType(System.Reflection.AssemblyCopyrightAttribute))

        Text = TL("About %1", atAttribute.Title)
        lblProduct.Text = atAttribute.Title
        lblCopyRight.Text = "Copyright " & Chr(169) & " 2006 Example Software, Inc. All Rights reserved."

        lblRegisteredTo.Text = TL("This product is licensed to:")
        lblUser.Text = oSecurity.UserName
        lblCustNumInfo.Text = TL("Customer Number:")
        lblCustNum.Text = "# " & oSecurity.CustomerNumber
        cmdOK.Text = TL("&OK")

    End Sub

End Class
