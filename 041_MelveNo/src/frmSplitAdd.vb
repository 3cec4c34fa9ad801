''' <summary>
''' Shows a modal dialog for entering or editing one stock split (date, ratio, previous close and
''' close) against a price series, and hands the values back through ByRef arguments. AddEditSplit
''' keeps the series in moDP for the length of the call, fills the fields, shows the form and, on
''' OK, turns the text back into numbers. Changing the date looks up that day's closes and derives a
''' ratio and an adjusted previous close. OK closes the form only after ValidateData passes.
''' GetColonRatio and GetFPRatio convert between colon text such as "2:1" and the fractional ratio
''' 0.5.
''' </summary>
<ComClass("9DB3710D-1AD4-43FE-AAA1-78ECB75BB5B7", "8F0BCC10-C4EF-4189-B753-7F598BCFDCE3", "7FE25A3F-B5BF-4828-B5D1-2EF7B72746D4")> _
Public Class frmSplitAdd
    ''' <summary>
    ''' Price series read by GetPriceInfo and ScanForSplit; it is set at the start of AddEditSplit
    ''' and cleared once the dialog closes, so those helpers work only while the dialog is open.
    ''' </summary>
    Dim moDP As DrasaDex.COTDPBase
    Public Function AddEditSplit(ByVal oDP As DrasaDex.IOTDP, ByVal bEdit As Boolean, ByRef dSplit As Date, ByRef fRatio As Single, ByRef fPrevClose As Single, ByRef fClose As Single) As Boolean
        Dim sError As String = String.Empty

        Try
            ' Must be assigned before any txtDate text is set, because the TextChanged handler
            ' reads the series through GetPriceInfo.
            moDP = oDP
            If bEdit = True Then
                Me.Text = DrasaDex.modLocalize.TL("Edit Split for %1", oDP.Symbol)
            Else
                Me.Text = DrasaDex.modLocalize.TL("Add Split for %1", oDP.Symbol)
            End If

            If bEdit = True Then
                ' Setting the date fires txtDate_TextChanged, which fills ratio and closes from
                ' the series; the three assignments after it overwrite those with the caller's
                ' stored values.
                txtDate.Text = dSplit
                txtRatio.Text = GetColonRatio(fRatio)
                txtPrevClose.Text = fPrevClose
                txtClose.Text = fClose
            Else
                ' In add mode the date is prefilled only when a suspicious price jump is found;
                ' dSplit is left unchanged otherwise.
                If ScanForSplit(dSplit) = True Then
                    txtDate.Text = dSplit
                End If
            End If

            If Me.ShowDialog = Windows.Forms.DialogResult.OK Then
                moDP = Nothing
                ' These conversions rely on ValidateData having already accepted the date,
                ' previous close, close and ratio.
                dSplit = CDate(txtDate.Text)
                fRatio = GetFPRatio(txtRatio.Text)
                fPrevClose = CSng(txtPrevClose.Text)
                fClose = CSng(txtClose.Text)
                Return True
            Else
                moDP = Nothing
                Return False
            End If
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
        End Try

    End Function

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim sError As String = String.Empty

        Try

            If ValidateData() = True Then
                ' Setting DialogResult closes the modal form; on failed validation the form stays
                ' open for correction.
                Me.DialogResult = Windows.Forms.DialogResult.OK
            End If
            Exit Sub
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, True)
        End Try

    End Sub

    Private Sub txtDate_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDate.TextChanged
        Dim sError As String = String.Empty
        Dim fClose As Single
        Dim fPrevClose As Single
        Dim fSplit As Single

        Try
            ' The length check avoids looking up partial dates that already parse while the user
            ' is still typing.
            If IsDate(txtDate.Text) = True And txtDate.Text.Length >= 6 Then
                If GetPriceInfo(CDate(txtDate.Text), fClose, fPrevClose) = True Then
                    txtClose.Text = Format(fClose, "")
                    If fClose <> 0 Then
                        ' Example: previous close 100 and close 50 give fSplit 2, so the ratio is
                        ' 1/2, shown as "2:1", and the adjusted previous close becomes 100 × 0.5 =
                        ' 50.
                        fSplit = fPrevClose / fClose
                    Else
                        fSplit = 1
                    End If
                    ' fSplit is zero when the previous close is zero (the first record), so the
                    ' ratio falls back to "1" and the adjusted previous close stays 0.
                    If fSplit <> 0 Then
                        txtRatio.Text = GetColonRatio(1 / fSplit)
                    Else
                        txtRatio.Text = "1"
                    End If
                    txtPrevClose.Text = Format(fPrevClose * GetFPRatio(txtRatio.Text), "")
                Else
                    ' With no record on that exact date both closes reset to 0, and the ratio text
                    ' is left as it was.
                    txtClose.Text = "0"
                    txtPrevClose.Text = "0"
                End If
            End If
            Exit Sub
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, True)
        End Try
    End Sub

    Private Function ValidateData() As Boolean
        ' Checks run in order; the first failure shows its message and stops. The close price only
        ' has to be numeric, so zero or negative values pass.
        If IsDate(txtDate.Text) = False Then
            MsgBox("Invalid split date", MsgBoxStyle.Exclamation, "Invalid date")
            Return False
        End If

        If IsNumeric(txtPrevClose.Text) = False Then
            MsgBox("Invalid previous close. Enter a numeric value.", MsgBoxStyle.Exclamation, "Invalid previous close")
            Return False
        End If

        If CSng(txtPrevClose.Text) <= 0 Then
            MsgBox("Invalid previous close. Enter a positive value.", MsgBoxStyle.Exclamation, "Invalid previous close")
            Return False
        End If

        If IsNumeric(txtClose.Text) = False Then
            MsgBox("Invalid close price. Enter a numeric value.", MsgBoxStyle.Exclamation, "Invalid close price")
            Return False
        End If

        ' GetFPRatio returns 0 for text that is neither a known colon ratio nor numeric, so this
        ' catches both unknown text and an explicit 0.
        If GetFPRatio(txtRatio.Text) = 0 Then
            MsgBox("Invalid ratio.", MsgBoxStyle.Exclamation, "Invalid ratio")
            Return False
        End If

        Return True

    End Function

    Private Function GetPriceInfo(ByVal dSplit As Date, ByRef fClose As Single, ByRef fPrevClose As Single) As Boolean
        Dim lIndex As Integer

        ' Only a record whose date equals dSplit exactly counts; any other result leaves the
        ' function returning its default False.
        lIndex = moDP.FindRecordByDate(dSplit)

        If lIndex >= 0 Then
            If moDP.Date(lIndex) = dSplit Then
                fClose = moDP.Close(lIndex)
                ' Index 0 has no earlier record, so the previous close is reported as 0.
                If lIndex > 0 Then
                    fPrevClose = moDP.Close(lIndex - 1)
                Else
                    fPrevClose = 0
                End If
                Return True
            End If
        End If

    End Function

    Private Function ScanForSplit(ByRef dSplit As Date) As Boolean
        Dim fRatio As Single
        Dim bYes As Boolean
        Dim i As Integer

        DrasaDex.modMain.goMouse.Busy()

        ' Walks from the newest record backwards and stops at the first day whose close differs
        ' from the prior day's by a factor outside 0.75 to 1.25. Example: 100 then 50 gives 2,
        ' which is flagged.
        For i = moDP.NumRec - 1 To 1 Step -1
            If moDP.Close(i) <> 0 Then
                fRatio = Math.Abs(moDP.Close(i - 1) / moDP.Close(i))
                bYes = (fRatio <= 0.75 Or fRatio >= 1.25)
                If bYes = True Then
                    dSplit = moDP.Date(i)
                    ' Busy and Done are paired on both exit paths; with no match the function
                    ' returns its default False.
                    DrasaDex.modMain.goMouse.Done()
                    Return True
                End If
            End If
        Next i

        DrasaDex.modMain.goMouse.Done()

    End Function

    ''' <summary>
    ''' Tests run in order and the first match wins. The 5:3, 8:3 and 4:1 tests come first and match
    ''' only where that value is nearer than its neighbours; other overlapping bands resolve to the earlier
    ''' entry. Example: 0.52 is within 0.1 of 0.5 and within 0.15 of 0.6, and returns "2:1". Values
    ''' that match no band come back as plain numeric text.
    ''' </summary>
    Private Function GetColonRatio(ByVal fRatio As Single) As String
        If Math.Abs(fRatio - 0.6) < Math.Abs(fRatio - 0.5) AndAlso Math.Abs(fRatio - 0.6) < Math.Abs(fRatio - 0.666) Then
            Return "5:3"
        ElseIf Math.Abs(fRatio - 0.375) < Math.Abs(fRatio - 0.333) AndAlso Math.Abs(fRatio - 0.375) < Math.Abs(fRatio - 0.5) Then
            Return "8:3"
        ElseIf Math.Abs(fRatio - 0.25) < Math.Abs(fRatio - 0.333) AndAlso Math.Abs(fRatio - 0.25) < 0.15 Then
            Return "4:1"
        ElseIf Math.Abs(fRatio - 0.5) < 0.1 Then
            Return "2:1"
        ElseIf Math.Abs(fRatio - 0.333) < 0.1 Then
            Return "3:1"
        ElseIf Math.Abs(fRatio - 0.666) < 0.1 Then
            Return "3:2"
        ElseIf Math.Abs(fRatio - 0.8) < 0.1 Then
            Return "5:4"
        ElseIf Math.Abs(fRatio - 0.25) < 0.15 Then
            Return "4:1"
        ElseIf Math.Abs(fRatio - 0.6) < 0.15 Then
            Return "5:3"
        ElseIf Math.Abs(fRatio - 0.375) < 0.15 Then
            Return "8:3"
        ElseIf Math.Abs(fRatio - 0.909) < 0.15 Then
            Return "11:10"
        Else
            ' The Single is returned as its numeric text, e.g. 1.5 becomes "1.5"; GetFPRatio
            ' parses such text back.
            Return fRatio
        End If
    End Function

    Private Function GetFPRatio(ByVal sRatio As String) As Single
        ' Known colon strings map to exact fractions such as 1/3, so a round trip through
        ' GetColonRatio keeps full precision.
        Select Case Trim(sRatio)
            Case "2:1"
                Return 0.5
            Case "3:1"
                Return 1 / 3
            Case "3:2"
                Return 2 / 3
            Case "5:4"
                Return 0.8
            Case "4:1"
                Return 0.25
            Case "5:3"
                Return 0.6
            Case "8:3"
                Return 0.375
            Case "11:10"
                Return 10 / 11
            Case Else
                If IsNumeric(sRatio) = True Then
                    Return CSng(sRatio)
                Else
                    Return 0
                End If
        End Select
    End Function

    ''' <summary>
    ''' The generic title set here is replaced by the symbol-specific title that AddEditSplit
    ''' assigns.
    ''' </summary>
    Protected Overrides Sub TranslateForm()
        Me.Text = DrasaDex.modLocalize.TL("Add Split")
        cmdOK.Text = DrasaDex.modLocalize.TL("&OK")
        cmdCancel.Text = DrasaDex.modLocalize.TL("&Cancel")
        lblDate.Text = DrasaDex.modLocalize.TL("Date:")
        lblSplit.Text = DrasaDex.modLocalize.TL("Split:")
        lblPrevDay.Text = DrasaDex.modLocalize.TL("previous Day's Close")
        lblClose.Text = DrasaDex.modLocalize.TL("Split Date's Close")
        lblDescDate.Text = DrasaDex.modLocalize.TL("Date of the split.")
        lblDescSplit.Text = DrasaDex.modLocalize.TL("Ratio of pre close shares to post close shares.  (i.e. a 2 for 1 split would have a split ration of .5).")
        lblDescPrevClose.Text = DrasaDex.modLocalize.TL("Correct value for the closing price on the day before the split once it has been adjusted for the split.  To calculate, mulitiply the unadjusted closing price by the split ratio above.")
        lblDescClose.Text = DrasaDex.modLocalize.TL("As above, but using the closing price on the Day of the split.")
    End Sub


End Class
