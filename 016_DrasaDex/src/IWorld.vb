' Declares the profile a session runs under: names, database strings, profile type and mode, scope
' and processing flags, change and run dates, and whether the symbol list can be edited.
' ConfigurationDatabase is a Function, while the other database strings are properties.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices


<GuidAttribute("84BCC535-8FEB-4D8D-A1BA-8DFDBFAAF641")> _
Public Interface IWorld

  Property Name() As String
  Property Shortname() As String
  ReadOnly Property ProfileDatabase() As String
  ReadOnly Property ProfileDB() As String
  Function ConfigurationDatabase() As String
  ReadOnly Property ProfileType() As enuProfileType
  Property GlobalScope() As Boolean
  Property ProcessDSS() As Boolean
  Property ChangedData() As Date
  ReadOnly Property SignalsRunDate() As Date

  ReadOnly Property ProfileMode() As enuProfileMode
  ReadOnly Property IsEODProfile() As Boolean
  ReadOnly Property IsRTProfile() As Boolean
  ReadOnly Property IsTestProfile() As Boolean

  ' profile stuff
  Function IsSymbolsListEditable() As Boolean
End Interface
