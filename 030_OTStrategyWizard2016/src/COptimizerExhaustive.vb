' Steps through every combination of parameter values like an odometer. Initialize puts each
' parameter on step 0. Each SelectNewParameters call advances parameter 0 by one step through
' IncrementParam, carrying into the next parameter when one passes its last step. ApplyParameters
' then hands the values to the strategy manager. The position is held only in each parameter's
' nMultiplier, which SaveSettings writes and LoadSettings reads back, so a run can resume on the
' same combination. The order never depends on results, so SetFitness records nothing.
Imports DrasaDex

Public Class COptimizerExhaustive
    Inherits COptimizerBase

    ''' <summary>
    ''' Step 0 is fMin, or for a custom parameter the first entry of its comma-separated list, set
    ''' before the first run.
    ''' </summary>
    Public Overrides Sub Initialize(aoParam() As CParam, oStrategyMgr As OTVotingEngine2016.CStrategyManager)
        Dim sProjectStack As String = String.Empty

        Try

            Dim i As Integer

            For i = 0 To aoParam.Length - 1
                aoParam(i).nMultiplier = 0
                If aoParam(i).nMethod = enuOptimizationMethod.enuCustom Then
                    aoParam(i).fValue = CSng(aoParam(i).sCustomValues.Split(",")(0))
                Else
                    aoParam(i).fValue = aoParam(i).fMin
                End If
            Next i

            'Apply user parameters...
            ApplyParameters(aoParam, oStrategyMgr)

        Catch ex As System.Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sProjectStack)

            ' An exception the filter accepts is logged and not rethrown, so the caller carries on
            ' with whatever values were already set.
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProjectStack, False)

        End Try
    End Sub

    ''' <summary>
    ''' Initialize gives the first combination. With two parameters of NumSteps 1, the next calls
    ''' give (1,0), (0,1), (1,1), and the fourth returns False, so the search covers (NumSteps+1)
    ''' squared combinations. A caught exception leaves the result at its default False.
    ''' </summary>
    Public Overrides Function SelectNewParameters(aoParam() As CParam, oStrategyMgr As OTVotingEngine2016.CStrategyManager, nIteration As Integer, ByVal dblPermutations As Double) As Boolean
        Dim sProjectStack As String = String.Empty

        Try

            'Increment the value of the lowest parameter by one step.
            'If the value exceeds the maximum then set the value to the minimum and increment the next parameter.
            'Repeat until the next not exhausted parameter is incremented.

            Dim bResult As Boolean = IncrementParam(aoParam, 0)

            'Apply user parameters...
            ApplyParameters(aoParam, oStrategyMgr)

            ' ApplyParameters has already run, even on a False result, with the end-of-search
            ' values IncrementParam leaves behind.
            SelectNewParameters = bResult

        Catch ex As System.Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sProjectStack)

            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProjectStack, False)

        End Try
    End Function

    ''' <summary>
    ''' The exhaustive order does not depend on results, so the fitness is not kept.
    ''' </summary>
    Public Overrides Sub SetFitness(aoParam() As CParam, nIteration As Integer, oStatistics As CStatistics)
        Dim sProjectStack As String = String.Empty

        Try

            'Nothing for this technique...
        Catch ex As System.Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sProjectStack)

            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProjectStack, False)

        End Try
    End Sub

    Public Overrides Sub LoadSettings(oIni As OTUtility2016.CIni, aoParam() As CParam, nIteration As Integer)
        Dim sProjectStack As String = String.Empty

        Try

            Dim i As Integer

            If aoParam Is Nothing Then Exit Sub
            For i = 0 To aoParam.Length - 1
                ' A missing key loads as 0, the first step. The value is rebuilt from the step,
                ' e.g. fMin 10, fIncrement 5, multiplier 3 gives 25; for a custom list that number
                ' picks the list entry, as in IncrementParam.
                aoParam(i).nMultiplier = oIni.LoadData("Strategy Wizard", "Param " & i & " Multiplier", 0)
                aoParam(i).fValue = aoParam(i).fMin + aoParam(i).fIncrement * aoParam(i).nMultiplier
                If aoParam(i).nMethod = enuOptimizationMethod.enuCustom Then aoParam(i).fValue = CSng(aoParam(i).sCustomValues.Split(",".ToCharArray())(CInt(aoParam(i).fValue)))
            Next i

        Catch ex As System.Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sProjectStack)

            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProjectStack, False)

        End Try
    End Sub

    ''' <summary>
    ''' Only the step numbers are written; LoadSettings rebuilds the values from them.
    ''' </summary>
    Public Overrides Sub SaveSettings(oIni As OTUtility2016.CIni, aoParam() As CParam, nIteration As Integer)
        Dim sProjectStack As String = String.Empty

        Try

            Dim i As Integer

            For i = 0 To aoParam.Length - 1
                oIni.SaveData("Strategy Wizard", "Param " & i & " Multiplier", aoParam(i).nMultiplier)
            Next i
        Catch ex As System.Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sProjectStack)

            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProjectStack, False)

        End Try
    End Sub

    ''' <summary>
    ''' Adds one step to parameter nIndex, and steps run from 0 to NumSteps inclusive. Past NumSteps
    ''' the parameter resets to step 0 and the step carries into nIndex + 1 by recursion. Returns
    ''' False for an empty array or when the carry runs off the last parameter. That parameter then
    ''' keeps multiplier NumSteps + 1, and unless it is custom its value is fMin + (NumSteps + 1) *
    ''' fIncrement.
    ''' </summary>
    Private Function IncrementParam(aoParam() As CParam, nIndex As Integer) As Boolean
        Dim fValue As Single

        If aoParam.Length <= 0 Then
            IncrementParam = False
            Exit Function
        End If

        aoParam(nIndex).nMultiplier += 1
        fValue = aoParam(nIndex).fMin + aoParam(nIndex).fIncrement * aoParam(nIndex).nMultiplier

        If aoParam(nIndex).nMethod = enuOptimizationMethod.enuCustom Then
            ' Past the list's end the carry below moves on to the next parameter.
            If CInt(fValue) < aoParam(nIndex).sCustomValues.Split(",".ToCharArray()).Length Then
                aoParam(nIndex).fValue = CSng(aoParam(nIndex).sCustomValues.Split(",".ToCharArray())(CInt(fValue)))
            End If
        Else
            aoParam(nIndex).fValue = fValue
        End If

        ' The value written above for an overflowed step is replaced by step 0 on reset, except on
        ' the last parameter.
        If aoParam(nIndex).nMultiplier > aoParam(nIndex).NumSteps Then
            If nIndex + 1 < aoParam.Length Then
                'Reset the current point and increment the next parameter.
                aoParam(nIndex).nMultiplier = 0
                fValue = aoParam(nIndex).fMin + aoParam(nIndex).fIncrement * aoParam(nIndex).nMultiplier
                If aoParam(nIndex).nMethod = enuOptimizationMethod.enuCustom Then
                    aoParam(nIndex).fValue = CSng(aoParam(nIndex).sCustomValues.Split(",".ToCharArray())(CInt(fValue)))
                Else
                    aoParam(nIndex).fValue = fValue
                End If
                'Recursively call this function.
                IncrementParam = IncrementParam(aoParam, nIndex + 1)
                Exit Function
            Else
                'All parameters have been exhausted.
                IncrementParam = False
                Exit Function
            End If
        End If

        IncrementParam = True
    End Function
End Class
