' Lets the user keep a list of time-based periods, each with a bar count. Initialize must run
' first. It stores the incoming periods and the end-of-day flag, then adds the time-based periods
' from the profile's PeriodSettings table to a known-period list. It also builds a local table
' from the passed periods and binds the grid to a sorted view of that table. cmdAdd_Click gives
' the known-period list to the add popup and appends the period it returns to both the table and
' the list. cmdDelete_Click and cmdOK_Click keep at least one row. GetValues then rebuilds Cperiod
' objects from the view, in sorted order.
Option Strict Off
Option Explicit On

Imports DrasaDex
Imports OTUtility2016
Imports OTVotingEngine2016

Friend Class frmTimeframes
    '===============================================================================
    '   Module: frmTimeframes
    '===============================================================================
	
    Private maoAllPeriods() As OTUtility2016.Cperiod
    ''' <summary>
    ''' End-of-day flag from Initialize, passed unchanged to the add popup both when it is set up
    ''' and when the period is read back.
    ''' </summary>
    Private mbEODData As Boolean
    ''' <summary>
    ''' Local table behind the grid; its column order is the positional order every Rows.Add in this
    ''' class depends on.
    ''' </summary>
    Private mdtTimeframes As DataTable
    ''' <summary>
    ''' Sorted view over mdtTimeframes; the grid binds to it and GetValues reads from it, so the
    ''' returned order follows the sort, not insertion.
    ''' </summary>
    Private mdvTimeframes As DataView
    ''' <summary>
    ''' Wrapper built in Initialize around the grid, declared WithEvents so its events can be
    ''' handled in this form.
    ''' </summary>
    Private WithEvents moGridTimeframes As CGrid
	
    '===============================================================================
    '   Controls Event Methods
    '===============================================================================

    Protected Overrides Sub InitializeNSComponents()

    End Sub
	
	''' <summary>
	''' Sets DialogResult to OK only while the grid holds at least one row; the caller then reads
	''' the rows back through GetValues.
	''' </summary>
	Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		' Starts empty, is passed to the exception filter, and is then appended to the logged
		' stack trace.
		Dim sProcName As String = String.Empty
		
		Try
			
			'===================================================================
			'Make sure we have at least one timeframe selected or its an error
			'===================================================================
			If tdbTimeframes.RowCount <= 0 Then
                MsgBox(DrasaDex.modLocalize.TL("You must specify at least one timeframe.", New Object() {}), Microsoft.VisualBasic.MsgBoxStyle.Exclamation, DrasaDex.modLocalize.TL("Failure", New Object() {}))
				Exit Sub
			End If
			
			'===================================================================
			'OK BABY WE'RE DONE
			'===================================================================
			Me.DialogResult = System.Windows.Forms.DialogResult.OK
			
		Catch ex As System.Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sProcName)
            ' Only exceptions the When filter accepts reach this handler; any others propagate out
            ' of the event.
            DrasaDex.modOTError.LogError(ex, Microsoft.VisualBasic.Err.Number, Microsoft.VisualBasic.Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sProcName, True)
		End Try
		
	End Sub
	
	''' <summary>
	''' On a successful GetPeriod, appends one grid row and adds the same period to maoAllPeriods,
	''' so later popups receive it as well.
	''' </summary>
	Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click
		Dim sProcName As String = String.Empty
        Dim frmAdd As OTUtility2016.frmDataPeriodsAdd
        Dim oPeriod As OTUtility2016.Cperiod
		Dim bSuccess As Boolean
        ' The bar count from GetPeriod fills the Maximum Bars column; Initialize fills that column
        ' from MinRecs instead.
        Dim iBarCount As Integer
		
		Try
			
			'===================================================================
			'Launch the add timeframes popup and get the time frame
			'===================================================================
            frmAdd = New OTUtility2016.frmDataPeriodsAdd
            ' The popup receives the end-of-day flag and the current known-period list, including
            ' periods added earlier in this session.
            frmAdd.Initialize(mbEODData, True, maoAllPeriods)
            ' A fresh Cperiod is handed to GetPeriod to fill; that one object is then both copied
            ' into the row and stored in the list.
            oPeriod = New OTUtility2016.Cperiod
            If frmAdd.GetPeriod(oPeriod, mbEODData, iBarCount, bSuccess) = True Then
                With oPeriod
                    ' Values go in column order: Timeframe, Maximum Bars, Periodicity,
                    ' Compression, BasePeriodicity, BaseCompression, Parameters.
                    mdtTimeframes.Rows.Add(New Object() {.Description, _
                                          iBarCount, _
                                          .Periodicity, _
                                          .Compression, _
                                          .BasePeriodicity, _
                                          .BaseCompression, _
                                          .Parameters})
                End With
                
                'Add the new timeframe to the list so that it won't be offered again
                If maoAllPeriods Is Nothing Then
                    ' An empty list becomes a one-element array whose only slot is filled below.
                    ReDim Preserve maoAllPeriods(0)
                Else
                    ' Redimensioning to upper bound Length grows the array by one, e.g. 3 elements
                    ' (0..2) become 4 (0..3), and Preserve keeps the existing entries.
                    ReDim Preserve maoAllPeriods(maoAllPeriods.Length)
                End If

                maoAllPeriods(maoAllPeriods.Length - 1) = oPeriod
            End If
			
			' Reached both when a period was added and when GetPeriod returned False.
			frmAdd.Dispose()

		Catch ex As System.Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sProcName)
            DrasaDex.modOTError.LogError(ex, Microsoft.VisualBasic.Err.Number, Microsoft.VisualBasic.Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sProcName, True)
		End Try
		
	End Sub
	
	''' <summary>
	''' Requires exactly one selected row and refuses to empty the grid; the deleted period stays in
	''' maoAllPeriods.
	''' </summary>
	Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
		Dim sProcName As String = String.Empty
		
		Try
			
			'===================================================================
			'Make sure a time frame is selected
			'===================================================================
			If tdbTimeframes.SelectedRows.Count <> 1 Then
                MsgBox(DrasaDex.modLocalize.TL("Select a timeframe to delete.", New Object() {}), Microsoft.VisualBasic.MsgBoxStyle.Exclamation, DrasaDex.modLocalize.TL("Select Timeframe", New Object() {}))
				Exit Sub
			End If
			
			'===================================================================
			'Make sure there's at least one time frame left
			'===================================================================
			If tdbTimeframes.RowCount <= 1 Then
                MsgBox(DrasaDex.modLocalize.TL("You must specify at least one timeframe.", New Object() {}), Microsoft.VisualBasic.MsgBoxStyle.Exclamation, DrasaDex.modLocalize.TL("Failure", New Object() {}))
				Exit Sub
			End If
			
			'Delete the selected row
			tdbTimeframes.Delete(tdbTimeframes.SelectedRows(0))
			
		Catch ex As System.Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sProcName)
            DrasaDex.modOTError.LogError(ex, Microsoft.VisualBasic.Err.Number, Microsoft.VisualBasic.Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sProcName, True)
		End Try
		
	End Sub
	
    ''' <summary>
    ''' Loads the known-period list, builds and binds the grid table, and creates the view that the
    ''' buttons and GetValues rely on.
    ''' </summary>
    Friend Sub Initialize(ByVal aoPeriods() As OTUtility2016.Cperiod, ByVal bEODData As Boolean)


        'Set member vars
        mbEODData = bEODData
        ' The field shares the caller's array until the first ReDim Preserve, which allocates a
        ' new array, so the caller's array is never resized.
        maoAllPeriods = aoPeriods

        Dim oConn As OTUtility2016.CADOConnection
        Dim sSQL As String
        Dim oData As DataTable
        Dim i As Integer

        '========================================================================
        'Create list of all periodicities allowed
        '========================================================================
        oConn = New OTUtility2016.CADOConnection(OTUtility2016.CADOConnection.FormatDSNJET(OTUtility2016.modAppUtils.AppPath & "\PROFILES\" & OTUtility2016.modUtilityMain.goProfile.Name & ".otp"))
        ' The database is the .otp file named after the current profile under PROFILES in the
        ' application path, opened through a JET connection string.
        oConn.Open()

        '========================================================================
        'Get all the timeframes from the PeriodSettings table
        '========================================================================
        If oConn.TableExists("PeriodSettings") = True Then


            Dim oPeriod As Cperiod

            sSQL = "SELECT * FROM PeriodSettings"
            oData = oConn.GetDataTable(sSQL, "PeriodSettings")

            ' A Nothing result leaves the known-period list as passed in.
            If Not oData Is Nothing Then
                With oData
                    For i = 0 To .Rows.Count - 1
                        ' Only Periodicity and Compression are read from each row, cast to the
                        ' periodicity enum and to Short.
                        oPeriod = New OTUtility2016.Cperiod(CType(.Rows(i).Item("Periodicity"), DrasaDex.enuPeriodicity), CType(.Rows(i).Item("Compression"), Short))

                        'We only want time based periodicities
                        If OTUtility2016.Cperiod.IsTimeBased(oPeriod.Periodicity) Then
                            'Add this timeframe to the list
                            If Not maoAllPeriods Is Nothing Then
                                ' Same grow-by-one step as in cmdAdd_Click.
                                ReDim Preserve maoAllPeriods(maoAllPeriods.Length)
                            Else
                                ReDim Preserve maoAllPeriods(0)
                            End If

                            maoAllPeriods(maoAllPeriods.Length - 1) = oPeriod

                        End If

                    Next i
                    .Dispose()
                End With
            End If

        End If
        'Close the database
        oConn.Close()
        oConn.Dispose()
        oConn = Nothing

        
        Call OTUtility2016.CGrid.InitGrid(tdbTimeframes)

        ' The grid is prepared and wrapped before any data is bound to it below.
        moGridTimeframes = New OTUtility2016.CGrid(tdbTimeframes, OTUtility2016.CGrid.enuMultiSelect.MultiJournal, False)

        tdbTimeframes.AllowRowSelect = True
        tdbTimeframes.Refresh()

        '========================================================================
        'Set the schema for the local timeframes table that will eventually be 
        'used to populate the grid. Also create the corresponding Data View.
        '========================================================================
        mdtTimeframes = New System.Data.DataTable
        ' Column order must match the object arrays added in this method and in cmdAdd_Click.
        With mdtTimeframes
            .Columns.Add("Timeframe", Type.GetType("System.String"))
            .Columns.Add("Maximum Bars", Type.GetType("System.Int32"))
            .Columns.Add("Periodicity", Type.GetType("System.Int32"))
            .Columns.Add("Compression", Type.GetType("System.Int32"))
            .Columns.Add("BasePeriodicity", Type.GetType("System.Int32"))
            .Columns.Add("BaseCompression", Type.GetType("System.Int32"))
            .Columns.Add("Parameters", Type.GetType("System.String"))
        End With

        '========================================================================
        'Populate our timeframes table with existing timeframes if applicable. 
        '========================================================================

        If Not aoPeriods Is Nothing Then

            ' Rows come only from the periods passed in; PeriodSettings entries go only into
            ' maoAllPeriods, which feeds the add popup.
            For i = 0 To aoPeriods.Length - 1
                With aoPeriods(i)
                    mdtTimeframes.Rows.Add(New Object() {.Description, .MinRecs, .Periodicity, .Compression, .BasePeriodicity, .BaseCompression, .Parameters})
                End With
            Next i

        End If

        '========================================================================
        'Create the view that is used to populate the grid.
        '========================================================================
        mdvTimeframes = New DataView(mdtTimeframes)

        'Bind the grid to the view
        tdbTimeframes.SetDataBinding(mdvTimeframes, "", False)

        'Make some columns Invisible
        tdbTimeframes.Splits(0).DisplayColumns.Item("Periodicity").Visible = False
        ' Hidden columns still hold the values that GetValues uses to rebuild each period.
        tdbTimeframes.Splits(0).DisplayColumns.Item("Compression").Visible = False
        tdbTimeframes.Splits(0).DisplayColumns.Item("BasePeriodicity").Visible = False
        tdbTimeframes.Splits(0).DisplayColumns.Item("BaseCompression").Visible = False
        tdbTimeframes.Splits(0).DisplayColumns.Item("Parameters").Visible = False
        tdbTimeframes.Splits(0).DisplayColumns.Item("Timeframe").Width = 180
        tdbTimeframes.Splits(0).DisplayColumns.Item("Timeframe").Locked = True  'Timeframe descriptions are not editable
        ' Sorting by Periodicity then Timeframe fixes the row order in the grid and in GetValues;
        ' a sorted DataView also positions rows added later by this sort.
        mdvTimeframes.Sort = "Periodicity, Timeframe"
        ' Header-click sorting is disabled so the view's sort stays in effect.
        tdbTimeframes.AllowSort = False


    End Sub
    ''' <summary>
    ''' Replaces the caller's array with one new Cperiod per view row, in view order; it reads
    ''' mdvTimeframes, so it needs Initialize first.
    ''' </summary>
    Friend Sub GetValues(ByRef aoPeriods() As OTUtility2016.Cperiod)


        ' With no rows the upper bound is -1, which gives an empty array.
        Dim i As Integer
        'Size our return array
        ReDim aoPeriods(mdvTimeframes.Count - 1)

        For i = 0 To mdvTimeframes.Count - 1

            'Update our return array with values from the form
            aoPeriods(i) = New OTUtility2016.Cperiod
            ' Only Parameters is screened for null, falling back to an empty string; the other
            ' four values pass as they are and convert implicitly under Option Strict Off.
            aoPeriods(i).Initialize(mdvTimeframes.Item(i).Item("Periodicity"), mdvTimeframes.Item(i).Item("Compression"), mdvTimeframes.Item(i).Item("BasePeriodicity"), mdvTimeframes.Item(i).Item("BaseCompression"), OTUtility2016.modDBUtils.ScreenForNull(mdvTimeframes.Item(i).Item("Parameters"), ""))


            ' Description and MinRecs are set after Initialize, so the grid's Timeframe text and
            ' Maximum Bars value are what the period finally carries.
            aoPeriods(i).Description = mdvTimeframes.Item(i).Item("Timeframe")
            aoPeriods(i).MinRecs = mdvTimeframes.Item(i).Item("Maximum Bars")

        Next i


    End Sub

    ''' <summary>
    ''' Replaces the form title, the OK and Cancel captions and their tooltips with text returned by
    ''' TL.
    ''' </summary>
    Protected Overrides Sub TranslateForm()
        '=================================================================================================
        'LOCALIZE STATIC CONTROLS
        '=================================================================================================
        Me.Text = DrasaDex.modLocalize.TL("Timeframe Search Settings", New Object() {})
        cmdOK.Text = DrasaDex.modLocalize.TL("&OK", New Object() {})
        cmdCancel.Text = DrasaDex.modLocalize.TL("&Cancel", New Object() {})
        'Setup localization for the tooltips
        ToolTip1.SetToolTip(cmdOK, DrasaDex.modLocalize.TL("Accept the changes.", New Object() {}))
        ToolTip1.SetToolTip(cmdCancel, DrasaDex.modLocalize.TL("Cancel the changes.", New Object() {}))
    End Sub
End Class
