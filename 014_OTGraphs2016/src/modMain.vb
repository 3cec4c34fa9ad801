''' <summary>
''' Holds the project's display names, its namespace and the path of its strong-name key file as
''' Friend string constants, with no code.
''' </summary>
Module modMain

  Friend Const PROJECT_NAME As String = "Graphical Objects Library"
  Friend Const PROJECT_NAME_SHORT As String = "Graphs"
  Friend Const PROJECT_NAMESPACE As String = "OTGraphs2016"
  Friend Const PROJECT_ASSEMBLY_KEY As String = "X:\VB60\Dlls\Graphs.snk"

End Module
