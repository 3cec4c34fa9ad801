Option Strict Off
Option Explicit On

Imports DrasaDex

' Keeps where each toolbar stands, per mode and tool size, in the profile's INI table: section
' "Toolbar <name>", items "<mode>.<size>.Visible/Side/Left/Top". Side is the tool pad it is docked
' to (TB_FLOATING when floating); Left/Top are relative to that pad, or absolute when floating.
Friend Class CPersistToolBar
    Implements IDisposable

    ''' <summary>
    ''' The trailing space is part of the section name, which is this prefix followed directly by
    ''' the toolbar's name.
    ''' </summary>
    Private Const INI_SECT_TOOLBAR As String = "Toolbar "
    Private moIni As OTUtility2016.CIni

    Public Sub New(ByVal sIniPath As String)
        moIni = New OTUtility2016.CIni(sIniPath, "INI")
    End Sub

    ''' <summary>
    ''' Item names are built from the numeric enum values, so mode 2 with size 1 and item "Left"
    ''' becomes "2.1.Left". Each mode and size pair therefore keeps its own independent set of
    ''' positions.
    ''' </summary>
    Private Shared Function Key(ByVal nMode As enuMode, ByVal nSize As enuTB_Size, ByVal sItem As String) As String
        Return CInt(nMode) & "." & CInt(nSize) & "." & sItem
    End Function

    ''' <summary>
    ''' Saves under goToolBars' current mode and size rather than a passed pair. DisplayAllToolbars
    ''' only finds these values when it is called with the same mode and size.
    ''' </summary>
    Public Sub RecordPosition(ByVal oToolBar As CToolBar)
        Dim nMode As enuMode = goToolBars.Mode, nSize As enuTB_Size = goToolBars.SIZE
        Dim sSect As String = INI_SECT_TOOLBAR & oToolBar.Name
        moIni.SaveData(sSect, Key(nMode, nSize, "Visible"), oToolBar.Visible)
        If oToolBar.Docked Then
            ' Side is stored as the integer of the pad's Side, so DisplayAllToolbars can use it as
            ' the lookup key into colToolPads.
            moIni.SaveData(sSect, Key(nMode, nSize, "Side"), CInt(oToolBar.ToolPad.Side))
            moIni.SaveData(sSect, Key(nMode, nSize, "Left"), oToolBar.Left)
            moIni.SaveData(sSect, Key(nMode, nSize, "Top"), oToolBar.Top)
        Else
            moIni.SaveData(sSect, Key(nMode, nSize, "Side"), CInt(enuTB_Align.TB_FLOATING))
            moIni.SaveData(sSect, Key(nMode, nSize, "Left"), oToolBar.AbsLeft)
            moIni.SaveData(sSect, Key(nMode, nSize, "Top"), oToolBar.AbsTop)
        End If
    End Sub

    ''' <summary>
    ''' Only Visible is cleared, and only for the current mode and size. Side, Left and Top stay in
    ''' the INI, so a later RecordPosition or manual edit can restore the old place.
    ''' </summary>
    Public Sub Delete(ByVal oToolBar As CToolBar)
        moIni.SaveData(INI_SECT_TOOLBAR & oToolBar.Name, Key(goToolBars.Mode, goToolBars.SIZE, "Visible"), False)
    End Sub

    Public Function ToolBarVisible(ByVal sName As String, ByVal nMode As enuMode, ByVal nSize As enuTB_Size) As Boolean
        ' A missing entry reads as False, so a toolbar that was never recorded is not shown.
        Return moIni.LoadData(INI_SECT_TOOLBAR & sName, Key(nMode, nSize, "Visible"), False)
    End Function

    ' Shows the toolbars recorded visible in the mode, at their places: docked ones on their pads,
    ' the others floating.
    Public Sub DisplayAllToolbars(ByVal colToolBars As SortedList, ByVal colToolPads As SortedList, ByVal nMode As enuMode, ByVal nSize As enuTB_Size)
        Dim oToolBar As CToolBar, oToolPad As CToolPad, sSect As String, nSide As enuTB_Align
        Dim fLeft As Single, fTop As Single
        For Each oToolBar In colToolBars.Values
            If Not ToolBarVisible(oToolBar.Name, nMode, nSize) Then Continue For
            sSect = INI_SECT_TOOLBAR & oToolBar.Name
            ' When Side is missing, the toolbar floats; when Left or Top are missing, they read as
            ' 0.
            nSide = moIni.LoadData(sSect, Key(nMode, nSize, "Side"), CInt(enuTB_Align.TB_FLOATING))
            fLeft = moIni.LoadData(sSect, Key(nMode, nSize, "Left"), 0.0F)
            fTop = moIni.LoadData(sSect, Key(nMode, nSize, "Top"), 0.0F)
            ' The SortedList indexer gives Nothing when no pad is keyed by nSide, and the bar is
            ' then placed floating at the stored absolute position.
            oToolPad = colToolPads(nSide)
            If oToolPad Is Nothing Then
                oToolBar.AbsLeft = fLeft
                oToolBar.AbsTop = fTop
                oToolBar.Orientation = enuTB_Orientation.TB_FLOAT
                oToolBar.Visible = True
            Else
                oToolBar.AbsLeft = oToolPad.Left + fLeft
                oToolBar.AbsTop = oToolPad.Top + fTop
                oToolBar.Orientation = oToolPad.Orientation
                oToolBar.Visible = True
                ' Docking passes False, and every pad is redrawn once in the loop below, after all
                ' bars are placed.
                oToolPad.Dock(oToolBar, False)
            End If
        Next
        For Each oToolPad In colToolPads.Values
            oToolPad.Redraw()
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If moIni IsNot Nothing Then moIni.Dispose()
        moIni = Nothing
    End Sub

End Class
