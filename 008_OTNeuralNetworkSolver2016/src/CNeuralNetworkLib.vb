Option Strict On
Option Explicit On

' The neural-network solver library: error logging set-up like the other libraries, and a
' feed-forward network (one hidden layer, sigmoid units) trained by back-propagation on the
' samples the caller gives and run on new inputs.
Public Class CNeuralNetworkLib

    ''' <summary>
    ''' Weights of the two layers, Nothing until Train has run; each has one extra row for the bias,
    ''' so mafW1 is (inputs + 1) by hidden and mafW2 is (hidden + 1) by outputs.
    ''' </summary>
    Private mafW1(,) As Double, mafW2(,) As Double
    ''' <summary>
    ''' Layer sizes from the last Train call; Forward reads them to index the weight arrays.
    ''' </summary>
    Private mnInputs As Integer, mnHidden As Integer, mnOutputs As Integer

    ''' <summary>
    ''' These error members pass straight on to DrasaDex.modOTError, so the log and filters belong
    ''' to that module, not to this object.
    ''' </summary>
    Public Sub InitError(ByVal sPath As String, ByVal sLogFileName As String)
        DrasaDex.modOTError.InitError(sPath, sLogFileName)
    End Sub

    Public Function ErrorOccurred() As Boolean
        Return DrasaDex.modOTError.ErrorOccurred()
    End Function

    Public Sub ResetError()
        DrasaDex.modOTError.ResetError()
    End Sub

    Public Sub AddFilterException(ByVal sExceptionTypeName As String)
        DrasaDex.modOTError.AddFilterException(sExceptionTypeName)
    End Sub

    Public Sub AddFilterException(ByVal sExceptionTypeName As String, ByVal nErrorNr As Integer)
        DrasaDex.modOTError.AddFilterException(sExceptionTypeName, nErrorNr)
    End Sub

    ' Trains on afInputs(sample, input) -> afTargets(sample, output) (targets in 0..1) for nEpochs
    ' passes; returns the mean squared error of the last pass.
    Public Function Train(ByVal afInputs(,) As Double, ByVal afTargets(,) As Double, ByVal nHidden As Integer, ByVal nEpochs As Integer, Optional ByVal dLearningRate As Double = 0.5, Optional ByVal nSeed As Integer = 1) As Double
        ' A fixed seed gives the same starting weights, so the same samples and settings return
        ' the same error.
        Dim oRnd As New Random(nSeed)
        Dim nSamples As Integer = afInputs.GetLength(0)
        Dim dError As Double
        mnInputs = afInputs.GetLength(1) : mnHidden = nHidden : mnOutputs = afTargets.GetLength(1)
        ' Upper bounds, not sizes: row mnInputs of mafW1 and row mnHidden of mafW2 are the bias
        ' rows. Each call replaces the previous network.
        ReDim mafW1(mnInputs, mnHidden - 1) : ReDim mafW2(mnHidden, mnOutputs - 1)
        For i As Integer = 0 To mnInputs : For h As Integer = 0 To mnHidden - 1 : mafW1(i, h) = oRnd.NextDouble() * 2 - 1 : Next : Next
        For h As Integer = 0 To mnHidden : For o As Integer = 0 To mnOutputs - 1 : mafW2(h, o) = oRnd.NextDouble() * 2 - 1 : Next : Next
        ' Weights change after every sample, not once per pass.
        For nEpoch As Integer = 1 To nEpochs
            dError = 0
            For s As Integer = 0 To nSamples - 1
                Dim afIn(mnInputs - 1) As Double
                For i As Integer = 0 To mnInputs - 1 : afIn(i) = afInputs(s, i) : Next
                Dim afHidden() As Double = Nothing
                Dim afOut() As Double = Forward(afIn, afHidden)
                Dim afDeltaOut(mnOutputs - 1) As Double
                For o As Integer = 0 To mnOutputs - 1
                    Dim dDiff As Double = afTargets(s, o) - afOut(o)
                    dError += dDiff * dDiff
                    ' Output delta is the error times the sigmoid's slope out*(1-out); target 1
                    ' and output 0.8 give 0.2 * 0.8 * 0.2 = 0.032.
                    afDeltaOut(o) = dDiff * afOut(o) * (1 - afOut(o))
                Next
                ' Hidden deltas must come before the loop below changes mafW2, because they go
                ' back through the weights the sample was run with.
                For h As Integer = 0 To mnHidden - 1
                    Dim dSum As Double = 0
                    For o As Integer = 0 To mnOutputs - 1 : dSum += afDeltaOut(o) * mafW2(h, o) : Next
                    Dim dDelta As Double = dSum * afHidden(h) * (1 - afHidden(h))
                    For i As Integer = 0 To mnInputs - 1 : mafW1(i, h) += dLearningRate * dDelta * afIn(i) : Next
                    mafW1(mnInputs, h) += dLearningRate * dDelta
                Next
                For o As Integer = 0 To mnOutputs - 1
                    For h As Integer = 0 To mnHidden - 1 : mafW2(h, o) += dLearningRate * afDeltaOut(o) * afHidden(h) : Next
                    mafW2(mnHidden, o) += dLearningRate * afDeltaOut(o)
                Next
            Next
            ' Mean over samples and outputs: two samples, one output, errors 0.5 and -0.5 give
            ' (0.25 + 0.25) / 2 = 0.25. With nEpochs 0 the result is 0.
            dError /= nSamples * mnOutputs
        Next
        Return dError
    End Function

    ' The trained network's outputs for one input row.
    Public Function Run(ByVal afInput() As Double) As Double()
        ' Input rows need at least as many values as the training rows had; Forward ignores any
        ' extra values.
        If mafW1 Is Nothing Then Throw New InvalidOperationException("The network is not trained.")
        Return Forward(afInput, Nothing)
    End Function

    ''' <summary>
    ''' Fills afHidden with the hidden activations for Train's back-propagation; Run passes Nothing
    ''' because it needs only the outputs.
    ''' </summary>
    Private Function Forward(ByVal afIn() As Double, ByRef afHidden() As Double) As Double()
        ReDim afHidden(mnHidden - 1)
        Dim afOut(mnOutputs - 1) As Double
        For h As Integer = 0 To mnHidden - 1
            Dim dSum As Double = mafW1(mnInputs, h)
            For i As Integer = 0 To mnInputs - 1 : dSum += afIn(i) * mafW1(i, h) : Next
            afHidden(h) = Sigmoid(dSum)
        Next
        For o As Integer = 0 To mnOutputs - 1
            Dim dSum As Double = mafW2(mnHidden, o)
            For h As Integer = 0 To mnHidden - 1 : dSum += afHidden(h) * mafW2(h, o) : Next
            afOut(o) = Sigmoid(dSum)
        Next
        Return afOut
    End Function

    Private Shared Function Sigmoid(ByVal x As Double) As Double
        ' Maps any sum into 0..1, and 0 gives 0.5. A large negative sum makes Exp overflow to
        ' infinity, so the result is 0 and no error is raised.
        Return 1 / (1 + Math.Exp(-x))
    End Function

End Class
