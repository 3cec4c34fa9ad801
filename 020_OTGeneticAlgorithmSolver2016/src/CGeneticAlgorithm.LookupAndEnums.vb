' Extends CGeneticAlgorithm with the read-only switches of the nested TypeGALookup structure and
' with the enumerations the class uses to choose step periods, fitness measures, lookup metrics,
' gene kinds and trade direction. Every getter returns one field inside the same Try/Catch
' pattern. Its When filter passes the exception pointers to modOTError.FilterNativeException, and
' only when that returns True is the exception logged with the collected native text. Each
' enumeration gives every member an explicit number, so integer values that are stored or
' exchanged keep their meaning.
Imports DrasaDex
Imports OTUtility2016
Imports System
Imports System.Diagnostics
Imports System.Collections
Imports System.Runtime.InteropServices
Imports System.Math


Partial Public Class CGeneticAlgorithm

    Partial Public Structure TypeGALookup
        ''' <summary>
        ''' Like every getter below, the body only returns a field. If the filter accepts an
        ''' exception, the Catch logs it and the getter leaves End Get without a Return, so the
        ''' caller receives False. If the filter returns False, the exception propagates to the
        ''' caller without being logged here.
        ''' </summary>
        Public ReadOnly Property EnableMaxDeviation() As Boolean
            Get
                ' cstrFunctionName is a qualified label for the getter. Whatever text sNativeInfo
                ' holds when the Catch runs is appended to the stack trace under the native-info
                ' heading.
                Const cstrFunctionName As String = "CGeneticAlgorithm.TypeGALookup.EnableMaxDeviation.Get"
                Dim sNativeInfo As String = String.Empty

                Try
                    Return bMaxDeviation
                Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                    modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
                End Try

            End Get
        End Property
        Public ReadOnly Property EnableMinNumActiveGenes() As Boolean
            Get
                Const cstrFunctionName As String = "CGeneticAlgorithm.TypeGALookup.EnableMinNumActiveGenes.Get"
                Dim sNativeInfo As String = String.Empty

                Try
                    Return bMinNumActiveGenes
                Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                    modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
                End Try

            End Get
        End Property
        Public ReadOnly Property EnableMaxBarsInTrade() As Boolean
            Get
                Const cstrFunctionName As String = "CGeneticAlgorithm.TypeGALookup.EnableMaxBarsInTrade.Get"
                Dim sNativeInfo As String = String.Empty

                Try
                    Return bMaxBarsInTrade
                Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                    modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
                End Try

            End Get
        End Property
        Public ReadOnly Property EnableMinSNR() As Boolean
            Get
                Const cstrFunctionName As String = "CGeneticAlgorithm.TypeGALookup.EnableMinSNR.Get"
                Dim sNativeInfo As String = String.Empty

                Try
                    Return bMinSNR
                Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                    modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
                End Try

            End Get
        End Property
        Public ReadOnly Property EnableMinWildersRisk() As Boolean
            Get
                Const cstrFunctionName As String = "CGeneticAlgorithm.TypeGALookup.EnableMinWildersRisk.Get"
                Dim sNativeInfo As String = String.Empty

                Try
                    Return bMinWildersRisk
                Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                    modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
                End Try

            End Get
        End Property
        Public ReadOnly Property EnableMinExcursion() As Boolean
            Get
                Const cstrFunctionName As String = "CGeneticAlgorithm.TypeGALookup.EnableMinExcursion.Get"
                Dim sNativeInfo As String = String.Empty

                Try
                    Return bMinExcursion
                Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                    modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
                End Try

            End Get
        End Property
        Public ReadOnly Property AutomaticAdjustment() As Boolean
            Get
                Const cstrFunctionName As String = "CGeneticAlgorithm.TypeGALookup.AutomaticAdjustment.Get"
                Dim sNativeInfo As String = String.Empty

                Try
                    Return bAutomaticAdjustment
                Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                    modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
                End Try

            End Get
        End Property
        ''' <summary>
        ''' Returns an enuGALookupType. When the Catch path is taken, the caller gets the default 0,
        ''' which is enuPPT, not an error marker.
        ''' </summary>
        Public ReadOnly Property AutomaticMetric() As enuGALookupType
            Get
                Const cstrFunctionName As String = "CGeneticAlgorithm.TypeGALookup.AutomaticMetric.Get"
                Dim sNativeInfo As String = String.Empty

                Try
                    ' No range check is applied, so an integer outside 0 to 10 held in
                    ' nAutomaticMetric comes back unchanged as an enum value.
                    Return nAutomaticMetric
                Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                    modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
                End Try

            End Get
        End Property
    End Structure

    ''' <summary>
    ''' Periods listed from daily to yearly and numbered 0 to 5. An unset value is 0, enuDaily.
    ''' </summary>
    Public Enum enuDynamicStepType As Integer
        enuDaily = 0
        enuWeekly = 1
        enuMonthly = 2
        enuQuarterly = 3
        enuBiyearly = 4
        enuYearly = 5
    End Enum

    ''' <summary>
    ''' Fitness measures numbered 0 to 6. A zero-filled or unset value reads as enuProfit.
    ''' </summary>
    Public Enum enuFitnessType As Integer
        enuProfit = 0
        enuAPR = 1
        enuHitRate = 2
        enuSignalToNoise = 3
        enuExcursion = 4
        enuWildersRisk = 5
        enuOmniLanguageFormula = 6
    End Enum

    ''' <summary>
    ''' Lookup metrics numbered 0 to 10. AutomaticMetric returns this type, and several member names
    ''' match the TypeGALookup switches above, such as enuSNR, enuExcursion, enuWildersRisk,
    ''' enuActiveGenes and enuBIT.
    ''' </summary>
    Public Enum enuGALookupType As Integer
        enuPPT = 0
        enuHR = 1
        enuAPR = 2
        enuHits = 3
        enuStDev = 4
        enuUniqueness = 5
        enuSNR = 6
        enuExcursion = 7
        enuWildersRisk = 8
        enuActiveGenes = 9
        enuBIT = 10
    End Enum

    ''' <summary>
    ''' Private to the class and numbered from 1, not 0. A variable of this type that was never
    ''' assigned holds 0 and matches none of the three members.
    ''' </summary>
    Private Enum enuGeneType As Integer
        enuBinary = 1
        enuTrinary = 2
        enuContinuous = 3
    End Enum

    ''' <summary>
    ''' Direction filter where 0 takes both sides, 1 only longs and 2 only shorts. An unset value
    ''' therefore means both.
    ''' </summary>
    Public Enum enuRunFor As Integer
        enuBoth = 0
        enuLongs = 1
        enuShorts = 2
    End Enum

End Class
