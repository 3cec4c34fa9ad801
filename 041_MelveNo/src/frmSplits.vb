' Asks through a modal dialog whether every split should be activated or deactivated, and hands
' the choice back to the caller through a ByRef flag. TranslateForm sets the localized captions,
' and AdjustSplits shows the form and reads the option buttons once it closes.
Imports System.Windows.Forms
Imports DrasaDex.modLocalize
Imports DrasaDex.modOTError
<ComClass("CE104784-401E-470B-908E-9C906CA0FC54", "4DB690D4-B8CF-4852-BEA1-6769DE915C84", "B42068BC-8EE6-4F0C-8A29-FFE60D983816")> _
Public Class frmSplits
    Inherits DrasaDex.frmBase

    ''' <summary>
    ''' Returns True only when the dialog closes with OK, and bReverse is written only then, so on
    ''' Cancel the caller's value stays as it was. If an exception passes FilterNativeException it
    ''' is logged, and the function returns its default of False.
    ''' </summary>
    Public Function AdjustSplits(ByRef bReverse As Boolean) As Boolean
        Const sPROC As String = "frmSplits.AdjustSplits"

        Dim sErrorDescription As String = String.Empty

        Try

            If Me.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' bReverse becomes True whenever Activated is unchecked. For example, choosing
                ' Deactivated gives bReverse = True.
                bReverse = Not optActivated.Checked
                Return True
            Else
                Return False
            End If
            
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sErrorDescription)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrorDescription, False)
        End Try


    End Function

    Protected Overrides Sub TranslateForm()
        ' Translate the form controls to the selected local language
        ' 
        Me.Text = TL("Split Adjustment")
        lblSplits.Text = TL("All Splits should be:")
        optActivated.Text = TL("Activated")
        optDeactivated.Text = TL("Deactivated")
        lblExplanation.Text = TL("Clik OK to Activate/Deactivate all splits for all selected Easy Data or Metastock symbols.") & vbCrLf & _
                              TL("Use the Data Editor to manage splits for a particular symbol.")
        cmdOK.Text = TL("&OK")
        cmdCancel.Text = TL("&Cancel")
    End Sub
End Class
