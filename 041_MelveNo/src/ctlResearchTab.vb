' Builds a panel of research-link rows. Each row has a wide button that opens a web address
' template with the current symbol filled in, a delete button and an Edit link. Labels and
' templates come from the WebControls section of the settings store. LoadButtons reads them into
' two parallel arrays, and the row controls are kept in three lists whose indexes match those
' arrays. Every add, edit or delete writes the settings first and then calls LoadButtons, which
' rebuilds all rows; DrawButtons only positions them. Site icons are cached on disk and fetched
' one at a time in the background, and each finished download triggers another rebuild.
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.Remoting
Imports System.IO
Imports System.ComponentModel
Imports System.Net
Imports OTUtility2016
Imports DrasaDex.modLocalize
Imports DrasaDex.modOTError

''' <summary>
''' ComClass exposes the public members to COM clients under fixed class, interface and event
''' identifiers, so changing these values breaks clients registered against them. The PermissionSet
''' Demand requires every caller on the stack to hold the FullTrust permission set.
''' </summary>
<ComClass("E2831C4E-D3F7-4C02-AF0E-7492FA7EC519", "AB128099-721B-4687-AED0-4A8AE6201D05", "B863E437-67E6-4598-9EAB-272BF70F7DD2"), _
 System.Security.SecuritySafeCritical(), _
 System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
Public Class ctlResearchTab
    Inherits DrasaDex.ctlVB6UserControlBase

    ''' <summary>
    ''' Relative to AppPath. Every row's delete button loads this file, and nothing catches a
    ''' failure here, so the file must exist for any row to be built.
    ''' </summary>
    Private Const XIconPath As String = "\bitmaps\x.ico"
    Private Const LeftMargin As Integer = 20
    Private Const TopMargin As Integer = 20
    Private Const RightMargin As Integer = 20
    Private Const ButtonHeight As Integer = 30
    ''' <summary>
    ''' With ButtonHeight 30, each row advances 36 pixels. Seven rows therefore end at 20 + 7 × 36 =
    ''' 272.
    ''' </summary>
    Private Const LineSpacing As Integer = 6 'Spacing between button and text - An even multiple of 6 looks good on this dialog
    Private Const HSpace As Integer = 20
    Private Const DeleteButtonWidth As Integer = 30
    Private Const EditButtonSpacing As Integer = 15
    Private Const IconSize As Integer = 16
    Private Const INI_SECT_WEB_CONTROLS As String = "WebControls"
    Private moDisplayFont As Font 'Font to display on the Link Buttons
    ''' <summary>
    ''' maoWebButtons, maoDeleteButtons and maoEditLinks are parallel: item i of each belongs to the
    ''' same row. That index also selects masWebLabels(i), masWebLinks(i) and the Label_i / Link_i
    ''' settings keys.
    ''' </summary>
    Private maoWebButtons As List(Of System.Windows.Forms.Button)
    Private maoDeleteButtons As List(Of System.Windows.Forms.Button)
    Private maoEditLinks As List(Of System.Windows.Forms.LinkLabel)
    Private masWebLabels() As String 'Array of the Web Control Display Labels
    Private masWebLinks() As String 'Array of the Web Control URL Links
    Private msSymbol As String
    ''' <summary>
    ''' WithEvents lets moIconClient_DownloadFileCompleted bind with Handles. Assigning a new client
    ''' rebinds the handler to it.
    ''' </summary>
    Private WithEvents moIconClient As System.Net.WebClient
    ''' <summary>
    ''' True while an icon download is in flight. AddNewResearchSource skips all icon work while it
    ''' is set, which keeps at most one download running.
    ''' </summary>
    Private mbDownloadIcon As Boolean
    ''' <summary>
    ''' Read from the Options section on each LoadButtons. When False, cached icons are still shown
    ''' but missing ones are never fetched.
    ''' </summary>
    Private mbDownloadEnabled As Boolean

    ''' <summary>
    ''' Each handler in this class uses the same When filter. It is evaluated before the stack
    ''' unwinds, and whatever FilterNativeException leaves in sErrorString is appended to the logged
    ''' stack trace. Exceptions for which the filter returns False are not caught here.
    ''' </summary>
    Public Overloads Sub Dispose()

        Dim sErrorString As String

        sErrorString = String.Empty

        Try

            MyBase.Dispose()

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sErrorString)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sErrorString, False)
        End Try
    End Sub

    ''' <summary>
    ''' Must run before the panel has any rows. Until LoadButtons creates the lists, DrawButtons
    ''' exits immediately, so SetPosition calls made earlier only size the control.
    ''' </summary>
    Public Sub Initialize(ByVal hWndParent As IntPtr)

        Dim sErrorString As String

        sErrorString = String.Empty

        Try

            MyBase.Initialize(hWndParent)
            LoadButtons()
            DrawButtons()

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sErrorString)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sErrorString, False)
        End Try
    End Sub

    ''' <summary>
    ''' Only stores the symbol. It is substituted into the link when a button is clicked, so
    ''' changing symbols does not rebuild the rows.
    ''' </summary>
    Public Sub SetSymbol(ByVal sSymbol As String)

        Dim sErrorString As String

        sErrorString = String.Empty

        Try
            msSymbol = sSymbol
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sErrorString)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sErrorString, False)
        End Try
    End Sub

    ''' <summary>
    ''' Each value is divided by 15 and rounded with CInt: a width of 4500 becomes 300, and 4507
    ''' becomes 300.47, rounded to 300. The top argument is ignored and 0 is passed instead,
    ''' matching DrawButtons, which also pins Me.Top to 0.
    ''' </summary>
    Public Sub SetPosition(ByVal nLeft As Integer, ByVal nTop As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer)

        Dim sErrorString As String

        sErrorString = String.Empty

        Try

            MyBase.SetPosition(CInt(nLeft / 15), 0, CInt(nWidth / 15), CInt(nHeight / 15))

            DrawButtons()

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sErrorString)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sErrorString, False)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds every row from the settings store. The existing controls are torn down first so
    ''' that repeated calls do not pile up duplicate controls or click handlers.
    ''' </summary>
    Private Sub LoadButtons()

        Dim asDefaultLabels(6) As String
        Dim asDefaultLinks(6) As String
        Dim nNumControls As Integer
        Dim i As Integer
        Dim sLabel As String
        Dim sLink As String

        mbDownloadEnabled = goGlobals.goIni.LoadData("Options", "DownloadNewsFundamentals", True)

        ' Always removes item 0 until the list is empty. Unhooking the handler before Dispose
        ' ensures a disposed control can no longer call back into this class.
        If Not maoEditLinks Is Nothing Then
            Do While maoEditLinks.Count > 0
                RemoveHandler maoEditLinks(0).Click, AddressOf EditLinkClicked
                Me.Controls.Remove(maoEditLinks(0))
                maoEditLinks(0).Dispose()
                maoEditLinks.Remove(maoEditLinks(0))
            Loop
        End If

        If Not maoDeleteButtons Is Nothing Then
            Do While maoDeleteButtons.Count > 0
                RemoveHandler maoDeleteButtons(0).Click, AddressOf DeleteButtonClicked
                Me.Controls.Remove(maoDeleteButtons(0))
                maoDeleteButtons(0).Image.Dispose()
                maoDeleteButtons(0).Dispose()
                maoDeleteButtons.Remove(maoDeleteButtons(0))
            Loop
        End If

        If Not maoWebButtons Is Nothing Then
            Do While maoWebButtons.Count > 0
                RemoveHandler maoWebButtons(0).Click, AddressOf LinkButtonClicked
                Me.Controls.Remove(maoWebButtons(0))
                If maoWebButtons(0).Image IsNot Nothing Then maoWebButtons(0).Image.Dispose()
                maoWebButtons(0).Dispose()
                maoWebButtons.Remove(maoWebButtons(0))
            Loop
        End If

        maoWebButtons = New List(Of System.Windows.Forms.Button)
        maoDeleteButtons = New List(Of System.Windows.Forms.Button)
        maoEditLinks = New List(Of System.Windows.Forms.LinkLabel)
        asDefaultLabels(0) = "Earnings Analysis at CNBC.com"
        asDefaultLabels(1) = "Detailed Earnings Estimates at Zacks.com"
        asDefaultLabels(2) = "Analyst Ratings at Marketwatch.com"
        asDefaultLabels(3) = "Zacks Company Report"
        asDefaultLabels(4) = "Company Financials at Fool.com"
        asDefaultLabels(5) = "Insider Trades at Zacks.com"
        asDefaultLabels(6) = "SEC Filings at Fool.com"
        asDefaultLinks(0) = "http://data.cnbc.com/quotes/{sym}/tab/5"
        asDefaultLinks(1) = "http://www.zacks.com/stock/quote/{sym}/detailed-estimates"
        asDefaultLinks(2) = "http://www.marketwatch.com/investing/stock/{sym}/analystestimates"
        asDefaultLinks(3) = "http://www.zacks.com/stock/research/{sym}/company-reports"
        asDefaultLinks(4) = "http://caps.fool.com/Ticker/{sym}/Statements.aspx"
        asDefaultLinks(5) = "http://www.zacks.com/stock/research/{sym}/insider-transactions"
        asDefaultLinks(6) = "http://caps.fool.com/Ticker/{sym}/SecFilings.aspx"
        ' A missing NumControls yields the seven built-in entries. A count of 0 makes both arrays
        ' empty and builds no rows.
        nNumControls = goGlobals.goIni.LoadData(INI_SECT_WEB_CONTROLS, "NumControls", 7)
        ReDim masWebLabels(nNumControls - 1)
        ReDim masWebLinks(nNumControls - 1)
        For i = 0 To nNumControls - 1
            ' Only slots 0–6 have built-in defaults. A slot above 6 with no saved keys gets an
            ' empty label and link, and AddNewResearchSource still builds a row for it, just
            ' without an icon.
            If i < 7 Then
                sLabel = asDefaultLabels(i)
                sLink = asDefaultLinks(i)
            Else
                sLabel = ""
                sLink = ""
            End If
            masWebLabels(i) = goGlobals.goIni.LoadData(INI_SECT_WEB_CONTROLS, "Label_" & CStr(i), sLabel)
            masWebLinks(i) = goGlobals.goIni.LoadData(INI_SECT_WEB_CONTROLS, "Link_" & CStr(i), sLink)
            AddNewResearchSource(masWebLabels(i), masWebLinks(i))
        Next i
        DrawButtons()

    End Sub

    ''' <summary>
    ''' Positions the rows from the current Width without creating any controls. For a width of 500,
    ''' the button width is 500 − 135 = 365.
    ''' </summary>
    Private Sub DrawButtons()

        If maoWebButtons Is Nothing Then Exit Sub


        Dim oButton, oDeleteButton As System.Windows.Forms.Button
        Dim oEditLink As System.Windows.Forms.LinkLabel
        Dim nTop As Integer
        Dim nButtonWidth As Integer
        Dim i As Integer

        nTop = TopMargin
        ' The subtracted amounts reserve space on the right for the delete button, the gap before
        ' the Edit link, and the Edit link itself.
        nButtonWidth = Me.Width - LeftMargin - RightMargin - HSpace - DeleteButtonWidth - EditButtonSpacing - 30

        Me.Top = 0

        For i = 0 To maoWebButtons.Count - 1
            oButton = maoWebButtons.Item(i)
            oDeleteButton = maoDeleteButtons.Item(i)
            oEditLink = maoEditLinks.Item(i)

            oButton.Location = New System.Drawing.Point(LeftMargin, nTop)
            oButton.Width = nButtonWidth
            oButton.Height = ButtonHeight

            ' Starting 3 pixels inside the button's right edge makes the delete button overlap it
            ' slightly. With width 365 it lands at X = 20 + 365 − 3 = 382.
            oDeleteButton.Location = New System.Drawing.Point(oButton.Location.X + oButton.Width - 3, nTop)
            oDeleteButton.Width = DeleteButtonWidth
            oDeleteButton.Height = ButtonHeight

            ' The +9 drops the Edit link's text roughly to the vertical middle of the 30-pixel
            ' row. Continuing the example, X = 382 + 15 + 30 = 427.
            oEditLink.Location = New System.Drawing.Point(oDeleteButton.Location.X + EditButtonSpacing + oDeleteButton.Width, nTop + 9)

            nTop = nTop + ButtonHeight + LineSpacing
        Next i

        ' Keeps the add-link label just below the last row. With seven rows its top is 272 + 9 =
        ' 281.
        lblAddLink.Location = New System.Drawing.Point(lblAddLink.Location.X, nTop + 9)

        Me.Refresh()

    End Sub

    ''' <summary>
    ''' Creates one row and appends its three controls to the lists last, so the new row's index
    ''' equals the count of earlier rows. This is the same index LoadButtons is using in
    ''' masWebLabels and masWebLinks.
    ''' </summary>
    Private Sub AddNewResearchSource(ByVal sText As String, ByVal sLink As String)
        Dim oButton As System.Windows.Forms.Button
        Dim oDeleteButton As System.Windows.Forms.Button
        Dim sImagePath As String
        Dim oEditLink As System.Windows.Forms.LinkLabel

        oButton = New System.Windows.Forms.Button()
        AddHandler oButton.Click, AddressOf LinkButtonClicked

        sImagePath = AppPath & XIconPath

        oButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        oButton.AutoEllipsis = True
        oButton.Font = moDisplayFont
        ' The leading spaces keep centred text clear of the 16-pixel icon. The icon is drawn over
        ' the left side of the button through the Overlay relation set below.
        oButton.Text = "    " & sText
        If Not mbDownloadIcon Then
            ' Icon work is skipped entirely while a download is running, even for hosts already
            ' cached. Those rows get their icons on the rebuild that follows the download's
            ' completion.
            If System.IO.Directory.Exists(AppPath & "\bitmaps\") AndAlso System.IO.Directory.Exists(AppPath & "\bitmaps\News\") Then
                'Download the Icon into a local folder to speed up loading on the next use

                Try
                    Dim oUri As Uri
                    Dim sHostName As String
                    Dim sFileName As String
                    oUri = New System.Uri(sLink)
                    sHostName = oUri.Authority
                    ' An address with no authority falls back to the file name of its absolute URI
                    ' as the cache key. Otherwise the icon is requested from /favicon.ico at the
                    ' same authority over http.
                    If sHostName.Length = 0 Then
                        sHostName = System.IO.Path.GetFileNameWithoutExtension(oUri.AbsoluteUri)
                    Else
                        oUri = New System.Uri("http://" & oUri.Authority & "/favicon.ico")
                    End If

                    sFileName = AppPath & "\bitmaps\News\" & sHostName & ".ico"

                    If System.IO.File.Exists(sFileName) Then
                        ' Using disposes the bitmap read from disk once the 16×16 thumbnail
                        ' exists, so the cache file is not held open by the button.
                        Using oIcon As New System.Drawing.Bitmap(sFileName)
                            oButton.Image = oIcon.GetThumbnailImage(IconSize, IconSize, Nothing, System.IntPtr.Zero)
                        End Using
                    Else
                        If mbDownloadEnabled Then
                            moIconClient = New System.Net.WebClient
                            moIconClient.DownloadFileAsync(oUri, sFileName)
                            ' Setting the flag makes every later row in this same pass skip icons
                            ' until the completion handler clears it.
                            mbDownloadIcon = True
                        End If
                    End If
                Catch ex As Exception

                End Try
            End If
        End If
        oButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        oButton.TextImageRelation = TextImageRelation.Overlay

        Me.Controls.Add(oButton)

        oDeleteButton = New System.Windows.Forms.Button()
        AddHandler oDeleteButton.Click, AddressOf DeleteButtonClicked
        Using oXIcon As New System.Drawing.Bitmap(sImagePath)
            oDeleteButton.Image = oXIcon.GetThumbnailImage(IconSize, IconSize, Nothing, System.IntPtr.Zero)
        End Using

        Me.Controls.Add(oDeleteButton)

        oEditLink = New System.Windows.Forms.LinkLabel()
        AddHandler oEditLink.Click, AddressOf EditLinkClicked
        oEditLink.Text = "Edit..."
        Me.Controls.Add(oEditLink)

        maoWebButtons.Add(oButton)
        maoDeleteButtons.Add(oDeleteButton)
        maoEditLinks.Add(oEditLink)

    End Sub

    ''' <summary>
    ''' The new entry takes the index equal to the current count. Its keys and the incremented count
    ''' are written first, and then LoadButtons rereads everything, so the new row comes from the
    ''' settings store. Nothing is saved if the dialog returns False.
    ''' </summary>
    Private Sub AddButton_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblAddLink.LinkClicked

        Dim oNewWebSource As frmWebLink
        Dim nNewControlNum As Integer
        Dim sErrorString As String
        Dim sLabel As String = String.Empty
        Dim sLink As String = String.Empty

        sErrorString = String.Empty


        Try

            oNewWebSource = New frmWebLink
            nNewControlNum = masWebLabels.Length
            If oNewWebSource.ShowUI(sLabel, sLink) Then
                goGlobals.goIni.SaveData(INI_SECT_WEB_CONTROLS, "NumControls", nNewControlNum + 1)
                goGlobals.goIni.SaveData(INI_SECT_WEB_CONTROLS, "Label_" & CStr(nNewControlNum), sLabel)
                goGlobals.goIni.SaveData(INI_SECT_WEB_CONTROLS, "Link_" & CStr(nNewControlNum), sLink)
                LoadButtons()
            End If
            oNewWebSource.Dispose()

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sErrorString)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sErrorString, True)
        End Try


    End Sub

    Private Sub LinkButtonClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim oWebButton As System.Windows.Forms.Button
        Dim nButtonNum As Integer
        Dim sErrorString As String

        sErrorString = String.Empty

        Try
            oWebButton = CType(sender, System.Windows.Forms.Button)

            nButtonNum = maoWebButtons.IndexOf(oWebButton)

            Try

                Dim sSym As String

                ' The symbol is adapted per site. For one host, "$" becomes "."; for the other,
                ' "." becomes "-" (ABC.D becomes ABC-D). Anything else just drops "$", so $ABC
                ' becomes ABC. The result replaces every {sym} in the template.
                If masWebLinks(nButtonNum).Contains("cnbc.com") Then
                    sSym = Replace(msSymbol, "$", ".") 'CNBC requires a period instead of $ in symbol to match
                ElseIf masWebLinks(nButtonNum).Contains("fool.com") Then
                    sSym = Replace(msSymbol, ".", "-") 'Goes to Money instead of Goes.To.Money
                Else
                    sSym = Replace(msSymbol, "$", "")
                End If
                ' Process.Start hands the finished address to the system's default handler.
                System.Diagnostics.Process.Start(Replace(masWebLinks(nButtonNum), "{sym}", sSym))
            Catch ex As Exception
                MsgBox(TL(ex.Message),
                       MsgBoxStyle.Exclamation,
                       TL("Broken Link"))
            End Try

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sErrorString)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sErrorString, True)
        End Try

    End Sub

    ''' <summary>
    ''' Deletion rewrites the settings as a compacted list. nConfigIndex starts at 0 and advances
    ''' only for kept entries. Deleting index 2 of 7 keeps 0 and 1 in place, moves 3–6 to 2–5, and
    ''' saves NumControls as 6. The old Label_6/Link_6 keys remain, but LoadButtons reads only keys
    ''' below NumControls.
    ''' </summary>
    Private Sub DeleteButtonClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim oDeleteButton As System.Windows.Forms.Button
        Dim nButtonNum As Integer
        Dim i As Integer
        Dim nConfigIndex As Integer
        Dim nLastButton As Integer
        Dim sErrorString As String

        sErrorString = String.Empty

        Try


            oDeleteButton = CType(sender, System.Windows.Forms.Button)

            nButtonNum = maoDeleteButtons.IndexOf(oDeleteButton)

            If MsgBox(TL("Are you sure you want to delete the Web Link '%1'?",
                         masWebLabels(nButtonNum)),
                     MsgBoxStyle.YesNo,
                     TL("Delete Research Link")) <> MsgBoxResult.Yes Then Exit Sub

            ' Read before any write. The loop runs over the old arrays, which stay unchanged until
            ' LoadButtons replaces them.
            nLastButton = masWebLabels.Length - 1
            goGlobals.goIni.SaveData(INI_SECT_WEB_CONTROLS, "NumControls", nLastButton)

            For i = 0 To nLastButton
                If i <> nButtonNum Then
                    goGlobals.goIni.SaveData(INI_SECT_WEB_CONTROLS, "Label_" & CStr(nConfigIndex), masWebLabels(i))
                    goGlobals.goIni.SaveData(INI_SECT_WEB_CONTROLS, "Link_" & CStr(nConfigIndex), masWebLinks(i))
                    nConfigIndex = nConfigIndex + 1
                End If
            Next i
            LoadButtons()


        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sErrorString)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sErrorString, True)
        End Try
    End Sub

    Private Sub EditLinkClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim oClickedEditLink As System.Windows.Forms.LinkLabel
        Dim oWebSourceForm As frmWebLink
        Dim nLinkNumber As Integer
        Dim sErrorString As String

        sErrorString = String.Empty

        Try

            oClickedEditLink = CType(sender, System.Windows.Forms.LinkLabel)
            oWebSourceForm = New frmWebLink
            nLinkNumber = maoEditLinks.IndexOf(oClickedEditLink)
            ' The saved values are read back from the arrays after the dialog returns. Any change
            ' written through those arguments is what gets persisted under the same index, before
            ' LoadButtons rebuilds the rows.
            If oWebSourceForm.ShowUI(masWebLabels(nLinkNumber), masWebLinks(nLinkNumber)) Then
                goGlobals.goIni.SaveData(INI_SECT_WEB_CONTROLS, "Label_" & CStr(nLinkNumber), masWebLabels(nLinkNumber))
                goGlobals.goIni.SaveData(INI_SECT_WEB_CONTROLS, "Link_" & CStr(nLinkNumber), masWebLinks(nLinkNumber))
                LoadButtons()
            End If
            oWebSourceForm.Dispose()

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sErrorString)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sErrorString, True)
        End Try
    End Sub

    ''' <summary>
    ''' Layout depends only on the current Width. Recomputing it keeps the button widths, and the
    ''' delete and edit columns, tracking the control's right edge.
    ''' </summary>
    Private Sub Me_Resize(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim sErrorString As String

        sErrorString = String.Empty

        Try

            DrawButtons()

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sErrorString)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sErrorString, True)
        End Try
    End Sub

    ''' <summary>
    ''' Clearing the flag lets the next rebuild start another download. Only a successful,
    ''' uncancelled download rebuilds the rows, and that rebuild shows the newly cached icon and may
    ''' start fetching the next missing host's icon.
    ''' </summary>
    Private Sub moIconClient_DownloadFileCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs) Handles moIconClient.DownloadFileCompleted

        Dim sErrorString As String

        sErrorString = String.Empty

        Try
            mbDownloadIcon = False
            If e.Error Is Nothing AndAlso Not e.Cancelled Then LoadButtons()
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sErrorString)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sErrorString, True)
        End Try


    End Sub

End Class
