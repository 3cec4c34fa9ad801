Option Explicit On

Imports OTGeneticAlgorithmSolver2016

' The target of the GA signals block (frmBlockGASignals): the fitness the rules are trained for, and with the
' OmniLanguage formula fitness the long and short target formulas; the block's stops are handed back as given.
Public Class ctlAITarget
    Inherits DrasaDex.ctlBase

    ''' <summary>
    ''' cmbFitness holds the fitness enum's names as returned by GetNames, so Changed, Initialize,
    ''' GetValues and ValidateInput all treat its SelectedIndex as the enum value; this matches only
    ''' while the enum's values run 0, 1, 2 and so on in that order.
    ''' </summary>
    Private ReadOnly cmbFitness As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Left = 110, .Top = 4, .Width = 200}
    Private ReadOnly txtTargetLong As New TextBox With {.Left = 110, .Top = 32, .Width = 300}
    Private ReadOnly txtTargetShort As New TextBox With {.Left = 110, .Top = 60, .Width = 300}
    Private ReadOnly lblFitness As New Label With {.Text = "Fitness:", .Left = 4, .Top = 7, .Width = 100}
    Private ReadOnly lblTargetLong As New Label With {.Text = "Long target:", .Left = 4, .Top = 35, .Width = 100}
    Private ReadOnly lblTargetShort As New Label With {.Text = "Short target:", .Left = 4, .Top = 63, .Width = 100}
    ''' <summary>
    ''' The two stops are neither shown nor edited here: Initialize stores them and GetValues hands
    ''' back the same objects.
    ''' </summary>
    Private moStopNBar As DrasaDex.CStopBase
    Private moStopNPP As DrasaDex.CStopBase
    ''' <summary>
    ''' Set by every edit event and cleared at the end of Initialize.
    ''' </summary>
    Private mbDirty As Boolean

    Public Sub New()
        cmbFitness.Items.AddRange([Enum].GetNames(GetType(CGeneticAlgorithm.enuFitnessType)))
        Controls.AddRange(New Control() {lblFitness, cmbFitness, lblTargetLong, txtTargetLong, lblTargetShort, txtTargetShort})
        ' The handlers are wired before Initialize runs, so Initialize's own assignments to the
        ' combo and text boxes also raise Changed.
        AddHandler cmbFitness.SelectedIndexChanged, AddressOf Changed
        AddHandler txtTargetLong.TextChanged, AddressOf Changed
        AddHandler txtTargetShort.TextChanged, AddressOf Changed
    End Sub

    Protected Overrides Sub TranslateForm()
        lblFitness.Text = DrasaDex.modLocalize.TL("Fitness:", New String() {})
        lblTargetLong.Text = DrasaDex.modLocalize.TL("Long target:", New String() {})
        lblTargetShort.Text = DrasaDex.modLocalize.TL("Short target:", New String() {})
    End Sub

    ' A change of the target (after Initialize) means the samples and rules no longer fit it.
    Public ReadOnly Property Dirty() As Boolean
        Get
            Return mbDirty
        End Get
    End Property

    Private Sub Changed(ByVal sender As Object, ByVal e As EventArgs)
        ' The target boxes can only be edited while the formula fitness is selected; any other
        ' fitness greys them out but keeps their text.
        txtTargetLong.Enabled = (cmbFitness.SelectedIndex = CGeneticAlgorithm.enuFitnessType.enuOmniLanguageFormula)
        txtTargetShort.Enabled = txtTargetLong.Enabled
        mbDirty = True
    End Sub

    ''' <summary>
    ''' Only nFitness, the stops, the two target formulas and the enabled flags shape the control's
    ''' state.
    ''' </summary>
    Public Sub Initialize(ByVal sStrategy As String, ByVal sVBAName As String, ByVal oStopNBar As DrasaDex.CStopBase, ByVal oStopNPP As DrasaDex.CStopBase, ByVal nFitness As CGeneticAlgorithm.enuFitnessType, ByVal bEnabled As Boolean, ByVal bReadOnly As Boolean, ByVal nFitnessType As Integer, ByVal sVBATargetLong As String, ByVal sVBATargetShort As String, ByVal oParent As Object)
        moStopNBar = oStopNBar
        moStopNPP = oStopNPP
        cmbFitness.SelectedIndex = nFitness
        txtTargetLong.Text = sVBATargetLong
        txtTargetShort.Text = sVBATargetShort
        ' A read-only block disables the whole control even when bEnabled is True.
        Enabled = bEnabled AndAlso Not bReadOnly
        ' This is cleared last because the assignments above fire Changed, which sets the flag
        ' again.
        mbDirty = False
    End Sub

    Public Sub GetValues(ByRef oStopNBar As DrasaDex.CStopBase, ByRef oStopNPP As DrasaDex.CStopBase, ByRef nFitnessType As Integer, ByRef fMinProfitHR As Single, ByRef sVBATargetLong As String, ByRef sVBATargetShort As String)
        oStopNBar = moStopNBar
        oStopNPP = moStopNPP
        ' This is the combo index, so it is -1 while no fitness is selected.
        nFitnessType = cmbFitness.SelectedIndex
        sVBATargetLong = txtTargetLong.Text
        sVBATargetShort = txtTargetShort.Text
    End Sub

    ' The formula fitness needs both target formulas.
    Public Function ValidateInput() As Boolean
        ' Input passes for any other fitness, or when both formulas are non-blank after trimming;
        ' with a long target "C>O" and a short target of spaces, it fails.
        If cmbFitness.SelectedIndex <> CGeneticAlgorithm.enuFitnessType.enuOmniLanguageFormula OrElse (txtTargetLong.Text.Trim <> "" AndAlso txtTargetShort.Text.Trim <> "") Then Return True
        MsgBox(DrasaDex.modLocalize.TL("The OmniLanguage fitness needs a long and a short target formula!", New String() {}), MsgBoxStyle.Exclamation)
        Return False
    End Function

End Class
