' Declares a storage engine started by Initialize and shut down by Terminate.
Option Strict Off
Option Explicit On


Public Interface IStoreEngine

    Sub Initialize()
    Sub Terminate()

End Interface
