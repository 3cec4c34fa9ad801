Option Explicit On

Imports System.Globalization
Imports System.IO

' Settings store: items of named sections kept as rows (Section, Item, Value) of one table of a
' profile database, read back typed by the default passed; the Shared members read and write plain
' .ini text files.
<ComClass(CIniClassId, CIniInterfaceId)>
Public Class CIni
    Implements DrasaDex.INSINI
    Implements IDisposable

    ''' <summary>
    ''' This is the database that holds the rows. It is either one opened here, with mbOwnDB True so
    ''' that Dispose or a switch closes it, or one handed to Initialize, which stays open for its
    ''' owner.
    ''' </summary>
    Private moDB As dao.Database
    Private mbOwnDB As Boolean
    Private msTable As String

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Opens the database file through goDBEngine and marks it owned, so that Dispose, SwitchToDB
    ''' or SwitchToMemory will close it.
    ''' </summary>
    Public Sub New(ByVal sDatabase As String, ByVal sTable As String)
        Initialize(goDBEngine().OpenDatabase(sDatabase), sTable)
        mbOwnDB = True
    End Sub

    ''' <summary>
    ''' Points the store at a table and creates it when missing: Section and Item as 255-character
    ''' text, Value as memo. Initialize itself leaves mbOwnDB as it was, so a database handed in
    ''' here by a caller stays unowned and open.
    ''' </summary>
    Public Sub Initialize(ByVal oDB As dao.Database, ByVal sTable As String) Implements DrasaDex.INSINI.Initialize
        moDB = oDB
        msTable = sTable
        If Not TableExists(oDB, sTable) Then
            oDB.Execute("CREATE TABLE [" & sTable & "] ([Section] TEXT(255), [Item] TEXT(255), [Value] MEMO)")
        End If
    End Sub

    Private Shared Function TableExists(ByVal oDB As dao.Database, ByVal sTable As String) As Boolean
        ' Refresh runs first so that a table created since the collection was last read is found.
        ' Names compare without case.
        oDB.TableDefs.Refresh()
        For i As Integer = 0 To oDB.TableDefs.Count - 1
            If String.Compare(oDB.TableDefs(i).Name, sTable, True) = 0 Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Builds an unnamed, temporary QueryDef whose SQL declares its parameters in a PARAMETERS
    ''' clause. Values bind by position, so avValues must match that clause one for one. Because
    ''' sections, items and values travel as parameters, quotes inside them cannot break the SQL.
    ''' </summary>
    Private Function Query(ByVal sSQL As String, ByVal ParamArray avValues() As Object) As dao.QueryDef
        Query = moDB.CreateQueryDef("", sSQL)
        For i As Integer = 0 To avValues.Length - 1
            Query.Parameters(i).Value = avValues(i)
        Next
    End Function

    ' Item and value of every row of the section, in table order.
    Private Function ReadSection(ByVal sSection As String) As List(Of KeyValuePair(Of String, String))
        Dim colRows As New List(Of KeyValuePair(Of String, String))
        ' A CIni made with New() and never initialized gets its memory store here, on first use.
        ' DeleteSection, DeleteItem and AllRows take the same lazy step.
        If moDB Is Nothing Then SwitchToMemory()
        ' The whole table is read and filtered in code, so sections match without case: "Main"
        ' finds rows saved under "MAIN". A null Value reads as the empty string.
        Dim rs As dao.Recordset = moDB.OpenRecordset("SELECT [Section], [Item], [Value] FROM [" & msTable & "]")
        Do While Not rs.EOF
            If String.Compare(CStr(rs.Fields("Section").Value), sSection, True) = 0 Then
                colRows.Add(New KeyValuePair(Of String, String)(CStr(rs.Fields("Item").Value), If(IsDBNull(rs.Fields("Value").Value), "", CStr(rs.Fields("Value").Value))))
            End If
            rs.MoveNext()
        Loop
        rs.Close()
        Return colRows
    End Function

    Public Function IsExistSection(ByVal sSection As String) As Boolean
        ' True when the section has at least one item, whatever the item's value.
        Return ReadSection(sSection).Count > 0
    End Function

    Private Function ReadValue(ByVal sSection As String, ByVal sItem As String, ByRef sValue As String) As Boolean
        ' Items match without case, and the first matching row in table order wins.
        For Each kv As KeyValuePair(Of String, String) In ReadSection(sSection)
            If String.Compare(kv.Key, sItem, True) = 0 Then
                sValue = kv.Value
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' The default both supplies the fallback and decides the type of the result. A missing item
    ''' returns vDefault itself; a found item is converted to vDefault's type.
    ''' </summary>
    Public Function LoadData(ByVal sSection As String, ByVal sItem As String, ByVal vDefault As Object) As Object
        Dim sValue As String = Nothing
        If Not ReadValue(sSection, sItem, sValue) Then Return vDefault
        Try
            ' A Nothing or String default returns the stored text as it is, so LoadData(s, i,
            ' Nothing) reads any item as text.
            If vDefault Is Nothing OrElse TypeOf vDefault Is String Then Return sValue
            ' Byte arrays were stored as Base64 by SaveData and are decoded back. Enums come back
            ' from their stored Int64 number, so "3" with an enum default gives that enum's member
            ' of value 3.
            If TypeOf vDefault Is Byte() Then Return Convert.FromBase64String(sValue)
            If vDefault.GetType.IsEnum Then Return [Enum].ToObject(vDefault.GetType, Convert.ToInt64(sValue, CultureInfo.InvariantCulture))
            ' Other types parse with the invariant culture, as SaveData wrote them: a Single saved
            ' as "1.5" loads as 1.5 on any locale, and "True" with a Boolean default becomes True.
            Return Convert.ChangeType(sValue, vDefault.GetType, CultureInfo.InvariantCulture)
        Catch ex As FormatException
            Return vDefault
        End Try
    End Function

    ''' <summary>
    ''' These typed overloads let a String or Date default return that type without a cast. Both
    ''' route through the Object version.
    ''' </summary>
    Public Function LoadData(ByVal sSection As String, ByVal sItem As String, ByVal sDefault As String) As String
        Return CStr(LoadData(sSection, sItem, CObj(sDefault)))
    End Function

    Public Function LoadData(ByVal sSection As String, ByVal sItem As String, ByVal dDefault As Date) As Date
        Return CDate(LoadData(sSection, sItem, CObj(dDefault)))
    End Function

    ''' <summary>
    ''' Turns the value into text that LoadData can read back: Base64 for byte arrays, the
    ''' round-trip "o" format for dates, the underlying number for enums, and invariant-culture text
    ''' for the rest. Nothing becomes the empty string.
    ''' </summary>
    Public Sub SaveData(ByVal sSection As String, ByVal sItem As String, ByVal vValue As Object)
        Dim sValue As String
        If TypeOf vValue Is Byte() Then
            sValue = Convert.ToBase64String(CType(vValue, Byte()))
        ElseIf TypeOf vValue Is Date Then
            sValue = CDate(vValue).ToString("o", CultureInfo.InvariantCulture)
        ElseIf vValue IsNot Nothing AndAlso vValue.GetType.IsEnum Then
            sValue = Convert.ToInt64(vValue).ToString(CultureInfo.InvariantCulture)
        Else
            sValue = Convert.ToString(vValue, CultureInfo.InvariantCulture)
        End If
        ' Deleting before inserting keeps one row per section and item, so a save replaces the old
        ' value rather than adding a second row.
        DeleteItem(sSection, sItem)
        ' LONGTEXT fits the memo Value column. Section, item and value bind in the order that the
        ' PARAMETERS clause lists them.
        Query("PARAMETERS pSection TEXT(255), pItem TEXT(255), pValue LONGTEXT; INSERT INTO [" & msTable & "] ([Section], [Item], [Value]) VALUES (pSection, pItem, pValue)", sSection, sItem, sValue).Execute()
    End Sub

    Public Sub DeleteSection(ByVal sSection As String) Implements DrasaDex.INSINI.DeleteSection
        If moDB Is Nothing Then SwitchToMemory()
        ' The reads match case in code, but this delete and DeleteItem's match through the SQL
        ' comparison of [Section] and [Item].
        Query("PARAMETERS pSection TEXT(255); DELETE FROM [" & msTable & "] WHERE [Section]=pSection", sSection).Execute()
    End Sub

    Public Sub DeleteItem(ByVal sSection As String, ByVal sItem As String) Implements DrasaDex.INSINI.DeleteItem
        If moDB Is Nothing Then SwitchToMemory()
        Query("PARAMETERS pSection TEXT(255), pItem TEXT(255); DELETE FROM [" & msTable & "] WHERE [Section]=pSection AND [Item]=pItem", sSection, sItem).Execute()
    End Sub

    Public Sub Dispose() Implements DrasaDex.INSINI.Dispose, IDisposable.Dispose
        ' Closes the database only when this instance opened it; a database handed to Initialize
        ' belongs to the caller. The memory store is closed whenever one was opened.
        If mbOwnDB AndAlso moDB IsNot Nothing Then moDB.Close()
        moDB = Nothing
        If moMemDB IsNot Nothing Then moMemDB.Close()
        moMemDB = Nothing
    End Sub

    ''' <summary>
    ''' The typed INSINI members all route through SaveData and LoadData, so the default's type
    ''' picks the conversion: LoadDate passes a Date, LoadLong an Integer, LoadSingle a Single.
    ''' </summary>
    Public Sub SaveDate(ByVal sSection As String, ByVal sItem As String, ByVal dData As Date) Implements DrasaDex.INSINI.SaveDate
        SaveData(sSection, sItem, dData)
    End Sub
    Public Function LoadDate(ByVal sSection As String, ByVal sItem As String, ByVal dDefaultData As Date) As Date Implements DrasaDex.INSINI.LoadDate
        Return LoadData(sSection, sItem, dDefaultData)
    End Function
    Public Sub SaveString(ByVal sSection As String, ByVal sItem As String, ByVal sData As String) Implements DrasaDex.INSINI.SaveString
        SaveData(sSection, sItem, sData)
    End Sub
    Public Function LoadString(ByVal sSection As String, ByVal sItem As String, ByVal sDefaultData As String) As String Implements DrasaDex.INSINI.LoadString
        Return LoadData(sSection, sItem, sDefaultData)
    End Function
    Public Sub SaveBoolean(ByVal sSection As String, ByVal sItem As String, ByVal bData As Boolean) Implements DrasaDex.INSINI.SaveBoolean
        SaveData(sSection, sItem, bData)
    End Sub
    Public Function LoadBoolean(ByVal sSection As String, ByVal sItem As String, ByVal bDefaultData As Boolean) As Boolean Implements DrasaDex.INSINI.LoadBoolean
        Return LoadData(sSection, sItem, bDefaultData)
    End Function
    Public Sub SaveLong(ByVal sSection As String, ByVal sItem As String, ByVal nData As Integer) Implements DrasaDex.INSINI.SaveLong
        SaveData(sSection, sItem, nData)
    End Sub
    Public Function LoadLong(ByVal sSection As String, ByVal sItem As String, ByVal nDefaultData As Integer) As Integer Implements DrasaDex.INSINI.LoadLong
        Return LoadData(sSection, sItem, nDefaultData)
    End Function
    Public Sub SaveSingle(ByVal sSection As String, ByVal sItem As String, ByVal fData As Single) Implements DrasaDex.INSINI.SaveSingle
        SaveData(sSection, sItem, fData)
    End Sub
    Public Function LoadSingle(ByVal sSection As String, ByVal sItem As String, ByVal fDefaultData As Single) As Single Implements DrasaDex.INSINI.LoadSingle
        Return LoadData(sSection, sItem, fDefaultData)
    End Function
    Public Sub SaveBlob(ByVal sSection As String, ByVal sItem As String, ByVal oBlob As Object) Implements DrasaDex.INSINI.SaveBlob
        SaveData(sSection, sItem, oBlob)
    End Sub
    Public Function LoadBlob(ByVal sSection As String, ByVal sItem As String, ByVal oBlob As Object) As Object Implements DrasaDex.INSINI.LoadBlob
        ' A Nothing default is replaced by an empty byte array. The stored Base64 text is then
        ' decoded into bytes instead of being returned as a string.
        Return LoadData(sSection, sItem, If(oBlob, New Byte() {}))
    End Function

    ''' <summary>
    ''' These members work on a plain .ini file at sPath, not on the database table. They delegate
    ''' to the Shared text-file members below.
    ''' </summary>
    Public Sub SaveStringToIniVB6(ByVal sPath As String, ByVal sSection As String, ByVal sItem As String, ByVal sValue As String) Implements DrasaDex.INSINI.SaveStringToIniVB6
        SaveStringToIni(sPath, sSection, sItem, sValue)
    End Sub
    Public Function LoadStringFromIniVB6(ByVal sPath As String, ByVal sSection As String, ByVal sItem As String, ByVal sDefault As String) As String Implements DrasaDex.INSINI.LoadStringFromIniVB6
        Return LoadStringFromIni(sPath, sSection, sItem, sDefault)
    End Function
    Private Function INSINI_LoadStringBooleanFromIni(ByVal sPath As String, ByVal sSection As String, ByVal sItem As String, ByVal bDefault As Boolean) As Boolean Implements DrasaDex.INSINI.LoadStringBooleanFromIni
        Return LoadStringBooleanFromIni(sPath, sSection, sItem, bDefault)
    End Function
    Public Shared Function LoadStringBooleanFromIni(ByVal sPath As String, ByVal sSection As String, ByVal sItem As String, ByVal bDefault As Boolean) As Boolean
        Dim bValue As Boolean
        ' Boolean.TryParse accepts "True" or "False" in any case. A missing item reads as "" and
        ' any other text fails the parse; both give bDefault.
        Return If(Boolean.TryParse(LoadStringFromIni(sPath, sSection, sItem, ""), bValue), bValue, bDefault)
    End Function
    Public Sub SaveStringBooleanToIni(ByVal sPath As String, ByVal sSection As String, ByVal sItem As String, ByVal bNewValue As Boolean) Implements DrasaDex.INSINI.SaveStringBooleanToIni
        ' Boolean.ToString writes "True" or "False", which LoadStringBooleanFromIni parses back.
        SaveStringToIni(sPath, sSection, sItem, bNewValue.ToString)
    End Sub

    ' Copies the section's rows of table sTable of the database file sSourceName into the same table of dbDest.
    Public Function CopyTableDataFromExternalDB(ByVal dbDest As dao.Database, ByVal sTable As String, ByVal sSourceName As String, ByVal sSection As String) As Boolean Implements DrasaDex.INSINI.CopyTableDataFromExternalDB
        ' oSource opens and owns the source file, so the Dispose in Finally closes it even when a
        ' save throws; the exception still reaches the caller. oDest wraps dbDest without owning
        ' it, which leaves dbDest open. Each row goes through SaveData and replaces any item of
        ' the same name in the destination section.
        Dim oSource As New CIni(sSourceName, sTable), oDest As New CIni
        oDest.Initialize(dbDest, sTable)
        Try
            For Each kv As KeyValuePair(Of String, String) In oSource.ReadSection(sSection)
                oDest.SaveData(sSection, kv.Key, kv.Value)
            Next
            Return True
        Finally
            oSource.Dispose()
        End Try
    End Function

    ' ---- plain .ini text files ----

    Private Shared Function ReadIniLines(ByVal sPath As String) As List(Of String)
        ' A missing file reads as no lines, so the first save creates the file.
        Return If(File.Exists(sPath), New List(Of String)(File.ReadAllLines(sPath)), New List(Of String))
    End Function

    Private Shared Function FindSection(ByVal asLines As List(Of String), ByVal sSection As String) As Integer
        For i As Integer = 0 To asLines.Count - 1
            ' A trimmed line is matched against "[Section]" without case. The first such header is
            ' the section; later duplicates are never reached.
            If String.Compare(asLines(i).Trim, "[" & sSection & "]", True) = 0 Then Return i
        Next
        Return -1
    End Function

    Public Shared Sub SaveStringToIni(ByVal sPath As String, ByVal sSection As String, ByVal sItem As String, ByVal sValue As String)
        Dim asLines As List(Of String) = ReadIniLines(sPath)
        Dim nStart As Integer = FindSection(asLines, sSection)
        ' A new section is appended at the end of the file, holding only this item.
        If nStart < 0 Then
            asLines.Add("[" & sSection & "]")
            asLines.Add(sItem & "=" & sValue)
        Else
            Dim i As Integer = nStart + 1
            ' Scans the section's lines up to the next header or the end of the file. A line's
            ' item is its text before the first "=", trimmed and compared without case.
            Do While i < asLines.Count AndAlso Not asLines(i).TrimStart.StartsWith("[")
                If String.Compare(asLines(i).Split("="c)(0).Trim, sItem, True) = 0 Then
                    asLines(i) = sItem & "=" & sValue
                    Exit Do
                End If
                i += 1
            Loop
            ' After Exit Do, asLines(i) is the rewritten item line, so nothing is inserted.
            ' Otherwise i stopped at the next header or the end, and the new item goes there as
            ' the section's last line.
            If i >= asLines.Count OrElse asLines(i).TrimStart.StartsWith("[") Then asLines.Insert(i, sItem & "=" & sValue)
        End If
        ' The whole file is rewritten on every call.
        File.WriteAllLines(sPath, asLines)
    End Sub

    Public Shared Function LoadSectionFromIni(ByVal sPath As String, ByVal sSection As String, ByVal sDefault As String) As SortedList
        Dim asLines As List(Of String) = ReadIniLines(sPath)
        ' Keys compare without case, so LoadStringFromIni's lookup ignores case too. An item that
        ' appears twice keeps its last value.
        Dim colItems As New SortedList(StringComparer.OrdinalIgnoreCase)
        Dim nStart As Integer = FindSection(asLines, sSection)
        If nStart < 0 Then Return colItems
        For i As Integer = nStart + 1 To asLines.Count - 1
            If asLines(i).TrimStart.StartsWith("[") Then Exit For
            Dim nPos As Integer = asLines(i).IndexOf("="c)
            ' A line starting with "=" (nPos = 0) is skipped. A bare name without "=" that is
            ' neither blank nor a ";" comment is kept with sDefault as its value.
            If nPos > 0 Then
                colItems(asLines(i).Substring(0, nPos).Trim) = asLines(i).Substring(nPos + 1).Trim
            ElseIf nPos < 0 AndAlso asLines(i).Trim <> "" AndAlso Not asLines(i).TrimStart.StartsWith(";") Then
                colItems(asLines(i).Trim) = sDefault
            End If
        Next
        Return colItems
    End Function

    Public Shared Function LoadStringFromIni(ByVal sPath As String, ByVal sSection As String, ByVal sItem As String, ByVal sDefault As String) As String
        Dim colItems As SortedList = LoadSectionFromIni(sPath, sSection, sDefault)
        ' A section line "Debug" with no "=" makes LoadStringFromIni(p, s, "Debug", "x") return
        ' "x", while "Debug=1" returns "1".
        Return If(colItems.ContainsKey(sItem), CStr(colItems(sItem)), sDefault)
    End Function

    ' A form's position and size in section "FormPosition", item = form name.
    Public Sub RestoreFormPosition(ByVal oForm As Form, ByVal ptDefault As Point, ByVal szDefault As Size)
        ' The stored value is "x,y,width,height", so "10,20,800,600" sets those bounds. A missing
        ' item splits "" into one element; that, or any part that is not an integer, uses the
        ' defaults.
        Dim asValues() As String = LoadData("FormPosition", oForm.Name, "").Split(","c)
        Dim an(3) As Integer
        If asValues.Length = 4 AndAlso Integer.TryParse(asValues(0), an(0)) AndAlso Integer.TryParse(asValues(1), an(1)) AndAlso Integer.TryParse(asValues(2), an(2)) AndAlso Integer.TryParse(asValues(3), an(3)) Then
            oForm.SetBounds(an(0), an(1), an(2), an(3))
        Else
            oForm.Location = ptDefault : oForm.Size = szDefault
        End If
    End Sub

    Public Sub SaveFormPosition(ByVal oForm As Form)
        ' A maximized or minimized form stores its RestoreBounds, so its normal place and size
        ' come back rather than the maximized ones.
        Dim r As Rectangle = If(oForm.WindowState = FormWindowState.Normal, oForm.Bounds, oForm.RestoreBounds)
        SaveData("FormPosition", oForm.Name, String.Join(",", r.X, r.Y, r.Width, r.Height))
    End Sub

    ' A CIni made with no database keeps its items in memory (a template's settings); SwitchToDB points it at a
    ' table of a database file until SwitchToMemory returns it to the memory store.
    Private moMemDB As dao.Database

    Public Sub SwitchToDB(ByVal sDatabase As String, ByVal sTable As String)
        ' Closes a database this instance opened before opening the new one. The memory store is
        ' not owned, so it stays open for a later SwitchToMemory.
        If mbOwnDB AndAlso moDB IsNot Nothing Then moDB.Close()
        Initialize(goDBEngine().OpenDatabase(sDatabase), sTable)
        mbOwnDB = True
    End Sub

    Public Sub SwitchToMemory()
        If mbOwnDB AndAlso moDB IsNot Nothing Then moDB.Close()
        ' The memory database is opened once and then reused, so items kept there survive a
        ' SwitchToDB and a switch back. Its table is named "Ini".
        If moMemDB Is Nothing Then moMemDB = goDBEngine().OpenDatabase(":memory:")
        Initialize(moMemDB, "Ini")
        mbOwnDB = False
    End Sub

    ' Section, item and value of every row, sorted: two stores holding the same items compare equal (0).
    Private Function AllRows() As List(Of String)
        If moDB Is Nothing Then SwitchToMemory()
        Dim colRows As New List(Of String)
        Dim rs As dao.Recordset = moDB.OpenRecordset("SELECT [Section], [Item], [Value] FROM [" & msTable & "]")
        Do While Not rs.EOF
            ' Section and item are upper-cased to agree with the case-insensitive lookups. Tabs
            ' join the three parts so each row is one comparable string, and a null Value becomes
            ' "".
            colRows.Add(CStr(rs.Fields("Section").Value).ToUpperInvariant & vbTab & CStr(rs.Fields("Item").Value).ToUpperInvariant & vbTab & If(IsDBNull(rs.Fields("Value").Value), "", CStr(rs.Fields("Value").Value)))
            rs.MoveNext()
        Loop
        rs.Close()
        ' An ordinal sort makes the order independent of table order and culture.
        colRows.Sort(StringComparer.Ordinal)
        Return colRows
    End Function

    ''' <summary>
    ''' Compares the sorted rows of both stores; the first differing row decides by ordinal order,
    ''' and if none differs the shorter list is less. A = {r1, r2} against B = {r1, r2, r3} gives
    ''' -1, and the same rows stored in a different table order give 0.
    ''' </summary>
    Public Function CompareTo(ByVal oOther As CIni) As Integer
        Dim asA As List(Of String) = AllRows(), asB As List(Of String) = oOther.AllRows()
        For i As Integer = 0 To Math.Min(asA.Count, asB.Count) - 1
            If asA(i) <> asB(i) Then Return String.CompareOrdinal(asA(i), asB(i))
        Next
        Return asA.Count.CompareTo(asB.Count)
    End Function

End Class
