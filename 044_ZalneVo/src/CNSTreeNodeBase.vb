Option Explicit On

' The base of the program's tree nodes in the symbol-list trees.
Public Class CNSTreeNodeBase
    Inherits TreeNode
End Class
