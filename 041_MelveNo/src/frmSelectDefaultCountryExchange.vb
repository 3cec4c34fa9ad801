Imports OTUtility2016
Imports DrasaDex.modOTError
Imports OTExchangeMgr2016
Imports System.IO
Imports System.Linq
Imports System.Runtime.InteropServices

''' <summary>
''' COM clients find this class by these class and interface GUIDs, so changing them breaks existing
''' registrations.
''' </summary>
<ComClass("222F6D36-E14C-4C11-BD95-E4DDB7E918D5", "BD731941-1315-481C-BB74-A165B02FEDC4")> _
Public Class frmSelectDefaultCountryExchange

    Private Const msSymbolsDBSubDir As String = "\SymbolsDB\"
    Private Const msSymbolsDBName As String = "Symbols32.mdb"

    ''' <summary>
    ''' The ByRef values come in as the preselection and go out as the choice. Returns True only
    ''' when the user presses OK; otherwise the arguments stay unchanged.
    ''' </summary>
    Public Function ShowForm(ByRef sCountry As String, ByRef sExchange As String, ByRef sCountryDB As String) As Boolean

        Dim oSelExchange As ListItem
        Dim i As Integer, sCountrySymbDir As String
        Dim sExchCCode() As String
        Dim sEnumExchangeCountries As String

        'ithe set if it is filtering the native exception, if it is
        'a NON-Native exception, this variable will be empty, when
        'we log the error, if the variable is NOT empty, we will
        'append the native exception information/stacktrace
        Dim sNativeExceptionInfoStackTrace As String = String.Empty

        Try

            cmbCountry.Items.Clear()
            cmbExchange.Items.Clear()

            'Get all the country database folders available
            'under the app dir
            sCountrySymbDir = Dir$(AppPath & "\SymbolsDB\*", FileAttribute.Directory)

            Do While (Len(sCountrySymbDir))
                If (sCountrySymbDir <> ".") And (sCountrySymbDir <> "..") Then

                    'we assume that the database folder are only 2 characters
                    If Len(sCountrySymbDir) = 2 Then

                        'we just want the directories now
                        If (SafeGetAttr(AppPath & msSymbolsDBSubDir & sCountrySymbDir) And FileAttribute.Directory) = FileAttribute.Directory Then
                            cmbCountry.Items.Add(sCountrySymbDir)
                        End If

                    End If

                End If
                ' Dir$ with no argument continues the enumeration started above.
                sCountrySymbDir = Dir$()
            Loop

            'add our hard coded/default database folder
            'added to the combo list
            cmbCountry.Items.Add("US")

            For i = 0 To cmbCountry.Items.Count - 1
                ' An empty database name preselects "US"; otherwise the match ignores case.
                If (sCountryDB = String.Empty) AndAlso CStr(cmbCountry.Items(i)) = "US" Then
                    'do nothing
                ElseIf StrComp(CStr(cmbCountry.Items(i)), sCountryDB, CompareMethod.Text) <> 0 Then
                    Continue For
                End If

                cmbCountry.SelectedIndex = i
                Exit For

            Next

            ' When nothing matches, fall back to the first entry. "US" is always added, so this
            ' list is never empty.
            If cmbCountry.SelectedIndex < 0 Then
                cmbCountry.SelectedIndex = 0
            End If

            'Get the list of country name and exchanges
            For Each sEnumExchangeCountries In CType(goTradePeriodMgr, CTradePeriodMgr).ExchangesCountriesList
                'format is country|exchange
                sExchCCode = sEnumExchangeCountries.Split("|")
                ' The caption shows only the exchange part. The full string is kept as data so the
                ' country can be recovered after the dialog closes.
                cmbExchange.Items.Add(New ListItem(sEnumExchangeCountries, sExchCCode(1)))
            Next

            For i = 0 To cmbExchange.Items.Count - 1
                oSelExchange = cmbExchange.Items(i)

                ' An empty exchange preselects "NASDAQ"; otherwise the match ignores case.
                If (sExchange = String.Empty) AndAlso oSelExchange.sCaption = "NASDAQ" Then
                    'do nothing
                ElseIf StrComp(oSelExchange.sCaption, sExchange, CompareMethod.Text) <> 0 Then
                    Continue For
                End If

                cmbExchange.SelectedIndex = i
                Exit For

            Next

            If cmbExchange.SelectedIndex < 0 Then
                cmbExchange.SelectedIndex = 0
            End If

            If Me.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Function

            oSelExchange = cmbExchange.SelectedItem
            ' The item data holds the whole "country|exchange" string, so index 0 is the country
            ' and index 1 the exchange.
            sExchCCode = CStr(oSelExchange.oData).Split("|")

            'country
            sCountry = sExchCCode(0)

            'exchange
            sExchange = sExchCCode(1)

            sCountryDB = cmbCountry.Text

            Return True

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNativeExceptionInfoStackTrace)
            'IT MUST BE IN THIS FORMAT AND EXACTLY LIKE THIS
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeExceptionInfoStackTrace, False)
        End Try

    End Function

    ''' <summary>
    ''' Any error yields Normal, so a path that cannot be read is not treated as a directory.
    ''' </summary>
    Private Function SafeGetAttr(ByVal sPath As String) As FileAttribute
        On Error Resume Next
        SafeGetAttr = FileAttribute.Normal
        SafeGetAttr = FileSystem.GetAttr(sPath)
        Err.Clear()
    End Function
End Class
