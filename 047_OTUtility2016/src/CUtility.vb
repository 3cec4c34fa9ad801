Option Explicit On

' General helpers of the utility library (CGlobals.Utility and the Shared members callers use).
<ComClass(CUtilityClassId, CUtilityInterfaceId)>
Public Class CUtility

    ' The complementary RGB colour: &H000000 gives &HFFFFFF.
    ' A strategy name as stored with results (a folder, the .ots extension) made plain.
    Public Shared Sub CleanStrategyNameEx(ByRef sStrategy As String)
        If sStrategy Is Nothing Then Exit Sub
        sStrategy = Trim(Mid(sStrategy, InStrRev(sStrategy, "\") + 1))
        If LCase(sStrategy).EndsWith(".ots") Then sStrategy = Left(sStrategy, Len(sStrategy) - 4)
    End Sub

    Public Shared Function ReverseColor(ByVal nColor As Integer) As Integer
        Return (Not nColor) And &HFFFFFF
    End Function

    ' Sets the system clock (needs the right to do so; throws when refused).
    Public Shared Sub SetDate(ByVal dDate As Date)
        Dim p As Process = Process.Start(New ProcessStartInfo("date", "-s """ & Format(dDate, "yyyy-MM-dd HH:mm:ss") & """") With {.UseShellExecute = False, .RedirectStandardError = True})
        p.WaitForExit()
        If p.ExitCode <> 0 Then Throw New InvalidOperationException(p.StandardError.ReadToEnd())
    End Sub

    ' The id of the first running process of that name, 0 when none runs.
    Public Shared Function ProcessID(ByVal sProcessName As String) As Integer
        Dim ap() As Process = Process.GetProcessesByName(sProcessName)
        Return If(ap.Length = 0, 0, ap(0).Id)
    End Function

    ' The database engine goDBEngine hands out.
    Public Sub SetDBEngine(ByVal oEngine As dao.DBEngine)
        modDBUtils.SetDBEngine(oEngine)
    End Sub

    ' Installs updated files shipped in sDir\sReplaceFolder (extension sExt) over those in sDir, once per program
    ' version (kept as sVersionItem in the INI table sTable of sDB); lists them to the user unless bSilent.
    Public Sub ReplaceFiles(ByVal sDir As String, ByVal sReplaceFolder As String, ByVal sExt As String, ByVal sDB As String, ByVal sTable As String, ByVal sVersionItem As String, ByVal sMessage As String, ByVal sTitle As String, ByVal bSilent As Boolean)
        Dim sSource As String = IO.Path.Combine(sDir, sReplaceFolder)
        If Not IO.Directory.Exists(sSource) Then Exit Sub
        Dim sVersion As String = Application.ProductVersion
        Using oIni As New CIni(sDB, sTable)
            If oIni.LoadData("Version", sVersionItem, "") = sVersion Then Exit Sub
            Dim colReplaced As New List(Of String)
            For Each sFile As String In IO.Directory.GetFiles(sSource, "*" & sExt)
                IO.File.Copy(sFile, IO.Path.Combine(sDir, IO.Path.GetFileName(sFile)), True)
                colReplaced.Add(IO.Path.GetFileName(sFile))
            Next
            oIni.SaveData("Version", sVersionItem, sVersion)
            If colReplaced.Count > 0 AndAlso Not bSilent Then MsgBox(sMessage & vbCrLf & vbCrLf & String.Join(vbCrLf, colReplaced), MsgBoxStyle.Information, sTitle)
        End Using
    End Sub

    ' Keeps the form that owns hWnd (the window itself or the form holding it) above all others.
    Public Shared Sub MakeWindowStayOnTop(ByVal hWnd As IntPtr, ByVal bOnTop As Boolean)
        Dim oControl As Control = Control.FromHandle(hWnd)
        Dim oForm As Form = If(oControl Is Nothing, Nothing, oControl.FindForm())
        If oForm IsNot Nothing Then oForm.TopMost = bOnTop
    End Sub

    ' Opens the web page that key sKey of section sSection of the .ini file sIniPath names (041's Help > Online),
    ' with the customer number and sParameters added to its query; returns the address handed on ("" when none).
    Public Shared Function JumpToWeb(ByVal sCustomerNumber As String, ByVal sIniPath As String, ByVal sSection As String, ByVal sKey As String, ByVal sParameters As String) As String
        Dim sURL As String = CIni.LoadStringFromIni(sIniPath, sSection, sKey, "")
        If sURL = "" Then
            DrasaDex.modOTError.Log("JumpToWeb: no address for " & sSection & "\" & sKey & " in " & sIniPath)
            Return ""
        End If
        sURL &= If(sURL.Contains("?"), "&", "?") & "CustomerNumber=" & Uri.EscapeDataString(sCustomerNumber) & If(sParameters = "", "", "&" & sParameters)
        Try
            Process.Start(sURL)
        Catch ex As Exception
            DrasaDex.modOTError.Log("JumpToWeb: " & sURL & ": " & ex.Message)
        End Try
        Return sURL
    End Function

    ' The closes of oDP dated dStart to dEnd (both included), in date order; empty when none is.
    Public Shared Sub GetDataSetByDateRange(ByVal oDP As DrasaDex.CNSDPBase, ByVal dStart As Date, ByVal dEnd As Date, ByRef afData() As Single)
        Dim colData As New List(Of Single)
        For i As Integer = 0 To oDP.NumRec - 1
            If oDP.Date(i) >= dStart AndAlso oDP.Date(i) <= dEnd Then colData.Add(oDP.Close(i))
        Next
        afData = colData.ToArray()
    End Sub

    ' A scale's origin and extent.
    Public Shared Sub SetScale(ByRef tScale As DrasaDex.tScale, ByVal fX As Single, ByVal fY As Single, ByVal fWidth As Single, ByVal fHeight As Single)
        tScale.fOriginX = fX : tScale.fOriginY = fY : tScale.fWidth = fWidth : tScale.fHeight = fHeight
    End Sub

    ' Maps a point from one scale to another, origin to origin and extent to extent; a log scale maps
    ' log(y) linearly (its origin and origin + height must be above 0).
    Public Shared Sub ScaleCoordinates(ByRef tFrom As DrasaDex.tScale, ByVal bFromLog As Boolean, ByRef tTo As DrasaDex.tScale, ByVal bToLog As Boolean, ByVal fFromX As Single, ByVal fFromY As Single, ByRef fToX As Single, ByRef fToY As Single)
        Dim fX As Double = If(tFrom.fWidth = 0, 0, (fFromX - tFrom.fOriginX) / tFrom.fWidth)
        Dim fY As Double
        If bFromLog AndAlso tFrom.fOriginY > 0 AndAlso tFrom.fOriginY + tFrom.fHeight > 0 Then
            fY = (Math.Log(Math.Max(fFromY, 0.000001)) - Math.Log(tFrom.fOriginY)) / (Math.Log(tFrom.fOriginY + tFrom.fHeight) - Math.Log(tFrom.fOriginY))
        Else
            fY = If(tFrom.fHeight = 0, 0, (fFromY - tFrom.fOriginY) / tFrom.fHeight)
        End If
        fToX = CSng(tTo.fOriginX + fX * tTo.fWidth)
        If bToLog AndAlso tTo.fOriginY > 0 AndAlso tTo.fOriginY + tTo.fHeight > 0 Then
            fToY = CSng(Math.Exp(Math.Log(tTo.fOriginY) + fY * (Math.Log(tTo.fOriginY + tTo.fHeight) - Math.Log(tTo.fOriginY))))
        Else
            fToY = CSng(tTo.fOriginY + fY * tTo.fHeight)
        End If
    End Sub

    ' The folder of data shared by the users of this computer.
    Public Function GetDirectoryCommonApplicationData() As String
        Return Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
    End Function

    ' A profile's results database (AppPath\Results\<profile>.otd): the orders and statistics the analysis and the
    ' portfolio simulation write, handed out as goDBResults.
    Private Shared Function ResultsPath(ByVal sProfile As String) As String
        Return modAppUtils.AppPath & "\Results\" & sProfile & ".otd"
    End Function

    Public Sub SetDBResults(ByVal oDB As dao.Database)
        If modUtility.moDBResults IsNot Nothing AndAlso modUtility.moDBResults IsNot oDB Then modUtility.moDBResults.Close()
        modUtility.moDBResults = oDB
    End Sub

    Public Sub DeleteResults(ByVal sProfile As String)
        If IO.File.Exists(ResultsPath(sProfile)) Then IO.File.Delete(ResultsPath(sProfile))
    End Sub

    Public Sub InitializeResults(ByVal sProfile As String)
        IO.Directory.CreateDirectory(modAppUtils.AppPath & "\Results")
        SetDBResults(goDBEngine().OpenDatabase(ResultsPath(sProfile)))
        ' The hot strategy finder's results (041 CHotStrategyFinder: one row, its run results as binary data)
        If Not DAOTableExists(goDBResults, "StrategyFinderResults") Then goDBResults.Execute("CREATE TABLE [StrategyFinderResults] ([ResultsData] LONGBINARY)")
    End Sub

End Class
