' Declares the delegate for scrollbar events, with the usual sender and event-arguments pair.
Option Strict Off
Option Explicit On


Public Delegate Sub ScrollbarEventHandler(ByVal sender As Object, ByVal e As ScrollbarEventArgs)
