Option Explicit On

Imports DrasaDex
Imports OTUtility2016

' A plottable's settings in one section of a settings store: its parameters (numbers, and the text of text
' parameters) and its lines (colour, style, width), by index.
Friend Module CPlottableUtil

    Friend Sub SavePlottable(ByVal oPlottable As CPlottableBase, ByVal bSaveParameters As Boolean, ByVal bSaveLineStyles As Boolean, ByVal oIni As CIni, ByVal sSection As String)
        Dim i As Integer
        If bSaveParameters Then
            oIni.SaveData(sSection, "NumParameters", oPlottable.NumParameters)
            For i = 0 To oPlottable.NumParameters - 1
                oIni.SaveData(sSection, "Parameter_" & i, oPlottable.ParameterValue(i))
                If Not String.IsNullOrEmpty(oPlottable.ParameterValueString(i)) Then oIni.SaveData(sSection, "ParameterString_" & i, oPlottable.ParameterValueString(i))
            Next
            oIni.SaveData(sSection, "Enabled", oPlottable.Enabled)
        End If
        If bSaveLineStyles Then
            oIni.SaveData(sSection, "NumLines", oPlottable.NumLines)
            For i = 0 To oPlottable.NumLines - 1
                oIni.SaveData(sSection, "LineColor_" & i, oPlottable.LineColor(i))
                oIni.SaveData(sSection, "LineStyle_" & i, CInt(oPlottable.LineStyle(i)))
                oIni.SaveData(sSection, "LineWidth_" & i, CInt(oPlottable.LineWidth(i)))
            Next
        End If
    End Sub

    ' Values absent from the section keep the plottable's own (its defaults).
    Friend Sub LoadPlottable(ByVal oPlottable As CPlottableBase, ByVal bLoadParameters As Boolean, ByVal bLoadLineStyles As Boolean, ByVal oIni As CIni, ByVal sSection As String)
        Dim i As Integer
        If bLoadParameters Then
            For i = 0 To Math.Min(oPlottable.NumParameters, CInt(oIni.LoadData(sSection, "NumParameters", 0))) - 1
                oPlottable.ParameterValue(i) = CSng(oIni.LoadData(sSection, "Parameter_" & i, oPlottable.ParameterValue(i)))
                oPlottable.ParameterValueString(i) = CStr(oIni.LoadData(sSection, "ParameterString_" & i, CObj(oPlottable.ParameterValueString(i))))
            Next
            oPlottable.Enabled = CBool(oIni.LoadData(sSection, "Enabled", oPlottable.Enabled))
        End If
        If bLoadLineStyles Then
            For i = 0 To Math.Min(oPlottable.NumLines, CInt(oIni.LoadData(sSection, "NumLines", 0))) - 1
                oPlottable.LineColor(i) = CInt(oIni.LoadData(sSection, "LineColor_" & i, oPlottable.LineColor(i)))
                oPlottable.LineStyle(i) = CType(CInt(oIni.LoadData(sSection, "LineStyle_" & i, CInt(oPlottable.LineStyle(i)))), enuLineStyle)
                oPlottable.LineWidth(i) = CShort(oIni.LoadData(sSection, "LineWidth_" & i, CInt(oPlottable.LineWidth(i))))
            Next
        End If
    End Sub

    ' The ProgID of the indicator (or system) named sName in the libraries loaded; bIsVbProject tells whether it is one
    ' of theirs (a compiled class), "" and False when none of that name is loaded.
    Friend Function GetProgIDFromName(ByVal sName As String, ByVal nType As enuPlotType, ByRef bIsVbProject As Boolean) As String
        Dim colNames As SortedList = If(nType = enuPlotType.enuPlotTypeSystem, OTVotingEngine2016.modSDK.gcolAllSystems, OTVotingEngine2016.modSDK.gcolAllIndicators)
        bIsVbProject = colNames.ContainsKey(sName)
        Return If(bIsVbProject, CStr(colNames(sName)), "")
    End Function

End Module
