Imports DrasaDex
Imports OTUtility2016

Public Class CQuickStart

    ''' <summary>
    ''' Joined directly onto AppPath, so the constant carries its own leading separator.
    ''' </summary>
    Private Const QUICKSTARTEXE As String = "\Tutorials\Intro.exe"
    ''' <summary>
    ''' Key in the General section of the ini. True means the user is asked about the introduction.
    ''' </summary>
    Private Const QUICKSTARTINIITEM As String = "DisplayQuickStart"

    ''' <summary>
    ''' Does nothing when the executable is missing.
    ''' </summary>
    Public Shared Sub DisplayQuickStart()
        'Date: 1.2.2008
        'Vers: 1.0.1697.0
        'Chng: Created function
        'Dscr: Run the quick start file

        Dim sError As String
        sError = String.Empty

        Try
            Try
                Dim sFile As String
                sFile = AppPath & QUICKSTARTEXE
                ' Shell with Wait False returns without waiting for the tutorial to exit.
                If FileExists(sFile) Then Shell(sFile, AppWinStyle.NormalFocus, False)

            Catch ex As Exception
                ' The inner handler logs any launch failure and swallows it.
                Log("DisplayQuickStart: " & ex.Message)
            End Try
            Exit Sub

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
        End Try
    End Sub


    ''' <summary>
    ''' Returns True only when the user answers Yes. When the ini flag is False, or missing and
    ''' defaulting to True is overridden, no dialog appears and False is returned.
    ''' </summary>
    Public Shared Function GetDisplayQuickStart() As Boolean


        'Date: 9.2.2013
        'Vers: 3.1.0.5
        'Chng: Extensively rewrote to use the enhanced dialog rather than the VB inputbox function
        'Dscr: Function to display a message asking if the user wants to see the quickstart.  Uses the Ini to flag.

        Dim sError As String
        sError = String.Empty
        Dim bDontShowAgain As Boolean

        Try
            Dim nResult As frmMsgBoxDontShowAgain.enumQuestionResult
            Dim oDialog As frmMsgBoxDontShowAgain

            oDialog = New frmMsgBoxDontShowAgain()
            Try

            If goGlobals.goIni.LoadData("General", QUICKSTARTINIITEM, True) Then
                'Q: always display quick start? - display it asking for don't show again
                Call oDialog.Initialize(TL("View Introduction?"), _
                        TL("Would you like to view an Introduction to OmniTrader?"), _
                        TL("Don't ask me again"), _
                        False, _
                        frmMsgBoxDontShowAgain.enumQuestionStyle.enuYesNoCancel)

                nResult = oDialog.ShowMessage(bDontShowAgain)
                'save the new value in the ini
                With goGlobals.goIni
                    ' Cancel leaves the ini unchanged, so the question is asked again next time.
                    ' Yes or No with "Don't ask me again" ticked stores False and stops further
                    ' prompts.
                    If nResult <> frmMsgBoxDontShowAgain.enumQuestionResult.enuCancel Then
                        Call .SaveData("General", QUICKSTARTINIITEM, Not bDontShowAgain)
                    End If
                End With
                GetDisplayQuickStart = (nResult = frmMsgBoxDontShowAgain.enumQuestionResult.enuYes)

            End If
            Finally
                oDialog.Dispose()
            End Try

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
        End Try
    End Function
End Class
