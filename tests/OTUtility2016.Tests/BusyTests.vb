Imports DrasaDex
Imports OTUtility2016
Imports Xunit

Public Class BusyTests

    ''' <summary>
    ''' Serves both as the form whose pointer CBusy sets and as a notify callback; colSeen records
    ''' every pointer passed to UpdatePointer.
    ''' </summary>
    Private Class MouseForm
        Implements INSMouseForm, INSMouseCB
        Public Property MousePointer As enuMousePointers Implements INSMouseForm.MousePointer
        Public Property MouseIcon As Cursor Implements INSMouseForm.MouseIcon
        Public colSeen As New List(Of enuMousePointers)
        Public Sub UpdatePointer(nPointer As enuMousePointers) Implements INSMouseCB.UpdatePointer
            colSeen.Add(nPointer)
        End Sub
    End Class

    Public Sub New()
        modOTError.InitError(IO.Path.GetTempPath(), "otu_busy.log")
    End Sub

    <Fact>
    Public Sub HourGlassStacksAndDoneRestoresTheFormsPointer()
        Dim oForm As New MouseForm, oBusy As New CBusy With {.MouseForm = oForm}
        oBusy.AddNotify(oForm, "form")
        oBusy.DefaultMousePointer = enuMousePointers.enuArrow
        oBusy.HourGlass()
        ' HourGlass nests, so the second call must be matched by a second Done.
        oBusy.HourGlass()
        Assert.Equal(enuMousePointers.enuHourGlass, oForm.MousePointer)
        oBusy.Done()
        ' After one Done out of two, the busy state is still held.
        Assert.True(oBusy.IsBusy)
        oBusy.Done()
        Assert.False(oBusy.IsBusy)
        ' Once the count is back to zero, both the form and the last notification show
        ' DefaultMousePointer.
        Assert.Equal(enuMousePointers.enuArrow, oForm.MousePointer)
        Assert.Equal(enuMousePointers.enuArrow, oForm.colSeen.Last)
    End Sub

End Class
