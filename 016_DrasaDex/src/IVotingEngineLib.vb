' Declares a factory that returns a CIndicatorBase for an indicator name string.
Option Strict Off
Option Explicit On


Imports System.Runtime.InteropServices


<GuidAttribute("088D7381-430B-4A30-81B1-77FF34F61875")> _
Public Interface IVotingEngineLib
  Function CreateIndicatorObjectByName(ByVal sIndicatorName As String) As CIndicatorBase
End Interface
