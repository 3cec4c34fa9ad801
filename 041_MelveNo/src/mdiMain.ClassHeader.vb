#Region " mdiMain "

''' <summary>
''' The main MDI form.
''' </summary>
<ComClass("E8CFC054-7B9D-4FC6-BC26-5E8019A6AF61", "34DEF356-1F74-4803-BD42-7AFD6A25D7F2")> _
Partial Public Class mdiMain
    Inherits System.Windows.Forms.Form
    Implements DrasaDex.IOTProcessStatus

End Class

#End Region
