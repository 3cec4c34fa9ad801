''' <summary>
''' Defines Friend constants that name the project in long, short and namespace forms, plus the path
''' to its strong-name key file.
''' </summary>
Friend Module modMain

    Friend Const PROJECT_NAME As String = "Genetic Algorithm Solver"
    Friend Const PROJECT_NAME_SHORT As String = "GeneticAlgorithmSolver"
    Friend Const PROJECT_NAMESPACE As String = "OTGeneticAlgorithmSolver2016"
    Friend Const PROJECT_ASSEMBLY_KEY As String = "X:\VB60\Dlls\GeneticAlgorithmSolver.snk"

End Module
