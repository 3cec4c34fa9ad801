Option Explicit On

' The program's command line as /name [value] arguments: AddArgument declares a name, Parse reads the
' command line, Match tells whether a name was given (and its value).
Public Class CCommandLineArguments

    Private ReadOnly mcolKnown As New Dictionary(Of String, Boolean)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly mcolGiven As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    Public Sub AddArgument(ByVal sName As String, ByVal bTakesValue As Boolean)
        mcolKnown(sName) = bTakesValue
    End Sub

    ' False and the offending argument when one is not declared (bStrict).
    Public Function Parse(ByVal bStrict As Boolean, ByRef sInvalid As String, Optional ByVal asArgs() As String = Nothing) As Boolean
        If asArgs Is Nothing Then asArgs = Environment.GetCommandLineArgs().Skip(1).ToArray()
        mcolGiven.Clear()
        Dim i As Integer = 0
        Do While i < asArgs.Length
            Dim sArg As String = asArgs(i)
            Dim sName As String = sArg.TrimStart("/"c, "-"c)
            If sName = sArg OrElse Not mcolKnown.ContainsKey(sName) Then
                If bStrict Then sInvalid = sArg : Return False
            Else
                Dim sValue As String = ""
                If mcolKnown(sName) AndAlso i + 1 < asArgs.Length AndAlso Not asArgs(i + 1).StartsWith("/") Then i += 1 : sValue = asArgs(i)
                mcolGiven(sName) = sValue
            End If
            i += 1
        Loop
        sInvalid = ""
        Return True
    End Function

    Public Function Match(ByVal sName As String) As Boolean
        Return mcolGiven.ContainsKey(sName)
    End Function

    Public Function Match(ByVal sName As String, ByRef sValue As String) As Boolean
        Return mcolGiven.TryGetValue(sName, sValue)
    End Function

End Class
