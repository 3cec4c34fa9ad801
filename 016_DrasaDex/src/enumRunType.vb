' Run kinds that start at 1, so enuFullRun follows as 2 and 0 names nothing.
Imports System.Runtime.InteropServices

<Guid("65C91891-53BC-4DCA-8C9B-17E83D673436")>
Public Enum enumRunType
    enuPartialRun = 1
    enuFullRun
End Enum
