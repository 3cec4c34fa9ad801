Option Strict On
Option Explicit On

Imports System.IO

''' <summary>
''' Reads and writes INI files ("[Section]" lines followed by "Key=Value" lines). Section and key
''' names are matched without regard to case; a missing file or section reads as empty.
''' </summary>
Public Class CIni

    ''' <summary>
    ''' All entries of the section, sorted by key; a key given without "=" gets sDefault.
    ''' </summary>
    Public Shared Function LoadSectionFromIni(ByVal sFile As String, ByVal sSection As String, ByVal sDefault As String) As SortedList
        Dim oList As New SortedList
        Dim bInSection As Boolean = False

        If Not File.Exists(sFile) Then Return oList

        For Each sLine As String In File.ReadAllLines(sFile)
            sLine = sLine.Trim
            If sLine.StartsWith("[") AndAlso sLine.EndsWith("]") Then
                bInSection = String.Equals(sLine.Substring(1, sLine.Length - 2).Trim, sSection, StringComparison.OrdinalIgnoreCase)
            ElseIf bInSection AndAlso sLine <> "" AndAlso Not sLine.StartsWith(";") Then
                Dim nPos As Integer = sLine.IndexOf("="c)
                Dim sKey As String = If(nPos < 0, sLine, sLine.Substring(0, nPos).Trim)
                If Not oList.ContainsKey(sKey) Then
                    oList.Add(sKey, If(nPos < 0, sDefault, sLine.Substring(nPos + 1).Trim))
                End If
            End If
        Next

        Return oList
    End Function

    Public Shared Function LoadStringFromIni(ByVal sFile As String, ByVal sSection As String, ByVal sKey As String, ByVal sDefault As String) As String
        For Each oEntry As DictionaryEntry In LoadSectionFromIni(sFile, sSection, "")
            If String.Equals(CStr(oEntry.Key), sKey, StringComparison.OrdinalIgnoreCase) Then Return CStr(oEntry.Value)
        Next
        Return sDefault
    End Function

    ''' <summary>
    ''' Sets the key's value, adding the key (and the section, and the file) where missing.
    ''' </summary>
    Public Shared Sub SaveStringToIni(ByVal sFile As String, ByVal sSection As String, ByVal sKey As String, ByVal sValue As String)
        Dim colLines As New List(Of String)
        Dim nSection As Integer = -1
        Dim nInsert As Integer = -1

        If File.Exists(sFile) Then colLines.AddRange(File.ReadAllLines(sFile))

        For nIndex As Integer = 0 To colLines.Count - 1
            Dim sLine As String = colLines(nIndex).Trim
            If sLine.StartsWith("[") AndAlso sLine.EndsWith("]") Then
                If nSection >= 0 Then Exit For
                If String.Equals(sLine.Substring(1, sLine.Length - 2).Trim, sSection, StringComparison.OrdinalIgnoreCase) Then
                    nSection = nIndex
                    nInsert = nIndex + 1
                End If
            ElseIf nSection >= 0 AndAlso sLine <> "" Then
                Dim nPos As Integer = sLine.IndexOf("="c)
                If String.Equals(If(nPos < 0, sLine, sLine.Substring(0, nPos).Trim), sKey, StringComparison.OrdinalIgnoreCase) Then
                    colLines(nIndex) = sKey & "=" & sValue
                    File.WriteAllLines(sFile, colLines)
                    Exit Sub
                End If
                nInsert = nIndex + 1
            End If
        Next

        If nSection < 0 Then
            colLines.Add("[" & sSection & "]")
            nInsert = colLines.Count
        End If
        colLines.Insert(nInsert, sKey & "=" & sValue)
        File.WriteAllLines(sFile, colLines)
    End Sub

End Class
