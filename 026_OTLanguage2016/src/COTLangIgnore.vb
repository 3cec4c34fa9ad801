' Declares a marker attribute with no members that may be applied only to parameters.
Imports DrasaDex

<AttributeUsage(AttributeTargets.Parameter)> _
Public Class COTLangIgnore
    Inherits Attribute
End Class
