Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
 
''' <summary>
''' Native entry points loaded by relative path, so the working directory decides which DLL file is
''' found. The MS Binary pair take the first byte of a 4-byte buffer by reference, and the DLL reads
''' or writes 4 bytes from that address.
''' </summary>
Friend Module modDLL
	
	''' <summary>
	''' Namespace name of the voting engine library.
	''' </summary>
	Friend Const VOTING_ENG_NAMESPACE As String = "OTVotingEngine2016"
	
	'*******************************************************************************
	'*
	'*  Purpose:    Converts 4 Microsoft Binary Bytes to Single Float
	'*  \param      (in/out) nData - packed sequence of bytes
	'*  \return     Returns single value stored in Microsoft Binary format
	'*
	'*******************************************************************************
	Public Declare Function ConvertMSBin2Float Lib "Dlls\OTMain2016.dll" Alias "CVSByteArray" (ByRef nData As Byte) As Single
	'*******************************************************************************
	'*
	'*  Purpose:    Convert a singe float value into Microsoft Binary format (4 bytes)
	'*  \param      (in) fX - value to be converted
	'*  \param      (in/out) nData - packed sequence of bytes to store the value
	'*
	'*******************************************************************************
	Public Declare Sub ConvertFloat2MSBin Lib "Dlls\OTMain2016.dll" Alias "MKSByteArray" (ByVal fX As Single, ByRef abData As Byte)
	
	''' <summary>
	''' Every argument is ByRef Object, so the DLL gets each target array by reference and can fill
	''' it from the blob.
	''' </summary>
	Public Declare Function ConvertBlobToArray Lib "Dlls\OTUtil2016.dll" (ByRef vatBlob As Object, ByRef adDate As Object, ByRef afOpen As Object, ByRef afHigh As Object, ByRef afLow As Object, ByRef afClose As Object, ByRef afVolume As Object, ByRef afOpenInt As Object) As Integer
	
	''' <summary>
	''' lNumRec goes by value and sets how many records the DLL takes from the arrays.
	''' </summary>
	Public Declare Function ConvertArrayToBlob Lib "Dlls\OTUtil2016.dll" (ByRef vatBlob As Object, ByVal lNumRec As Integer, ByRef adDate As Object, ByRef afOpen As Object, ByRef afHigh As Object, ByRef afLow As Object, ByRef afClose As Object, ByRef afVolume As Object, ByRef afOpenInt As Object) As Integer
	
End Module
