' Lets the user pick up to four sort columns, each ascending or descending, for a query and
' returns the query rebuilt with a new ORDER BY clause. Initialize must run first: it fills the
' four combo boxes from the field list, splits the incoming query into the text before its last
' ORDER BY (msPrefix) and the terms after it, and passes those terms to InitComboBoxes once per
' combo. Each call consumes the leading term, so the boxes receive the first through fourth terms
' in order. DisplayMe then shows the form modally, and on OK cmdOK_Click joins the choices into
' msOrderBy and msSQL, which the OrderBy and SQL properties return. Signal columns get display
' names from TranslateColumn and are switched to Descending whenever a combo's text names them.
Imports System.Runtime.InteropServices
Imports DrasaDex
Imports OTUtility2016

''' <summary>
''' Exposes the form to COM, using the three GUID constants below as its class, interface and events
''' identifiers.
''' </summary>
<ComClass(frmSort.ClassId, frmSort.InterfaceId, frmSort.EventsId)> _
Public Class frmSort
    Inherits DrasaDex.frmBase

#Region "Members"

	''' <summary>
	''' These are the COM identities given to the ComClass attribute; changing any of them gives the
	''' form a new identity to COM clients.
	''' </summary>
	Public Const ClassId As String = "287B40BA-4982-4960-B934-CA6D8300A30C"
	Public Const InterfaceId As String = "A4DE2443-B6CF-48B4-BDAE-C88A21B7CB8B"
	Public Const EventsId As String = "71FC6D50-1438-4975-97BF-BF6A99850362"

	''' <summary>
	''' Holds the query passed to Initialize until OK is pressed, then the prefix plus the rebuilt
	''' ORDER BY clause; returned by SQL.
	''' </summary>
	Private msSQL As String
	''' <summary>
	''' After Initialize, the original sort terms without the ORDER BY keywords (or the whole sort
	''' text when it has none); after OK, the newly chosen comma-separated terms.
	''' </summary>
	Private msOrderBy As String
	''' <summary>
	''' Query text before the last ORDER BY of the input; only assigned when the sort text contains
	''' ORDER BY.
	''' </summary>
	Private msPrefix As String

#End Region

	''' <summary>
	''' Combo item pairing the SQL field name (msField), used to build ORDER BY, with the text shown
	''' to the user; ToString returns the description, so the combo displays it and InitComboBoxes
	''' matches against it.
	''' </summary>
	Private Class CValueDescriptionPair
		Public msField As String
		Public msDescription As String

		Public Sub New(ByVal sField As String, ByVal sDescription As String)
			msField = sField
			msDescription = sDescription
		End Sub

		Public Overrides Function ToString() As String
			ToString = msDescription
		End Function

	End Class

#Region "Public Functions"

	''' <summary>
	''' Builds one term per non-blank combo, in order 1 to 4, so box 1 is the primary key. Example:
	''' Sig descending in box 1 and Symbol ascending in box 2 give "[Sig] DESC, [Symbol] ASC, ",
	''' which Trim and the dropped last character turn into "[Sig] DESC, [Symbol] ASC".
	''' </summary>
	Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
		Const sPROCEDURE As String = "frmSort.cmdOK_Click"
		
		Dim sNATErrorStack As String = String.Empty
		Try

			msOrderBy = ""
			If Len(Me.cmbSort1.Text) > 0 Then
				' The field comes from the selected item, not the displayed text, so a combo with
				' non-empty text must also have a selection; the blank first item has empty text
				' and is skipped.
				msOrderBy = "[" & CType(Me.cmbSort1.Items(Me.cmbSort1.SelectedIndex), CValueDescriptionPair).msField & "] " & TIIf(optASC1.Checked, "ASC, ", "DESC, ")
			End If

			If Len(Me.cmbSort2.Text) > 0 Then
				msOrderBy = msOrderBy & "[" & CType(Me.cmbSort2.Items(Me.cmbSort2.SelectedIndex), CValueDescriptionPair).msField & "] " & TIIf(optASC2.Checked, "ASC, ", "DESC, ")
			End If

			If Len(Me.cmbSort3.Text) > 0 Then
				msOrderBy = msOrderBy & "[" & CType(Me.cmbSort3.Items(Me.cmbSort3.SelectedIndex), CValueDescriptionPair).msField & "] " & TIIf(optASC3.Checked, "ASC, ", "DESC, ")
			End If

			If Len(Me.cmbSort4.Text) > 0 Then
				msOrderBy = msOrderBy & "[" & CType(Me.cmbSort4.Items(Me.cmbSort4.SelectedIndex), CValueDescriptionPair).msField & "] " & TIIf(optASC4.Checked, "ASC, ", "DESC, ")
			End If

			msOrderBy = Trim(msOrderBy)

			' Trim removes the trailing space, leaving the final comma as the last character,
			' which Substring drops.
			If Len(msOrderBy) > 0 Then
				msOrderBy = msOrderBy.Substring(0, Len(msOrderBy) - 1)
				msSQL = msPrefix & " ORDER BY " & msOrderBy
			Else
				' With no terms chosen the SQL is the prefix alone, so the query carries no ORDER
				' BY.
				msSQL = msPrefix
			End If

			' Setting DialogResult closes the modal form and makes DisplayMe return True; an
			' exception caught below skips this and leaves the dialog open.
			Me.DialogResult = Windows.Forms.DialogResult.OK

		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNATErrorStack)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNATErrorStack, True)

		End Try

	End Sub

	''' <summary>
	''' Restores the default sort: Signal descending first, then Adv or else Bars descending, or
	''' Symbol ascending when neither is listed; boxes 3 and 4 stay blank.
	''' </summary>
	Private Sub cmdDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDefault.Click

		Const sPROCEDURE As String = "frmSort.cmdDefault_Click"

		Dim sNATErrorStack As String = String.Empty
		Try

			' Clearing every selection first means the SelectedIndex checks below reflect only the
			' texts assigned here.
			Me.cmbSort1.SelectedIndex = -1
			Me.cmbSort2.SelectedIndex = -1
			Me.cmbSort3.SelectedIndex = -1
			Me.cmbSort4.SelectedIndex = -1

			Me.optDESC1.Checked = True
			' Assigning Text selects an item with matching text if one exists; SelectedIndex stays
			' -1 when none matches, which is how the fallbacks below detect a missing column.
			Me.cmbSort1.Text = "Signal"
			Me.optDESC2.Checked = True
			Me.cmbSort2.Text = "Adv"

			If (Me.cmbSort2.SelectedIndex = -1) Then
				Me.cmbSort2.Text = "Bars"
				If (Me.cmbSort2.SelectedIndex = -1) Then
					Me.cmbSort2.Text = "Symbol"
					Me.optASC2.Checked = True
				End If
			End If

		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNATErrorStack)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNATErrorStack, True)

		End Try

	End Sub

	''' <summary>
	''' The case-insensitive search matches both the plain Signal column and period-qualified names
	''' ending in "-Signal" from TranslateColumn, forcing them to Descending; each combo repeats the
	''' same rule.
	''' </summary>
	Private Sub cmbSort1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSort1.TextChanged
		Const sPROCEDURE As String = "frmSort.cmbSort1_TextChanged"

		Dim sNATErrorStack As String = String.Empty
		Try

			If InStr(cmbSort1.Text, "Signal", CompareMethod.Text) > 0 Then
				optDESC1.Checked = True
			End If

		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNATErrorStack)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNATErrorStack, True)

		End Try

	End Sub

	Private Sub cmbSort2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSort2.TextChanged
		Const sPROCEDURE As String = "frmSort.cmbSort2_TextChanged"

		Dim sNATErrorStack As String = String.Empty
		Try

			If InStr(cmbSort2.Text, "Signal", CompareMethod.Text) > 0 Then
				optDESC2.Checked = True
			End If

		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNATErrorStack)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNATErrorStack, True)

		End Try

	End Sub

	Private Sub cmbSort3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSort3.TextChanged
		Const sPROCEDURE As String = "frmSort.cmbSort3_TextChanged"

		Dim sNATErrorStack As String = String.Empty
		Try

			If InStr(cmbSort3.Text, "Signal", CompareMethod.Text) > 0 Then
				optDESC3.Checked = True
			End If

		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNATErrorStack)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNATErrorStack, True)

		End Try

	End Sub

	Private Sub cmbSort4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSort4.TextChanged
		Const sPROCEDURE As String = "frmSort.cmbSort4_TextChanged"

		Dim sNATErrorStack As String = String.Empty
		Try

			If InStr(cmbSort4.Text, "Signal", CompareMethod.Text) > 0 Then optDESC4.Checked = True

		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNATErrorStack)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNATErrorStack, True)

		End Try
	End Sub

	''' <summary>
	''' Shows the form modally between restoring and saving its position, with (100, 100) and the
	''' current size as defaults. Returns True only when closed through OK, and False when an
	''' exception is caught. Initialize must be called first so the combos are filled.
	''' </summary>
	Public Function DisplayMe() As Boolean
		Const sPROCEDURE As String = "frmSort.DisplayMe"

		Dim sNATErrorStack As String = String.Empty
		Try

            goGlobals.goIni.RestoreFormPosition(Me, New Point(100, 100), Me.Size)

            DisplayMe = (Me.ShowDialog = Windows.Forms.DialogResult.OK)

            goGlobals.goIni.SaveFormPosition(Me)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNATErrorStack)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNATErrorStack, False)
		End Try
	End Function


    ''' <summary>
    ''' Fills the combos from asFields and preselects them from the sort of sSQL; nPeriodicity and
    ''' nCompression decide which Sig field is shown as plain Signal.
    ''' </summary>
    Public Sub Initialize(ByVal sSQL As String, ByRef asFields() As String, _
nPeriodicity As DrasaDex.enuPeriodicity, _
nCompression As Short)
        Const sPROCEDURE As String = "frmSort.initialize"

        Dim sNATErrorStack As String = String.Empty
        Dim bSigColumn1 As Boolean
        Dim bSigColumn2 As Boolean
        Try

            Dim i As Integer
            Dim j As Integer
            Dim sField As String
            Dim sSort As String
            Dim sDescription As String
            Dim sOrderBy As String
            Dim oSQL As CSQL

            oSQL = New CSQL
            ' Keeps the incoming query so SQL returns it unchanged if the user cancels.
            msSQL = sSQL

            oSQL.SQL = sSQL

            sSort = oSQL.Sort
            ' Stripping table prefixes lets the sort terms match the bare field names listed in
            ' the combos.
            sSort = RemoveTablePrefix(sSort)

            Me.cmbSort1.Items.Clear()
            ' Each combo starts with a blank pair so a level can be left unused.
            Me.cmbSort1.Items.Add(New CValueDescriptionPair("", ""))
            Me.cmbSort2.Items.Clear()
            Me.cmbSort2.Items.Add(New CValueDescriptionPair("", ""))
            Me.cmbSort3.Items.Clear()
            Me.cmbSort3.Items.Add(New CValueDescriptionPair("", ""))
            Me.cmbSort4.Items.Clear()
            Me.cmbSort4.Items.Add(New CValueDescriptionPair("", ""))

            For i = 0 To UBound(asFields)
                sField = asFields(i)
                ' Fields containing an underscore are listed with the underscores removed and
                ' never count as the Signal column.
                If sField.Contains("_") Then
                    sDescription = sField.Replace("_", "")
                    bSigColumn2 = False
                Else
                    sDescription = TranslateColumn(sField, nPeriodicity, nCompression, bSigColumn2)
                End If
                ' bSigColumn1 is set after the first field shown as Signal is listed, so later
                ' fields that also translate to Signal are left out; Notes is never offered as a
                ' sort column.
                If (bSigColumn2 And bSigColumn1) Then
                    'do nothing
                ElseIf sDescription <> "Notes" Then
                    Me.cmbSort1.Items.Add(New CValueDescriptionPair(sField, sDescription))
                    Me.cmbSort2.Items.Add(New CValueDescriptionPair(sField, sDescription))
                    Me.cmbSort3.Items.Add(New CValueDescriptionPair(sField, sDescription))
                    Me.cmbSort4.Items.Add(New CValueDescriptionPair(sField, sDescription))
                End If
                If bSigColumn2 Then bSigColumn1 = True

            Next i

            ' "ORDER BY [Sig] DESC" gives msOrderBy "[Sig] DESC", since Mid from 9 skips the eight
            ' characters of ORDER BY. msPrefix gets the trimmed query text before the ORDER BY of sSQL.
            j = InStr(LCase(sSort), "order by ")
            ' Without ORDER BY the whole sort text becomes msOrderBy and no combo is preselected.
            If (j = 0) Then
                msOrderBy = sSort
            Else
                msOrderBy = Trim(Mid(sSort, j))
                msOrderBy = Trim(Mid(msOrderBy, 9))
                msPrefix = Trim(sSQL.Substring(0, InStrRev(LCase(sSQL), "order by ") - 1))
                ' A copy is passed because each InitComboBoxes call takes sOrderBy by reference
                ' and removes the term it used, leaving msOrderBy intact; the call order puts the
                ' first term in box 1.
                sOrderBy = msOrderBy
                InitComboBoxes(nPeriodicity, nCompression, sOrderBy, optASC1, optDESC1, Me.cmbSort1)
                InitComboBoxes(nPeriodicity, nCompression, sOrderBy, optASC2, optDESC2, Me.cmbSort2)
                InitComboBoxes(nPeriodicity, nCompression, sOrderBy, optASC3, optDESC3, Me.cmbSort3)
                InitComboBoxes(nPeriodicity, nCompression, sOrderBy, optASC4, optDESC4, Me.cmbSort4)
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNATErrorStack)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNATErrorStack, False)

        End Try

    End Sub

    ''' <summary>
    ''' Skips the text up to the second space (the ORDER BY keywords), splits the rest on commas,
    ''' rewrites each dotted term through ReplaceIndFieldNameWithMGFieldName and rejoins them. Text
    ''' with fewer than two spaces is returned unchanged. Example: "ORDER BY [T.Close] ASC" becomes
    ''' "ORDER BY [Close] ASC".
    ''' </summary>
    Private Function RemoveTablePrefix(ByVal sSortSQL As String) As String
        Dim asSort() As String
        Dim i As Integer
        Dim j As Integer
        Dim sSort As String
        Dim sOutSort As String
        Dim sSortField As String

        sSort = sSortSQL

        j = InStr(1, sSortSQL, " ")

        If j > 0 Then
            j = InStr(j + 1, sSortSQL, " ")
            If j > 0 Then
                sSortSQL = Mid(sSortSQL, j + 1)

                '------------------------------------------------------------------------------
                'Get each element of sort portion
                '------------------------------------------------------------------------------
                asSort = sSortSQL.Split(","c)

                sOutSort = "ORDER BY "

                For i = 0 To UBound(asSort)
                    j = InStr(1, asSort(i), ".")
                    If (j > 0) Then
                        sSortField = ReplaceIndFieldNameWithMGFieldName(asSort(i))
                    Else
                        sSortField = asSort(i)
                    End If

                    sOutSort = sOutSort & sSortField

                    ' Only a bare comma is added back; each element keeps any space that followed
                    ' its comma.
                    If (i < UBound(asSort)) Then sOutSort = sOutSort & ","

                Next i

                sSort = sOutSort
            End If
		End If
		RemoveTablePrefix = sSort
	End Function
	
	''' <summary>
	''' Expects a term shaped like "[Table.Column] dir": the text before the dot is the table part
	''' with its opening bracket, and everything after the first ] past the dot is the rest of the
	''' term. Three table names replace the whole field with a fixed name, e.g. "[IndGroups.Name]
	''' DESC" becomes "[MG_IG2] DESC"; any other table part is dropped, keeping the text after the
	''' dot.
	''' </summary>
	Private Function ReplaceIndFieldNameWithMGFieldName(ByVal sField As String) As String
		Dim j As Integer
		Dim i As Integer
		Dim sOutField As String
		Dim sFName As String
		
		j = InStr(1, sField, ".", CompareMethod.Text)
        ' The only caller passes terms containing a dot, so j is at least 1.
        sFName = sField.Substring(0, j - 1)
		
		' If no ] follows the dot, i is 0 and sOutField becomes the whole term.
		i = InStr(j, sField, "]", CompareMethod.Text)
		sOutField = Mid(sField, i + 1)
		
		If StrComp(UCase(sFName), "[INDGROUPS", CompareMethod.Text) = 0 Then
			sFName = "[MG_IG2]" & sOutField
		ElseIf StrComp(UCase(sFName), "[INDSUBGRPS", CompareMethod.Text) = 0 Then 
			sFName = "[MG_IG3]" & sOutField
		ElseIf StrComp(UCase(sFName), "[INDSECTORS", CompareMethod.Text) = 0 Then 
			sFName = "[MGSECT]" & sOutField
		Else 
			sFName = Mid(sField, j + 1)
		End If
		
		' Restores the opening bracket lost when the table part was cut; the MG replacements
		' already start with [ and are left as they are.
		If InStr(1, sFName, "]") > 0 And sFName.Substring(0, 1) <> "[" Then
			sFName = "[" & sFName
		End If
		
		ReplaceIndFieldNameWithMGFieldName = sFName
		
	End Function
	
	''' <summary>
	''' Turns a field name into combo text. bSigColumn is set only when the field equals the Sig
	''' field for the given periodicity and compression, shown as Signal. A Sig field of another
	''' period shows that period's short description plus "-Signal", using the main period when the
	''' profile has none; other recognised fields show their column part, and the rest show the name
	''' without underscores.
	''' </summary>
	Private Function TranslateColumn(ByVal sField As String, ByVal nPeriodicity As DrasaDex.enuPeriodicity, _
ByVal nCompression As Short, ByRef bSigColumn As Boolean) As String
        Dim oPeriod As New CPeriod
		Dim nCompress As Short
		Dim nPeriodic As DrasaDex.enuPeriodicity
		Dim sColumn As String
		Dim sDescription As String
		
		' Reset first because Initialize reuses one ByRef variable across all fields.
		bSigColumn = False
        If sField.Contains("_") = False Then
            ' When DeductPrefix succeeds, nPeriodic, nCompress and sColumn are read from its ByRef
            ' outputs below.
            If CPeriod.DeductPrefix(sField, nPeriodic, nCompress, sColumn) Then
                If StrComp(sColumn, "Sig", CompareMethod.Text) = 0 Then
                    sDescription = CPeriod.FieldPrefix(nPeriodicity, nCompression) & "Sig"
                    ' Compared case-insensitively with the prefix built from the periodicity and
                    ' compression passed in, so only that period's Sig becomes plain Signal.
                    If StrComp(sField, sDescription, CompareMethod.Text) = 0 Then
                        sDescription = "Signal"
                        bSigColumn = True
                    Else
                        oPeriod = CProfile.GetPeriod(nPeriodic, nCompress)
                        If oPeriod Is Nothing Then oPeriod = New CPeriod(goGlobals.MainPeriodicity, goGlobals.MainCompression)
                        sDescription = oPeriod.XShortDescription & "-Signal"
                    End If
                Else
                    sDescription = sColumn
                End If
                TranslateColumn = sDescription
            Else
                TranslateColumn = sField.Replace("_", "")
            End If
        Else
            TranslateColumn = sField.Replace("_", "")
        End If

    End Function

	''' <summary>
	''' Consumes the leading term of sSortOrder: checks the direction option, selects the matching
	''' combo item, then removes the term and its comma for the next call. Example: "[Sig] DESC,
	''' [Adv] ASC" finds " DESC" at 6, checks Descending, looks up "Sig" and leaves "[Adv] ASC".
	''' With no ASC or DESC in the text, nothing is selected and the text is left as is.
	''' </summary>
	Private Sub InitComboBoxes(ByVal nPeriodicity As DrasaDex.enuPeriodicity, ByVal nCompression As Short, _
	ByRef sSortOrder As String, _
	ByRef OptionAsc As System.Windows.Forms.RadioButton, _
	ByRef OptionDesc As System.Windows.Forms.RadioButton, _
	ByRef oCombo As System.Windows.Forms.ComboBox)
		Const sPROCEDURE As String = "frmSort.InitComboBoxes"
		
		Dim j As Integer
		Dim i As Integer
		Dim nPos As Integer
		Dim bFound As Boolean
        Dim bSigColumn As Boolean
		Dim sSortField As String
		Dim sSort As String
		Dim n As Short
		
		If Len(sSortOrder) < 1 Then Exit Sub
		
		i = InStr(UCase(sSortOrder), " ASC")
		j = InStr(UCase(sSortOrder), " DESC")
		
		' When both keywords occur, the earlier one belongs to the leading term, so the later
		' position is discarded.
		If i > 0 And j > 0 Then
			If i > j Then
				i = 0
			Else
				j = 0
			End If
		End If
		
		If i > 0 Then
			OptionAsc.Checked = True
			nPos = i
			' n is the length of " ASC" or " DESC", so nPos + n is the first character after the
			' keyword.
			n = 4
		ElseIf j > 0 Then 
			OptionDesc.Checked = True
			nPos = j
			n = 5
		Else 
			Exit Sub
		End If
		
		' The field is the text before the space preceding the keyword, with its brackets
		' stripped.
		sSort = RemoveSQLDelimiters(sSortOrder.Substring(0, nPos - 1))

        sSortField = TranslateColumn(sSort, nPeriodicity, nCompression, bSigColumn)
		
		For i = 0 To oCombo.Items.Count - 1
			' Matching is case-insensitive against the displayed description; selecting an item
			' raises the combo's TextChanged handler, which checks Descending for Signal names
			' even after Ascending was checked above.
			If StrComp(oCombo.Items(i).ToString, sSortField, CompareMethod.Text) = 0 Then
				oCombo.SelectedIndex = i
				bFound = True
				Exit For
			End If
		Next i
		
        If bFound = False Then
            ' Falls back to matching the column part alone, with sSort reused to receive it from
            ' DeductPrefix.
            CPeriod.DeductPrefix(sSort, nPeriodicity, nCompression, sSort)
            For i = 0 To oCombo.Items.Count - 1
                If StrComp(oCombo.Items(i).ToString, sSort, CompareMethod.Text) = 0 Then
                    oCombo.SelectedIndex = i
                    bFound = True
                    Exit For
                End If
            Next i
        End If
		
		
		' Removes the consumed term, then a leading comma and surrounding spaces.
		sSortOrder = Mid(sSortOrder, nPos + n)
		sSortOrder = Trim(sSortOrder)
        If sSortOrder.StartsWith(",") Then sSortOrder = Trim(Mid(sSortOrder, 2))
    End Sub

    ''' <summary>
    ''' Strips square brackets, handling dotted names part by part, e.g. "[T].[A]" becomes "T.A" and
    ''' "[Sig]" becomes "Sig". Text of two characters or fewer, or not both starting with [ and
    ''' ending with ], is returned unchanged.
    ''' </summary>
    Private Function RemoveSQLDelimiters(ByVal sField As String) As String
        Dim i As Integer
        If Len(sField) > 2 Then
            If sField.StartsWith("[") AndAlso sField.EndsWith("]") Then
                i = InStr(1, sField, ".")
                If i > 0 Then
                    sField = RemoveSQLDelimiters(Mid(sField, 1, i - 1)) & "." & RemoveSQLDelimiters(Mid(sField, i + 1, Len(sField) - i))
                Else
                    sField = Mid(sField, 2, Len(sField) - 2)
                End If
            End If
        End If
        RemoveSQLDelimiters = sField
    End Function

    ''' <summary>
    ''' Holds the original sort terms after Initialize and the new terms after OK, without the ORDER
    ''' BY keywords when the input had them.
    ''' </summary>
    Public ReadOnly Property OrderBy() As String
        Get
            Const sPROCEDURE As String = "frmSort.OrderBy.Get"

            Dim sNATErrorStack As String = String.Empty
            Try

                OrderBy = msOrderBy

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNATErrorStack)
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNATErrorStack, False)

            End Try

        End Get
    End Property
    ''' <summary>
    ''' Returns the input query until OK rebuilds it from msPrefix and the chosen terms.
    ''' </summary>
    Public ReadOnly Property SQL() As String
        Get
            Const sPROCEDURE As String = "frmSort.SQL.Get"

            Dim sNATErrorStack As String = String.Empty
            Try

                SQL = msSQL

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNATErrorStack)
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNATErrorStack, False)

            End Try

        End Get
    End Property
    ''' <summary>
    ''' Sets every caption and tooltip through TL, overriding the base form's translation hook.
    ''' </summary>
    Protected Overrides Sub TranslateForm()
        Me.Text = TL("")
        Me.fraOrder1.Text = TL("Sort by")
        Me.fraOrder2.Text = TL("Then by")
        Me.fraOrder3.Text = TL("Then by")
        Me.fraOrder4.Text = TL("Then by")
        Me.optASC1.Text = TL("&Ascending")
        Me.optASC2.Text = TL("&Ascending")
        Me.optASC3.Text = TL("&Ascending")
        Me.optASC4.Text = TL("&Ascending")
        Me.optDESC1.Text = TL("&Descending")
        Me.optDESC2.Text = TL("&Descending")
        Me.optDESC3.Text = TL("&Descending")
        Me.optDESC4.Text = TL("&Descending")
        Me.cmdDefault.Text = TL("&Default")
        Me.cmdOK.Text = TL("&OK")
        Me.cmdCancel.Text = TL("&Cancel")
        Me.ToolTip1.SetToolTip(Me.cmdDefault, TL("&Default"))
        Me.ToolTip1.SetToolTip(Me.cmdCancel, TL("&Cancel"))
        Me.ToolTip1.SetToolTip(Me.cmdOK, TL("&OK"))
        Me.ToolTip1.SetToolTip(Me.cmbSort1, TL("Select the first column to sort on."))
        Me.ToolTip1.SetToolTip(Me.cmbSort2, TL("Select the second column to sort on."))
        Me.ToolTip1.SetToolTip(Me.cmbSort3, TL("Select the third column to sort on."))
        Me.ToolTip1.SetToolTip(Me.cmbSort4, TL("Select the third column to sort on."))
        Me.ToolTip1.SetToolTip(Me.optASC1, TL("Select whether to sort ascending, or descending."))
        Me.ToolTip1.SetToolTip(Me.optASC2, TL("Select whether to sort ascending, or descending."))
        Me.ToolTip1.SetToolTip(Me.optASC3, TL("Select whether to sort ascending, or descending."))
        Me.ToolTip1.SetToolTip(Me.optASC4, TL("Select whether to sort ascending, or descending."))
        Me.ToolTip1.SetToolTip(Me.optDESC1, TL("Select whether to sort ascending, or descending."))
        Me.ToolTip1.SetToolTip(Me.optDESC2, TL("Select whether to sort ascending, or descending."))
        Me.ToolTip1.SetToolTip(Me.optDESC3, TL("Select whether to sort ascending, or descending."))
        Me.ToolTip1.SetToolTip(Me.optDESC4, TL("Select whether to sort ascending, or descending."))
    End Sub
#End Region


End Class
