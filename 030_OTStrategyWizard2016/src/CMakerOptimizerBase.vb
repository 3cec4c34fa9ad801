' Abstract base for optimizers that decide, on each iteration, which candidate strategy every
' block uses, and then push that choice into the strategy manager. A derived class sets each
' block's current strategy, unique ID and index in Initialize, SelectNewBlocks and LoadSettings.
' It then calls the shared ApplyBlocks, which reads those fields back and hands them to SetBlocks.
' SaveSettings and LoadSettings carry the block state from one iteration to the next through an
' ini file.
Imports OTVotingEngine2016
Imports OTUtility2016
Public MustInherit Class CMakerOptimizerBase
    Public MustOverride Sub Initialize(ByVal sStrategy As String, ByVal aoBlock() As CBlock, ByVal oStrategyMgr As CStrategyManager)
    Public MustOverride Function SelectNewBlocks(ByVal sStrategy As String, _
                                                 ByVal aoBlock() As CBlock, _
                                                 ByVal oStrategyMgr As CStrategyManager, _
                                                 ByVal nIteration As Integer, _
                                                 ByVal dblPermutations As Double) As Boolean
    Public MustOverride Sub SetFitness(ByVal aoBlock() As CBlock, ByVal nIteration As Integer, ByVal oStatistics As CStatistics)
    Public MustOverride Sub LoadSettings(ByVal oIni As OTUtility2016.CIni, ByVal aoBlock() As CBlock, ByVal nIteration As Integer)
    Public MustOverride Sub SaveSettings(ByVal oIni As OTUtility2016.CIni, ByVal aoBlock() As CBlock, ByVal nIteration As Integer)

    ''' <summary>
    ''' Builds three parallel arrays in block order, so that position n in each one describes
    ''' aoBlock(n), and passes them to SetBlocks in one call.
    ''' </summary>
    Public Shared Sub ApplyBlocks(ByVal sStrategy As String, ByVal aoBlock() As CBlock, ByVal oStrategyMgr As OTVotingEngine2016.CStrategyManager, ByVal bSaveSettings As Boolean)

        Dim sNativeExceptionInfo As String = String.Empty

        Try
            ' The upper bound is Length - 1, so an empty block array gives zero-length arrays
            ' rather than failing here.
            Dim asStrategy(aoBlock.Length - 1) As String
            Dim asType() As String
            Dim sID(aoBlock.Length - 1) As String
            ReDim asType(aoBlock.Length - 1)
            '
            'Fill our array with the block's next strategy and type:
            '
            Dim nBlock As Integer
            For nBlock = 0 To aoBlock.Length - 1
                With aoBlock(nBlock)
                    'Select the next strategy from our curve:
                    asStrategy(nBlock) = .sCurrentStrategy
                    sID(nBlock) = .sCurrentUniqueID
                    asType(nBlock) = .sType
                End With
            Next nBlock

            '
            'Create the VB Strategy
            '
            oStrategyMgr.SetBlocks(sStrategy, asType, asStrategy, sID, 0, bSaveSettings)

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            ' This handler runs only when FilterNativeException accepts the exception in the When
            ' filter, which also fills sNativeExceptionInfo. Any other exception propagates to the
            ' caller.
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Sub
End Class
