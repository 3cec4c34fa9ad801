' Runs an exhaustive search that visits every combination of candidate strategies across the
' blocks, one combination per iteration. Initialize starts every block at index 0 and applies that
' combination. Each SelectNewBlocks call then advances the indexes like an odometer through
' IncrementBlocks, applies the result, and returns False once the combinations run out. Only the
' per-block indexes are saved to and reloaded from the ini file between iterations; strategy names
' and IDs are rebuilt from each block's asStrategy and asUniqueID arrays.
Option Strict Off
Option Explicit On


Public Class CMakerOptimizerExhaustive
    Inherits CMakerOptimizerBase

    ''' <summary>
    ''' Applies the all-zero index combination, so the first evaluated strategy exists before any
    ''' SelectNewBlocks call advances from it.
    ''' </summary>
    Public Overrides Sub Initialize(ByVal sStrategy As String, ByVal aoBlock() As CBlock, ByVal oStrategyMgr As OTVotingEngine2016.CStrategyManager)

        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Dim nBlock As Integer

            '
            'Start with the first index of all the strategies:
            '
            For nBlock = 0 To aoBlock.Length - 1
                aoBlock(nBlock).nCurrentIndex = 0
                aoBlock(nBlock).sCurrentStrategy = aoBlock(nBlock).asStrategy(aoBlock(nBlock).nCurrentIndex)
                aoBlock(nBlock).sCurrentUniqueID = aoBlock(nBlock).asUniqueID(aoBlock(nBlock).nCurrentIndex)
            Next nBlock

            '
            'Create a strategy with the blocks:
            '
            ApplyBlocks(sStrategy, aoBlock, oStrategyMgr, False)

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Sub

    ''' <summary>
    ''' The iteration number and permutation count are not used, because the order of visits depends
    ''' only on the current block indexes.
    ''' </summary>
    Public Overrides Function SelectNewBlocks(ByVal sStrategy As String, _
                                           ByVal aoBlock() As CBlock, _
                                           ByVal oStrategyMgr As OTVotingEngine2016.CStrategyManager, _
                                           ByVal nIteration As Integer, _
                                           ByVal dblPermutations As Double) As Boolean

        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Dim bOK As Boolean

            '
            'Increment the blocks, not to self-chrashing because we want the Exhaustive process to end 
            'when all strategies have been tried:
            '
            bOK = IncrementBlocks(aoBlock, 0)

            '
            'Create a strategy with the blocks:
            '
            ApplyBlocks(sStrategy, aoBlock, oStrategyMgr, False)

            ' False means every combination has been visited. ApplyBlocks above still runs in that
            ' case, using the block state IncrementBlocks left behind. If an exception is caught
            ' first, this line is skipped and the function returns its default of False, which
            ' also ends the search.
            SelectNewBlocks = bOK

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function

    Public Overrides Sub SetFitness(ByVal aoBlock() As CBlock, ByVal nIteration As Integer, ByVal oStatistics As CStatistics)

        Dim sNativeExceptionInfo As String = String.Empty

        Try

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Sub

    Public Overrides Sub LoadSettings(ByVal oIni As OTUtility2016.CIni, ByVal aoBlock() As CBlock, ByVal nIteration As Integer)

        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Dim nBlock As Integer

            ' Keys are built from the block's position, so a saved index belongs to whatever block
            ' sits at that position when loading. A missing key loads as 0.
            For nBlock = 0 To aoBlock.Length - 1
                '
                'Retriev the block current index:
                '
                aoBlock(nBlock).nCurrentIndex = oIni.LoadData("StrategMaker", "Block " & nBlock & " CurrentIndex", 0)
                'Be sure the current index is still within range of the available strategies:
                If aoBlock(nBlock).nCurrentIndex < aoBlock(nBlock).asStrategy.Length Then
                    ' When the stored index is outside asStrategy, the strategy and ID keep their
                    ' previous values while nCurrentIndex keeps the loaded value.
                    aoBlock(nBlock).sCurrentStrategy = aoBlock(nBlock).asStrategy(aoBlock(nBlock).nCurrentIndex)
                    aoBlock(nBlock).sCurrentUniqueID = aoBlock(nBlock).asUniqueID(aoBlock(nBlock).nCurrentIndex)
                End If
            Next nBlock

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Sub

    Public Overrides Sub SaveSettings(ByVal oIni As OTUtility2016.CIni, ByVal aoBlock() As CBlock, ByVal nIteration As Integer)

        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Dim nBlock As Integer

            ' Only indexes are written; LoadSettings derives the strategy and unique ID from them.
            For nBlock = 0 To aoBlock.Length - 1
                '
                'Save the current indexes, so the next iteration knows what they are:
                '
                oIni.SaveData("StrategMaker", "Block " & nBlock & " CurrentIndex", aoBlock(nBlock).nCurrentIndex)
            Next nBlock

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Sub


    ''' <summary>
    ''' Advances block 0 fastest and carries into higher blocks when a block passes NumSteps. For
    ''' example, with two blocks of 3 and 2 steps, Initialize gives (0,0). Successive calls then
    ''' give (1,0), (2,0), (0,1), (1,1) and (2,1), all returning True. The next call resets block 0
    ''' to 0, pushes block 1 to 2, which is not less than 2, and returns False.
    ''' </summary>
    Private Function IncrementBlocks(ByVal aoBlock() As CBlock, ByVal nIndex As Integer) As Boolean

        ' An empty block array reports no further combinations at once.
        If aoBlock.Length <= 0 Then Return False

        'Bump the current strategy:
        aoBlock(nIndex).nCurrentIndex += 1

        'See if we have went out of range for this item:
        If aoBlock(nIndex).nCurrentIndex >= aoBlock(nIndex).NumSteps() Then
            ' Only a block with a higher neighbour wraps back to 0. The last block is left at
            ' NumSteps with its current strategy unchanged when the search ends.
            If (nIndex + 1) < aoBlock.Length Then
                'Reset the current index so that getCurrentStrategy returns the first item
                'again until the next block gets incremented
                aoBlock(nIndex).nCurrentIndex = 0
                ' The strategy and ID must be refreshed here, because ApplyBlocks reads them and
                ' not the index.
                aoBlock(nIndex).sCurrentStrategy = aoBlock(nIndex).asStrategy(aoBlock(nIndex).nCurrentIndex)
                aoBlock(nIndex).sCurrentUniqueID = aoBlock(nIndex).asUniqueID(aoBlock(nIndex).nCurrentIndex)
                'Increment the next one:
                Return IncrementBlocks(aoBlock, nIndex + 1)
            Else
                'We ran out of permutations
                Return False
            End If
        Else
            aoBlock(nIndex).sCurrentStrategy = aoBlock(nIndex).asStrategy(aoBlock(nIndex).nCurrentIndex)
            aoBlock(nIndex).sCurrentUniqueID = aoBlock(nIndex).asUniqueID(aoBlock(nIndex).nCurrentIndex)
            Return True
        End If

    End Function

End Class
