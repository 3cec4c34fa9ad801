Option Strict On
Option Explicit On

''' <summary>
''' Module for Control Tower interactions with this library.
''' </summary>
Friend Module modMain
    
    ''' <summary>
    ''' Name of the Control Tower Project that this .dll is a part of.
    ''' </summary>
    ''' <remarks>Used in error messages to help the user</remarks>
    Friend Const PROJECT_NAME As String = "Neural Network Solver"

    ''' <summary>
    ''' Short name of the Control Tower Project that this .dll is a part of.
    ''' </summary>
    ''' <remarks>Used to name the Application Name and any System objects</remarks>
    Friend Const PROJECT_NAME_SHORT As String = "NeuralNetworkSolver"

    ''' <summary>
    ''' Namespace of the Control Tower Project that this .dll is a part of.
    ''' </summary>
    ''' <remarks>Used to identify object origin</remarks>
    Friend Const PROJECT_NAMESPACE As String = "OTNeuralNetworkSolver2016"

    ''' <summary>
    ''' Full path to the strong name key file used for the Control Tower Project
    ''' </summary>
    Friend Const PROJECT_ASSEMBLY_KEY As String = "X:\VB60\Dlls\NeuralNetworkSolver.snk"

End Module
