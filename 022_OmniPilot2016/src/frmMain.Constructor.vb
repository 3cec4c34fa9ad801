<Assembly: Runtime.CompilerServices.InternalsVisibleTo("OmniPilot2016.Tests")>

Partial Public Class frmMain

    ' The error log first (its filters serve every Catch below), then the designer's controls and the script
    ' editor; Load and Closing run the program's start and end.
    Public Sub New()
        DrasaDex.modOTError.InitError(OTUtility2016.modAppUtils.AppPath(), gsLOGNAME)
        InitializeComponent()
        InitializeEditorControl()
        AddHandler Load, AddressOf frmMain_Load
        AddHandler Closing, AddressOf frmMain_Closing
    End Sub

End Class
