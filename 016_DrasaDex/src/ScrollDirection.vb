' Names the two scroll axes; with no explicit values, Horizontal is 0 and Vertical is 1.
Option Strict Off
Option Explicit On


Imports System.Runtime.InteropServices


<GuidAttribute("EFDF9054-1EB5-4DC1-9126-B193109813F4")> _
Public Enum ScrollDirection
  Horizontal
  Vertical
End Enum
