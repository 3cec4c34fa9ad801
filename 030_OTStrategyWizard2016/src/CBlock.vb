Option Explicit On

Imports OTUtility2016

' One block set of a Strategy Maker experiment: the place sType (a block's UniqueID in the base strategy) and
' the blocks of other strategies that may take it (strategy and UniqueID, entry 0 the base's own), with the
' entry the optimiser has chosen.
Public Class CBlock

    Public sType As String = ""
    Public nNumBlocks As Integer
    Public asStrategy() As String = New String() {}
    Public asUniqueID() As String = New String() {}
    Public nCurrentIndex As Integer
    Public sCurrentStrategy As String = ""
    Public sCurrentUniqueID As String = ""

    Public Sub AddBlock(ByVal sStrategy As String, ByVal sUniqueID As String, ByVal sBlockType As String)
        sType = sBlockType
        ReDim Preserve asStrategy(nNumBlocks)
        ReDim Preserve asUniqueID(nNumBlocks)
        asStrategy(nNumBlocks) = sStrategy
        asUniqueID(nNumBlocks) = sUniqueID
        nNumBlocks += 1
    End Sub

    Public Sub RemoveBlock(ByVal nIndex As Integer)
        For i As Integer = nIndex + 1 To nNumBlocks - 1
            asStrategy(i - 1) = asStrategy(i)
            asUniqueID(i - 1) = asUniqueID(i)
        Next
        nNumBlocks -= 1
        ReDim Preserve asStrategy(nNumBlocks - 1)
        ReDim Preserve asUniqueID(nNumBlocks - 1)
    End Sub

    Public Function Contains(ByVal sStrategy As String, ByVal sUniqueID As String) As Boolean
        For i As Integer = 0 To nNumBlocks - 1
            If String.Compare(asStrategy(i), sStrategy) = 0 AndAlso String.Compare(asUniqueID(i), sUniqueID) = 0 Then Return True
        Next
        Return False
    End Function

    ' The block set's name in the read-outs: its place in the base strategy.
    Public Function ShortName() As String
        Return sType
    End Function

    ' The number of entries the optimiser steps through.
    Public Function NumSteps() As Integer
        Return nNumBlocks
    End Function

    Public Function Clone() As CBlock
        Dim oBlock As CBlock = CType(MemberwiseClone(), CBlock)
        oBlock.asStrategy = CType(asStrategy.Clone(), String())
        oBlock.asUniqueID = CType(asUniqueID.Clone(), String())
        Return oBlock
    End Function

    Public Sub Load(ByVal oIni As CIni, ByVal sSection As String, ByVal sPrefix As String)
        sType = oIni.LoadData(sSection, sPrefix & " Type", "")
        nNumBlocks = 0
        asStrategy = New String() {}
        asUniqueID = New String() {}
        For i As Integer = 0 To CInt(oIni.LoadData(sSection, sPrefix & " NumBlocks", 0)) - 1
            AddBlock(oIni.LoadData(sSection, sPrefix & " Strategy " & i, ""), oIni.LoadData(sSection, sPrefix & " UniqueID " & i, ""), sType)
        Next
        If nNumBlocks > 0 Then
            sCurrentStrategy = asStrategy(0)
            sCurrentUniqueID = asUniqueID(0)
        End If
    End Sub

    Public Sub Save(ByVal oIni As CIni, ByVal sSection As String, ByVal sPrefix As String)
        oIni.SaveData(sSection, sPrefix & " Type", sType)
        oIni.SaveData(sSection, sPrefix & " NumBlocks", nNumBlocks)
        For i As Integer = 0 To nNumBlocks - 1
            oIni.SaveData(sSection, sPrefix & " Strategy " & i, asStrategy(i))
            oIni.SaveData(sSection, sPrefix & " UniqueID " & i, asUniqueID(i))
        Next
    End Sub

End Class
