' Defines what a parameter optimizer must provide and turns a parameter list into the nested,
' case-insensitive lists the strategy manager takes. ApplyParameters starts one tree per call,
' hands each non-timeframe parameter to AddParameterValue, which walks its name path one level per
' recursive call, and then passes the tree to SetParameters. Only exceptions for which
' FilterNativeException returns True are caught and logged; others reach the caller.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports DrasaDex.modOTError

Public MustInherit Class COptimizerBase

    Public MustOverride Sub Initialize(ByVal aoParam() As CParam, ByVal oStrategyMgr As OTVotingEngine2016.CStrategyManager)
    Public MustOverride Function SelectNewParameters(ByVal aoParam() As CParam, ByVal oStrategyMgr As OTVotingEngine2016.CStrategyManager, ByVal nIteration As Integer, ByVal dblPermutations As Double) As Boolean
    Public MustOverride Sub SetFitness(ByVal aoParam() As CParam, ByVal nIteration As Integer, ByVal oStatistics As CStatistics)
    Public MustOverride Sub LoadSettings(ByVal oIni As OTUtility2016.CIni, ByVal aoParam() As CParam, ByVal nIteration As Integer)
    Public MustOverride Sub SaveSettings(ByVal oIni As OTUtility2016.CIni, ByVal aoParam() As CParam, ByVal nIteration As Integer)

    Public Shared Sub ApplyParameters(ByVal aoParam() As CParam, ByVal oStrategyMgr As OTVotingEngine2016.CStrategyManager)
        Dim sMsg As String = String.Empty
        Try
            ' Keys compare case-insensitively, so names differing only in case land in the same
            ' entry.
            Dim colList As New SortedList(New System.Collections.CaseInsensitiveComparer)

            Dim nParam As Integer
            For nParam = 0 To aoParam.Length - 1 Step 1
                With aoParam(nParam)
                    If Not .bTimeframe Then
                        AddParameterValue(colList, aoParam(nParam), 0)
                    End If
                End With
            Next

            oStrategyMgr.SetParameters(colList)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMsg, False)
        End Try
    End Sub

    ''' <summary>
    ''' Adds one value along the path asParam(nStart) onward: each level but the last gets or makes
    ''' a sub-list, and the last name holds fValue. For asParam "A", "B", "C" with value 2, the list
    ''' gets A, B inside it, then C = 2. A name already present at the last level keeps its first
    ''' value.
    ''' </summary>
    Public Shared Sub AddParameterValue(ByVal colList As SortedList, ByVal tParam As CParam, ByVal nStart As Integer)
        Dim sMsg As String = String.Empty
        Try
            Dim colParam As SortedList

            If nStart = tParam.asParam.Length - 1 Then
                If Not colList.Contains(tParam.asParam(tParam.asParam.Length - 1)) Then
                    colList.Add(tParam.asParam(tParam.asParam.Length - 1), tParam.fValue)
                End If
            Else
                If colList.ContainsKey(tParam.asParam(nStart)) Then
                    colParam = colList.Item(tParam.asParam(nStart))
                Else
                    colParam = New SortedList(New System.Collections.CaseInsensitiveComparer)
                    colList.Add(tParam.asParam(nStart), colParam)
                End If

                If nStart < tParam.asParam.Length - 1 Then
                    AddParameterValue(colParam, tParam, nStart + 1)
                End If
            End If
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMsg, False)
        End Try
    End Sub

End Class
