' Holds a grid of display fields and saves it to an INI section named DynamicFL, or DynamicFLEasy
' in easy mode. The grid is an outer sorted list of row keys, each mapping to a sorted list of
' column keys and CFLField objects. Load fills the grid from that section, or from built-in
' defaults when the section is absent, and Save writes it back in the same key layout. Callers
' read the grid by position through NumRows, NumColumns and GetField. The layout editor changes it
' through AddField, MoveField and RemoveField, which shift neighbouring column keys so the other
' fields keep their order; MoveField then has FixIndexes drop trailing empty rows.
Option Strict Off
Option Explicit On

Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports DrasaDex
Imports OTUtility2016

''' <summary>
''' The three GUIDs are the COM class, interface and event identities. The Public members (Clear,
''' Load, Save, NumRows, NumColumns, GetField, FieldExists, Enabled) are what COM clients see, while
''' the Friend layout-editing members stay inside the assembly.
''' </summary>
<ComClass("29A2EF4D-6950-4E19-B358-91735C5E6BEC", "825D33C9-D58C-42B3-B643-65CD147ACFEE", "6797F256-9133-40A4-97BB-30B85FBBB688")> _
Public Class CFLDynamic

    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    Friend Const INI_SECT_DYNAMICFL As String = "DynamicFL"
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~

    '(SECTIDX, FIELDOBJ)
    Private mcolRows As New SortedList(Of Integer, SortedList(Of Integer, CFLField))
    ''' <summary>
    ''' Persisted under the "Enabled" key; Load forces it to False when the section is missing, and
    ''' Clear leaves it untouched.
    ''' </summary>
    Private mbEnabled As Boolean

    ''' <summary>
    ''' Swaps in a new empty list rather than emptying the old one, so a list obtained earlier
    ''' through Rows keeps its old contents and no longer affects this object.
    ''' </summary>
    Public Sub Clear()
        Dim sNativeErr As String = String.Empty
        Try
            mcolRows = New SortedList(Of Integer, SortedList(Of Integer, CFLField))
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeErr)
            ' The When filter runs before the stack unwinds, letting FilterNativeException fill
            ' sNativeErr with native details; once the filter accepts the exception it is logged
            ' and the routine returns, so functions then yield their default value (0, False or
            ' Nothing).
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErr, False)
        End Try
    End Sub
    Public Sub Load(ByVal bEasy As Boolean)
        Dim sNativeErr As String = String.Empty
        Try
            Dim nRowIdx As Integer
            Dim nColID As Integer
            Dim nNumRows As Integer
            Dim nNumCols As Integer
            Dim nRowID As Integer
            Dim nKey As Integer
            Dim oRow As SortedList(Of Integer, CFLField)
            Dim oField As CFLField
            Dim ni As CIni

            ' Starts from an empty grid so rows from an earlier Load or edit never mix with the
            ' stored ones.
            mcolRows = New SortedList(Of Integer, SortedList(Of Integer, CFLField))

            ' In global scope a CIni is opened on the configuration database and disposed at the
            ' end; otherwise the shared profile INI is borrowed and must stay open for its other
            ' users.
            If goProfile.GlobalScope Then
                ni = New CIni(goGlobals.gdbConfig.Name, "Ini")
            Else
                ni = goProfileIni
            End If

            If ni.IsExistSection(INI_SECT_DYNAMICFL & TIIf(bEasy, "Easy", "")) Then

                ' Option Strict Off lets the values returned by LoadData be converted implicitly
                ' to Boolean and Integer here.
                mbEnabled = ni.LoadData(INI_SECT_DYNAMICFL & TIIf(bEasy, "Easy", ""), "Enabled", False)

                nNumRows = ni.LoadData(INI_SECT_DYNAMICFL & TIIf(bEasy, "Easy", ""), "NumRows", 0)
                ' Row keys are stored by position (KeyRow_0, KeyRow_1, ...), but the column count
                ' and column keys are stored under the row key itself. For example, a stored row
                ' key of 4 reads NumCols_4 and KeyCol_4_0, KeyCol_4_1, and so on.
                For nRowIdx = 0 To nNumRows - 1
                    oRow = New SortedList(Of Integer, CFLField)
                    nRowID = ni.LoadData(INI_SECT_DYNAMICFL & TIIf(bEasy, "Easy", ""), "KeyRow_" & CStr(nRowIdx), 0)
                    ' Adding a row key that is already in mcolRows throws, so each KeyRow_ entry
                    ' is expected to hold a distinct value.
                    Call mcolRows.Add(nRowID, oRow)

                    nNumCols = ni.LoadData(INI_SECT_DYNAMICFL & TIIf(bEasy, "Easy", ""), "NumCols_" & CStr(nRowID), 0)
                    For nColID = 0 To nNumCols - 1
                        nKey = ni.LoadData(INI_SECT_DYNAMICFL & TIIf(bEasy, "Easy", ""), "KeyCol_" & CStr(nRowID) & "_" & CStr(nColID), 0)
                        oField = New CFLField
                        ' Each CFLField reads its own settings from the same INI, addressed by row
                        ' key and column key.
                        Call oField.Load(ni, nRowID, nKey, bEasy)
                        ' A field that loads with an empty name is skipped, which can leave a gap
                        ' in that row's column keys; the empty row itself is still kept.
                        If oField.Field.Length > 0 Then
                            Call oRow.Add(nKey, oField)
                        End If
                    Next nColID
                Next nRowIdx
            Else
                ' A missing section means no saved layout, so the six default rows are built and
                ' the dynamic layout starts disabled.
                Call ResetToDefaultConfig()
                mbEnabled = False
            End If

            ' Only the CIni created above in global scope is disposed; the profile INI is left
            ' open.
            If goProfile.GlobalScope Then
                Call ni.Dispose()
            End If
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeErr)
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErr, False)
        End Try
    End Sub
    Public Sub Save(ByVal bEasy As Boolean)
        Dim sNativeErr As String = String.Empty
        Try
            Dim nRowIdx As Integer
            Dim nColID As Integer
            Dim nRowID As Integer
            Dim nKey As Integer
            Dim oRow As SortedList(Of Integer, CFLField)
            Dim ni As CIni

            If goProfile.GlobalScope Then
                ni = New CIni(goGlobals.gdbConfig.Name, "Ini")
            Else
                ni = goProfileIni
            End If

            Call ni.SaveData(INI_SECT_DYNAMICFL & TIIf(bEasy, "Easy", ""), "Enabled", mbEnabled)

            ' Load reads only up to the saved NumRows and NumCols_ counts, so entries left over
            ' from an earlier, larger save are not read back.
            Call ni.SaveData(INI_SECT_DYNAMICFL & TIIf(bEasy, "Easy", ""), "NumRows", mcolRows.Count)
            For nRowIdx = 0 To mcolRows.Count - 1
                ' Rows are written in ascending key order; KeyRow_ is numbered by position while
                ' NumCols_ and KeyCol_ use the row key, matching what Load expects.
                nRowID = mcolRows.Keys(nRowIdx)
                oRow = mcolRows.Item(nRowID)
                Call ni.SaveData(INI_SECT_DYNAMICFL & TIIf(bEasy, "Easy", ""), "KeyRow_" & CStr(nRowIdx), nRowID)
                Call ni.SaveData(INI_SECT_DYNAMICFL & TIIf(bEasy, "Easy", ""), "NumCols_" & CStr(nRowID), oRow.Count)
                For nColID = 0 To oRow.Count - 1
                    nKey = oRow.Keys(nColID)
                    Call ni.SaveData(INI_SECT_DYNAMICFL & TIIf(bEasy, "Easy", ""), "KeyCol_" & CStr(nRowID) & "_" & CStr(nColID), nKey)
                    ' Each field writes its own settings, addressed by the same row key and column
                    ' key that Load will pass back.
                    Call oRow.Item(nKey).Save(ni, nRowID, nKey, bEasy)
                Next nColID
            Next nRowIdx

            If goProfile.GlobalScope Then
                Call ni.Dispose()
            End If
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeErr)
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErr, False)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the built-in layout with row keys 0 to 5, each row's column keys starting at 0. Row
    ''' 0 holds four fields, rows 1 to 3 one field each, and rows 4 and 5 three each. The first row
    ''' relies on nRowID and nKey starting at the Integer default of 0.
    ''' </summary>
    Friend Sub ResetToDefaultConfig()

        Dim oRow As SortedList(Of Integer, CFLField)
        Dim oField As CFLField
        Dim nKey As Integer
        Dim nRowID As Integer

        mcolRows.Clear()

        'ROW 1
        oRow = New SortedList(Of Integer, CFLField)
        Call mcolRows.Add(nRowID, oRow)
        nRowID = nRowID + 1

        oField = New CFLField
        ' And &HFFFFFF keeps only the red, green and blue bytes of the ARGB value and drops the
        ' alpha byte.
        Call oField.Initialize("", "Symbol", "Symbol", CFLField.enuFieldMode.enuAll, "D", True, 20.0F, True, False, True, Color.DarkBlue.ToArgb() And &HFFFFFF)
        Call oRow.Add(nKey, oField)
        nKey = nKey + 1

        oField = New CFLField
        Call oField.Initialize("", "Sig", "Sig", CFLField.enuFieldMode.enuAll, "P", False, 8.0F, False, False, False, 0)
        Call oRow.Add(nKey, oField)
        nKey = nKey + 1

        oField = New CFLField
        Call oField.Initialize("", "Adv", "Adv", CFLField.enuFieldMode.enuAll, "P", False, 8.0F, False, False, False, 0)
        Call oRow.Add(nKey, oField)
        nKey = nKey + 1

        oField = New CFLField
        Call oField.Initialize("", "Setup", "Setup", CFLField.enuFieldMode.enuAll, "Z", False, 8.0F, False, False, False, 0)
        Call oRow.Add(nKey, oField)
        nKey = nKey + 1

        'ROW 2
        oRow = New SortedList(Of Integer, CFLField)
        Call mcolRows.Add(nRowID, oRow)
        nRowID = nRowID + 1
        ' The column key restarts at 0 for every new row.
        nKey = 0

        oField = New CFLField
        Call oField.Initialize("", "Name", "Name", CFLField.enuFieldMode.enuAll, "D", True, 8.0F, True, False, False, 0)
        Call oRow.Add(nKey, oField)
        nKey = nKey + 1

        'ROW 3
        oRow = New SortedList(Of Integer, CFLField)
        Call mcolRows.Add(nRowID, oRow)
        nRowID = nRowID + 1
        nKey = 0

        oField = New CFLField
        Call oField.Initialize("", "IndSector", "IndSector", CFLField.enuFieldMode.enuAll, "O", True, 8.0F, True, False, False, 0)
        Call oRow.Add(nKey, oField)
        nKey = nKey + 1

        'ROW 4
        oRow = New SortedList(Of Integer, CFLField)
        Call mcolRows.Add(nRowID, oRow)
        nRowID = nRowID + 1
        nKey = 0

        oField = New CFLField
        Call oField.Initialize("", "IndGroup", "IndGroup", CFLField.enuFieldMode.enuAll, "O", False, 8.0F, False, False, False, 0)
        Call oRow.Add(nKey, oField)
        nKey = nKey + 1

        'ROW 5
        oRow = New SortedList(Of Integer, CFLField)
        Call mcolRows.Add(nRowID, oRow)
        nRowID = nRowID + 1
        nKey = 0

        oField = New CFLField
        Call oField.Initialize("O:", "Open", "Open", CFLField.enuFieldMode.enuAll, "D", False, 8.0F, False, False, False, 0)
        Call oRow.Add(nKey, oField)
        nKey = nKey + 1

        oField = New CFLField
        Call oField.Initialize("C:", "Close", "Close", CFLField.enuFieldMode.enuAll, "D", False, 8.0F, False, False, False, 0)
        Call oRow.Add(nKey, oField)
        nKey = nKey + 1

        oField = New CFLField
        Call oField.Initialize("V:", "Volume", "Volume", CFLField.enuFieldMode.enuAll, "D", False, 8.0F, False, False, False, 0)
        Call oRow.Add(nKey, oField)
        nKey = nKey + 1

        'ROW 6
        oRow = New SortedList(Of Integer, CFLField)
        Call mcolRows.Add(nRowID, oRow)
        nRowID = nRowID + 1
        nKey = 0

        oField = New CFLField
        Call oField.Initialize("BTHR:", "BTHR", "BTHR", CFLField.enuFieldMode.enuAll, "P", False, 8.0F, False, False, False, 0)
        Call oRow.Add(nKey, oField)
        nKey = nKey + 1

        oField = New CFLField
        Call oField.Initialize("BTAPR:", "BTAPR", "BTAPR", CFLField.enuFieldMode.enuAll, "P", False, 8.0F, False, False, False, 0)
        Call oRow.Add(nKey, oField)
        nKey = nKey + 1

        oField = New CFLField
        Call oField.Initialize("BTPR:", "BTProfPct", "BTProf%", CFLField.enuFieldMode.enuAll, "P", False, 8.0F, False, False, False, 0)
        Call oRow.Add(nKey, oField)
        nKey = nKey + 1

    End Sub
    ''' <summary>
    ''' nRowID is a position in the sorted row list, not a row key. The result is the tallest
    ''' sample-text height among the row's fields, never less than 16, so an empty row still gets
    ''' 16.
    ''' </summary>
    Friend Function DetermineRowHeight(ByVal oPnl As Panel, ByVal nRowID As Integer) As Integer

        Dim nCellHeight As Integer
        Dim oField As CFLField
        Dim oFont As Font
        Dim oGraph As Graphics
        Dim oRow As SortedList(Of Integer, CFLField)
        Dim nColIdx As Integer

        DetermineRowHeight = 16

        oGraph = oPnl.CreateGraphics()
        oRow = mcolRows.Item(mcolRows.Keys(nRowID))

        For nColIdx = 0 To oRow.Count - 1
            oField = oRow.Item(oRow.Keys(nColIdx))
            If oField.CustomFont Then
                ' A field with a custom font is measured with the panel's font family at the
                ' field's size, with bold and italic combined as FontStyle flags.
                oFont = New Font(oPnl.Font.Name, oField.FontSize, CType(CInt(IIf(oField.FontBold, FontStyle.Bold, 0)) Or CInt(IIf(oField.FontItalic, FontStyle.Italic, 0)), FontStyle))
                ' The Single height is converted implicitly to Integer and rounded. For example,
                ' heights of 13.6 and 22.4 give 14 and 22, so the row height becomes 22.
                nCellHeight = oGraph.MeasureString("zZqQ", oFont).Height
                oFont.Dispose()
            Else
                nCellHeight = oGraph.MeasureString("zZqQ", oPnl.Font).Height
            End If
            If nCellHeight > DetermineRowHeight Then
                DetermineRowHeight = nCellHeight
            End If
        Next nColIdx

        oGraph.Dispose()

    End Function
    Public Function NumRows() As Integer
        Dim sNativeErr As String = String.Empty
        Try
            NumRows = mcolRows.Count
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeErr)
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErr, False)
        End Try
    End Function
    ''' <summary>
    ''' nRowID is a position; a position at or past the row count returns 0 instead of throwing, but
    ''' a negative one fails at Keys.
    ''' </summary>
    Public Function NumColumns(ByVal nRowID As Integer) As Integer
        Dim sNativeErr As String = String.Empty
        Try
            If nRowID < mcolRows.Count Then
                NumColumns = mcolRows.Item(mcolRows.Keys(nRowID)).Count
            Else
                NumColumns = 0
            End If
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeErr)
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErr, False)
        End Try
    End Function
    ''' <summary>
    ''' Both arguments are positions in key order, not keys, so a row with column keys 0, 2 and 5
    ''' answers column position 1 with the field under key 2.
    ''' </summary>
    Public Function GetField(ByVal nRowID As Integer, ByVal nColID As Integer) As CFLField
        Dim sNativeErr As String = String.Empty
        Try
            Dim oRow As SortedList(Of Integer, CFLField)

            oRow = mcolRows.Item(mcolRows.Keys(nRowID))
            GetField = oRow.Item(oRow.Keys(nColID))
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeErr)
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErr, False)
        End Try
    End Function
    Public Function FieldExists(ByVal sField As String) As Boolean
        Dim sNativeErr As String = String.Empty
        Try
            Dim nRowIdx As Integer
            Dim nColIdx As Integer

            For nRowIdx = 0 To NumRows() - 1
                For nColIdx = 0 To NumColumns(nRowIdx) - 1
                    ' Text comparison makes the match case-insensitive, and the first match ends
                    ' the search.
                    If StrComp(GetField(nRowIdx, nColIdx).Field, sField, vbTextCompare) = 0 Then
                        FieldExists = True
                        Exit Function
                    End If
                Next nColIdx
            Next nRowIdx

            FieldExists = False
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeErr)
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErr, False)
        End Try
    End Function
    Public Property Enabled() As Boolean
        Get
            Dim sNativeErr As String = String.Empty
            Try
                Enabled = mbEnabled
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeErr)
                Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErr, False)
            End Try
        End Get
        Set(ByVal bData As Boolean)
            mbEnabled = bData
        End Set
    End Property

#Region "Methods - Friend"

    ''' <summary>
    ''' Returns the live list, so changes made through it change this object directly.
    ''' </summary>
    Friend ReadOnly Property Rows() As SortedList(Of Integer, SortedList(Of Integer, CFLField))
        Get
            Rows = mcolRows
        End Get
    End Property
    ''' <summary>
    ''' Puts the field in a new row after the last row key, capped at key 10. For example, with row
    ''' keys 0 to 5 it creates row 6 with the field at column key 0; once the last key is 10, more
    ''' fields are appended to row 10.
    ''' </summary>
    Friend Sub AddField(ByVal oField As CFLField)

        Dim nNextRow As Integer
        Dim oNewRow As SortedList(Of Integer, CFLField)

        oNewRow = New SortedList(Of Integer, CFLField)

        'Dont' let it go more than 10 rows (arbitrary because it seems a practical measure)
        If mcolRows.Count > 0 Then
            nNextRow = mcolRows.Keys(mcolRows.Count - 1) + 1
            If nNextRow > 10 Then
                nNextRow = 10
            End If
        Else
            nNextRow = 0
        End If

        If Not mcolRows.ContainsKey(nNextRow) Then
            Call mcolRows.Add(nNextRow, New SortedList(Of Integer, CFLField))
        End If

        'Add field to last key/new row
        oNewRow = mcolRows.Item(nNextRow)
        ' Count is the next free column key only while the row's keys run from 0 without gaps.
        Call oNewRow.Add(oNewRow.Count, oField)

    End Sub
    Friend Sub MoveField(ByVal oPnl As Panel, ByVal oField As CFLField, ByVal fX As Single, ByVal fY As Single, ByVal nRowHeight As Integer)

        Dim nRowIdx As Integer
        Dim nColIdx As Integer
        Dim nNextRow As Integer
        Dim oRow As SortedList(Of Integer, CFLField)
        Dim fPosY As Single
        Dim fPosX As Single

        ' fX and fY are shifted by half the field width and half the row height, so the field's
        ' centre point decides where it lands.
        fX = fX + (oField.Width / 2.0F)
        fY = fY + (nRowHeight / 2.0F)

        Try

            For nRowIdx = 0 To mcolRows.Count - 1
                oRow = mcolRows.Item(mcolRows.Keys(nRowIdx))
                ' Rows are stacked from the top with 2 pixels between them. For example, heights
                ' 16 and 20 give bottom edges 18 and 40, so a centre Y of 25 selects the second
                ' row.
                fPosY = fPosY + (DetermineRowHeight(oPnl, nRowIdx) + 2)
                If (fY < fPosY) Then
                    fPosX = 0
                    For nColIdx = 0 To oRow.Count - 1
                        ' Columns are laid out left to right with 5 pixels after each field. For
                        ' example, widths 50 and 30 give right edges 55 and 90, so a centre X of
                        ' 60 inserts at position 1.
                        fPosX = fPosX + (oRow.Item(oRow.Keys(nColIdx)).Width + 5)
                        If (fX < fPosX) Then
                            'Add field to this row at nColIdx
                            Call MoveFieldTo(oField, oRow, nColIdx)
                            Exit Sub
                        End If
                    Next nColIdx
                    'Add field to this row at the end
                    Call MoveFieldTo(oField, oRow, oRow.Count)
                    Exit Sub
                End If
            Next nRowIdx

            'Add field to new rwo at the end
            oRow = New SortedList(Of Integer, CFLField)
            If mcolRows.Count > 0 Then
                nNextRow = mcolRows.Keys(mcolRows.Count - 1) + 1
            Else
                nNextRow = 0
            End If
            Call mcolRows.Add(nNextRow, oRow)
            Call MoveFieldTo(oField, oRow, oRow.Count)

        Finally

            ' Runs even if the move fails part-way, trimming trailing rows that were left empty,
            ' such as the row the moved field was the only member of.
            Call FixIndexes()

        End Try

    End Sub
    ''' <summary>
    ''' Takes the field out of its old place, then opens a gap at position nColInsert by raising
    ''' each later column key by one. For example, keys 0, 1, 2 with an insert at position 1 become
    ''' 0, 2, 3, and the field takes key 1.
    ''' </summary>
    Private Sub MoveFieldTo(ByVal oField As CFLField, ByVal oRowInsertTo As SortedList(Of Integer, CFLField), ByVal nColInsert As Integer)

        Dim nTargetColKey As Integer
        Dim nSourceColKey As Integer
        Dim nColCntr As Integer

        'Remove field from its current location
        Call RemoveField(oField)

        If nColInsert < oRowInsertTo.Count Then
            nTargetColKey = oRowInsertTo.Keys(nColInsert)
        ElseIf oRowInsertTo.Count > 0 Then
            ' Appending uses the last key plus one, and an empty row starts at key 0.
            nTargetColKey = oRowInsertTo.Keys(oRowInsertTo.Count - 1) + 1
        Else
            nTargetColKey = 0
        End If

        ' Keys are raised from the highest down, so each key plus one is already free or has just
        ' been vacated when Add runs.
        For nColCntr = oRowInsertTo.Count - 1 To nColInsert Step -1
            nSourceColKey = oRowInsertTo.Keys(nColCntr)
            Call oRowInsertTo.Add(nSourceColKey + 1, oRowInsertTo.Item(nSourceColKey))
            Call oRowInsertTo.Remove(nSourceColKey)
        Next nColCntr
        Call oRowInsertTo.Add(nTargetColKey, oField)

    End Sub
    ''' <summary>
    ''' Finds the field by reference, not by name, removes only its first occurrence, and leaves an
    ''' emptied row in place.
    ''' </summary>
    Friend Sub RemoveField(ByVal oField As CFLField)
        Dim nRowCntr As Integer
        Dim nColCntr As Integer
        Dim nColKey As Integer
        Dim nSourceKey As Integer
        Dim nTargetKey As Integer
        Dim oRow As SortedList(Of Integer, CFLField)

        'Find and remove it
        For nRowCntr = 0 To mcolRows.Count - 1
            oRow = mcolRows.Item(mcolRows.Keys(nRowCntr))
            For nColCntr = 0 To oRow.Count - 1
                If oRow.Item(oRow.Keys(nColCntr)) Is oField Then
                    nSourceKey = oRow.Keys(nColCntr)
                    Call oRow.Remove(nSourceKey)
                    ' Each later field takes the key of the one before it. For example, keys 0, 2,
                    ' 5 with 0 removed become 0, 2. Adding the lower key before removing the
                    ' higher one keeps each entry at the same position, so the loop index stays
                    ' valid.
                    For nColKey = nColCntr To oRow.Count - 1
                        nTargetKey = nSourceKey
                        nSourceKey = oRow.Keys(nColKey)
                        Call oRow.Add(nTargetKey, oRow.Item(nSourceKey))
                        Call oRow.Remove(nSourceKey)
                    Next nColKey
                    Exit Sub
                End If
            Next nColCntr
        Next nRowCntr
    End Sub
    ''' <summary>
    ''' Removes empty rows from the end only and stops at the first non-empty row. For example, rows
    ''' 0 to 3 with rows 1 and 3 empty lose row 3 but keep row 1.
    ''' </summary>
    Friend Sub FixIndexes()
        Dim nRowIdx As Integer
        Dim oRow As SortedList(Of Integer, CFLField)

        For nRowIdx = mcolRows.Count - 1 To 0 Step -1
            oRow = mcolRows.Item(mcolRows.Keys(nRowIdx))
            If oRow.Count = 0 Then
                Call mcolRows.Remove(mcolRows.Keys(nRowIdx))
            Else
                Exit For
            End If
        Next nRowIdx
    End Sub
    Friend Sub Dump()
        Dim nRowIdx As Integer
        Dim oRow As SortedList(Of Integer, CFLField)
        Dim nColIdx As Integer
        Dim nRowID As Integer
        Dim nKey As Integer

        ' Walks rows and their fields in ascending key order, the same order Save writes them in.
        For nRowIdx = 0 To mcolRows.Count - 1
            nRowID = mcolRows.Keys(nRowIdx)
            oRow = mcolRows.Item(nRowID)
            For nColIdx = 0 To oRow.Count - 1
                nKey = oRow.Keys(nColIdx)
            Next nColIdx
        Next nRowIdx

    End Sub

#End Region

End Class
