' Holds this form's shared fields (a strategies folder path, a sentinel constant, selector and
' flow chart controls) and a constructor that runs the designer's component setup.
Imports OTVotingEngine2016
Imports OTUtility2016
Imports OTReportingEngine2016
Imports DrasaDex
Imports System.Windows.Forms

Partial Friend Class frmStrategyMaker

    Const HOLEVALUE As Single = -123456.0!
    Private msStrategyRoot As String = AppPath() & "\Strategies\"

    Private WithEvents ctlStrategySelector As New ctlStrategySelector


    Private WithEvents ctlBaseFlowChart As New ctlStrategyFlowChart

    ''' <summary>
    ''' Declared without WithEvents, so Handles clauses in this class cannot bind to this control's
    ''' events.
    ''' </summary>
    Private ctlViewFlowChart As New ctlStrategyFlowChart 'Not a handling event, just for communication

    Private mnMainWindowState As Short = -1


    Public Sub New()
        InitializeComponent()
    End Sub

End Class
