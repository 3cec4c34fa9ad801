Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

Partial Public Class CGlobals
    Implements _CGlobals
    
#Region " VB6 exposed globals: garbage "
      
    '========================================================================================
    '=== Utility Level ======================================================================
    '========================================================================================
    
    Public Property ServerGameMode() As Boolean Implements _CGlobals.ServerGameMode
        Get
            ' sNativeERR is declared before Try so the same variable is in scope for both the When
            ' filter and the Catch body.
            Dim sNativeERR As String = String.Empty
            ' The When filter below runs before the stack unwinds, which is why
            ' Marshal.GetExceptionPointers is called in the filter and not in the Catch body. If
            ' the filter returns False, the Catch is skipped and the exception propagates to the
            ' caller.
            Try
                ' The Try, When filter and LogError call wrapped around this Return recur
                ' unchanged in every Get that follows, so the notes above apply to each of them;
                ' only the value returned and the default handed back after a logged error differ.
                Return mbServerGameMode
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeERR)
                ' Entering a Catch sets Err from ex, so Err.Number and Err.Description describe
                ' this exception. After logging, control falls out of the Get, and False is
                ' returned.
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeERR, False)
            End Try
        End Get
        
        Set(ByVal value As Boolean)
            ' The value is stored as given, with no validation and no error handling.
            mbServerGameMode = value
        End Set
    End Property

    ''' <summary>
    ''' GameModeShowSymbols is stored on its own: the getter reads mbGameModeShowSymbols and the
    ''' setter overwrites it, and neither touches ServerGameMode or GameModeShowGroups.
    ''' </summary>
    Public Property GameModeShowSymbols() As Boolean Implements _CGlobals.GameModeShowSymbols
        Get
            ' sNativeERR is reset to String.Empty on each read, so native details from an earlier
            ' failed read cannot leak into the text logged for this one.
            Dim sNativeERR As String = String.Empty
            Try
                ' After a logged error the getter returns False, so a caller cannot tell a failed
                ' read from a flag that was never set.
                Return mbGameModeShowSymbols
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeERR)
                ' The logged text is the managed stack trace, a blank line, the header line, a
                ' line break, then whatever the filter wrote into sNativeERR; if the filter left
                ' it empty, the text simply ends after the header and its line break.
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeERR, False)
            End Try
        End Get
        
        Set(ByVal value As Boolean)
            ' A caller that hands over a number has it converted to Boolean first, so 5 or -1
            ' arrive here as True and 0 as False.
            mbGameModeShowSymbols = value
        End Set
    End Property

    ''' <summary>
    ''' GameModeShowGroups follows the same plain read and write pattern as GameModeShowSymbols,
    ''' with its own backing field.
    ''' </summary>
    Public Property GameModeShowGroups() As Boolean Implements _CGlobals.GameModeShowGroups
        Get
            Dim sNativeERR As String = String.Empty
            Try
                ' The value read is whatever the most recent setter call stored; no other member
                ' in this file writes mbGameModeShowGroups.
                Return mbGameModeShowGroups
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeERR)
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeERR, False)
            End Try
        End Get
        
        Set(ByVal value As Boolean)
            mbGameModeShowGroups = value
        End Set
    End Property
    
    ''' <summary>
    ''' BadTicksFilter exposes an enuBadTicksFilter value that this class only stores and hands
    ''' back; nothing here acts on it.
    ''' </summary>
    Public Property BadTicksFilter() As DrasaDex.enuBadTicksFilter Implements _CGlobals.BadTicksFilter
        Get
            Dim sNativeERR As String = String.Empty
            Try
                ' On a logged error the enum's zero value is returned, whether or not zero is a
                ' defined member.
                Return mnBadTicksFilter
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeERR)
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeERR, False)
            End Try
        End Get
        
        Set(ByVal value As DrasaDex.enuBadTicksFilter)
            ' The setter does not check that value is a defined member of enuBadTicksFilter, so an
            ' integer cast to the enum is stored and later returned unchanged.
            mnBadTicksFilter = value
        End Set
    End Property

    ''' <summary>
    ''' DateTime is a value type, so the getter hands out a copy, and a caller changing its own
    ''' variable does not change mdGameMarketDate.
    ''' </summary>
    Public Property GameMarketDate() As DateTime Implements _CGlobals.GameMarketDate
        Get
            Dim sNativeERR As String = String.Empty
            Try
                ' On a logged error DateTime.MinValue is returned, the same as when the date was
                ' never set.
                Return mdGameMarketDate
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeERR)
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeERR, False)
            End Try
        End Get
        
        Set(ByVal value As DateTime)
            ' The DateTime is kept exactly as given, time of day and Kind included; no truncation
            ' to the date part happens here.
            mdGameMarketDate = value
        End Set
    End Property

    ''' <summary>
    ''' LabMarketDate is kept apart from GameMarketDate, and setting one leaves the other unchanged.
    ''' </summary>
    Public Property LabMarketDate() As DateTime Implements _CGlobals.LabMarketDate
        Get
            Dim sNativeERR As String = String.Empty
            Try
                ' After a logged error this returns DateTime.MinValue, the same value a never-set
                ' date has.
                Return mdLabMarketDate
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeERR)
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeERR, False)
            End Try
        End Get
        
        Set(ByVal value As DateTime)
            mdLabMarketDate = value
        End Set
    End Property

    ''' <summary>
    ''' The property name differs from its backing field msConfigDatabase; the text is a path only
    ''' and no database object is involved in this property.
    ''' </summary>
    Public Property ConfigDatabasePath() As String Implements _CGlobals.ConfigDatabasePath
        Get
            Dim sNativeERR As String = String.Empty
            Try
                ' Returns Nothing both when never set and after a logged error.
                Return msConfigDatabase
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeERR)
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeERR, False)
            End Try
        End Get
        
        Set(ByVal value As String)
            ' Only the string is kept: assigning it does not open, reopen or replace gdbConfig,
            ' which has its own property and field.
            msConfigDatabase = value
        End Set
    End Property

    ''' <summary>
    ''' CLSCompliant(False) marks this member as outside CLS rules, so the DAO type in its signature
    ''' does not raise compliance warnings.
    ''' </summary>
    <CLSCompliant(False)> _
    Public Property gdbProfile() As dao.Database Implements _CGlobals.gdbProfile
        Get
            ' gdbProfile hands out the DAO Database object held in mdbProfile, not a copy of it.
            Dim sNativeERR As String = String.Empty
            Try
                ' Returns Nothing until a caller assigns a database.
                Return mdbProfile
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeERR)
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeERR, False)
            End Try
        End Get

        Set(ByVal value As dao.Database)
            ' Storing a new reference does not close the previously held database, and after this
            ' assignment this class no longer references it.
            mdbProfile = value
        End Set
    End Property

    ''' <summary>
    ''' Same CLSCompliant(False) marking as gdbProfile, because this signature also exposes
    ''' dao.Database.
    ''' </summary>
    <CLSCompliant(False)> _
    Public Property gdbConfig() As dao.Database Implements _CGlobals.gdbConfig
        Get
            Dim sNativeERR As String = String.Empty
            Try
                ' gdbConfig, gdbProfile and gdbSymbols each keep their own reference; assigning
                ' one database object to two of them makes both properties return that same
                ' object.
                Return mdbConfig
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeERR)
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeERR, False)
            End Try
        End Get

        Set(ByVal value As dao.Database)
            ' Assigning Nothing clears the reference, and reads return Nothing until another
            ' database is assigned.
            mdbConfig = value
        End Set
    End Property

    ''' <summary>
    ''' GroupTrader is a plain stored flag with the same read and write pattern as the flags above.
    ''' </summary>
    Public Property GroupTrader() As Boolean Implements _CGlobals.GroupTrader
        Get
            Dim sNativeERR As String = String.Empty
            Try
                Return mbGroupTrader
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeERR)
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeERR, False)
            End Try
        End Get

        Set(ByVal value As Boolean)
            ' Stored with no side effects; no other property in this file changes when GroupTrader
            ' does.
            mbGroupTrader = value
        End Set
    End Property

    '========================================================================================
    '=== Data Level =========================================================================
    '========================================================================================
    
    Public Property gbExit() As Boolean Implements _CGlobals.gbExit
        Get
            ' Unlike the properties above, this getter reads a module variable instead of a field
            ' of this class.
            Dim sNativeERR As String = String.Empty
            Try
                ' The exit flag lives in modOTError, so this value is shared by every CGlobals
                ' instance and by any code using that module directly.
                Return DrasaDex.modOTError.gbExitingApplication
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeERR)
                ' If LogError itself throws, that new exception leaves the Catch and reaches the
                ' caller of gbExit.
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeERR, False)
            End Try
        End Get

        Set(ByVal value As Boolean)
            ' Writes the shared flag; clearing it here clears it for all readers of modOTError.
            DrasaDex.modOTError.gbExitingApplication = value
        End Set
    End Property

    ''' <summary>
    ''' ExitStarted and gbExit are independent flags; setting either one leaves the other as it was.
    ''' </summary>
    Public Property ExitStarted() As Boolean Implements _CGlobals.ExitStarted
        Get
            Dim sNativeERR As String = String.Empty
            Try
                ' Local to this instance, unlike gbExit.
                Return mbExitStarted
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeERR)
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeERR, False)
            End Try
        End Get

        Set(ByVal value As Boolean)
            ' Stored as given; nothing here prevents a caller from setting it back to False after
            ' an exit has begun.
            mbExitStarted = value
        End Set
    End Property


    '========================================================================================
    '=== Lab Level ==========================================================================
    '========================================================================================

    Public Property LabShowPatterns() As Boolean Implements _CGlobals.LabShowPatterns
        Get
            Dim sNativeERR As String = String.Empty
            Try
                Return mbLabShowPatterns
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeERR)
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeERR, False)
            End Try
        End Get

        Set(ByVal value As Boolean)
            mbLabShowPatterns = value
        End Set
    End Property

    ''' <summary>
    ''' LabmodeDump is a stored flag; the getter and setter only read and write mbLabmodeDump.
    ''' </summary>
    Public Property LabmodeDump() As Boolean Implements _CGlobals.LabmodeDump
        Get
            Dim sNativeERR As String = String.Empty
            Try
                Return mbLabmodeDump
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeERR)
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeERR, False)
            End Try
        End Get

        Set(ByVal value As Boolean)
            mbLabmodeDump = value
        End Set
    End Property

    ''' <summary>
    ''' LabModeStartDate and LabModeEndDataDate are two separately stored DateTime values.
    ''' </summary>
    Public Property LabModeStartDate() As DateTime Implements _CGlobals.LabModeStartDate
        Get
            Dim sNativeERR As String = String.Empty
            Try
                Return mdLabModeStartDate
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeERR)
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeERR, False)
            End Try
        End Get

        Set(ByVal value As DateTime)
            mdLabModeStartDate = value
        End Set
    End Property

    Public Property LabModeEndDataDate() As DateTime Implements _CGlobals.LabModeEndDataDate
        Get
            Dim sNativeERR As String = String.Empty
            Try
                Return mdLabModeEndDataDate
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeERR)
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeERR, False)
            End Try
        End Get

        Set(ByVal value As DateTime)
            ' No comparison with LabModeStartDate is made, so an end date earlier than the start
            ' date is stored as given.
            mdLabModeEndDataDate = value
        End Set
    End Property

    ''' <summary>
    ''' LabModePatternStats is a plain stored flag with no link to LabShowPatterns in this code.
    ''' </summary>
    Public Property LabModePatternStats() As Boolean Implements _CGlobals.LabModePatternStats
        Get
            Dim sNativeERR As String = String.Empty
            Try
                Return mbLabModePatternStats
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeERR)
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeERR, False)
            End Try
        End Get

        Set(ByVal value As Boolean)
            mbLabModePatternStats = value
        End Set
    End Property

    '========================================================================================
    '=== Omni Trader/PT Project Level =======================================================
    '========================================================================================
    
    Public Property OmniScans() As Boolean Implements _CGlobals.OmniScans
        Get
            ' OmniScans and OnDemand are plain stored flags read and written through their own
            ' backing fields.
            Dim sNativeERR As String = String.Empty
            Try
                Return mbOmniScans
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeERR)
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeERR, False)
            End Try
        End Get

        Set(ByVal value As Boolean)
            mbOmniScans = value
        End Set
    End Property

    Public Property OnDemand() As Boolean Implements _CGlobals.OnDemand
        Get
            Dim sNativeERR As String = String.Empty
            Try
                Return mbOnDemand
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeERR)
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeERR, False)
            End Try
        End Get

        Set(ByVal value As Boolean)
            mbOnDemand = value
        End Set
    End Property

    ''' <summary>
    ''' MainPeriodicity exposes an enuPeriodicity value that this class stores but does not use
    ''' itself.
    ''' </summary>
    Public Property MainPeriodicity() As DrasaDex.enuPeriodicity Implements _CGlobals.MainPeriodicity
        Get
            Dim sNativeERR As String = String.Empty
            Try
                ' On a logged error the enum's zero value is returned.
                Return mnMainPeriodicity
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeERR)
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeERR, False)
            End Try
        End Get

        Set(ByVal value As DrasaDex.enuPeriodicity)
            ' As with BadTicksFilter, any value of the enum's underlying type is stored without
            ' checking that it names a member.
            mnMainPeriodicity = value
        End Set
    End Property

    ''' <summary>
    ''' MainCompression is a Short, so only values from -32768 to 32767 can be stored; a wider value
    ''' from a caller must be converted before the setter runs.
    ''' </summary>
    Public Property MainCompression() As Short Implements _CGlobals.MainCompression
        Get
            Dim sNativeERR As String = String.Empty
            Try
                ' On a logged error 0 is returned, which callers cannot tell apart from a stored
                ' 0.
                Return mnMainCompression
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeERR)
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeERR, False)
            End Try
        End Get

        Set(ByVal value As Short)
            ' Stored unchecked; zero and negative values are accepted like any other.
            mnMainCompression = value
        End Set
    End Property

    ''' <summary>
    ''' SymbolDir holds a directory path as text; nothing in this file reads the directory or opens
    ''' a file in it.
    ''' </summary>
    Public Property SymbolDir() As String Implements _CGlobals.SymbolDir
        Get
            Dim sNativeERR As String = String.Empty
            Try
                Return msSymbolDir
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeERR)
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeERR, False)
            End Try
        End Get

        Set(ByVal value As String)
            ' The text is kept exactly as given: no separator is added or removed, and the
            ' directory is not checked for existence.
            msSymbolDir = value
        End Set
    End Property

    ''' <summary>
    ''' gdbSymbols holds a third DAO Database reference, kept apart from gdbProfile and gdbConfig.
    ''' </summary>
    <CLSCompliant(False)> _
    Public Property gdbSymbols() As dao.Database Implements _CGlobals.gdbSymbols
        Get
            Dim sNativeERR As String = String.Empty
            Try
                Return mdbSymbols
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeERR)
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeERR, False)
            End Try
        End Get

        Set(ByVal value As dao.Database)
            ' As with the other database properties, the previously held object is not closed when
            ' it is replaced.
            mdbSymbols = value
        End Set
    End Property

    ''' <summary>
    ''' gcolProfiles gives callers the SortedList itself, so items they add or remove are seen by
    ''' every other reader of this property.
    ''' </summary>
    Public Property gcolProfiles() As SortedList Implements _CGlobals.gcolProfiles
        Get
            Dim sNativeERR As String = String.Empty
            Try
                ' Returns the live SortedList; callers enumerating it while another caller changes
                ' it get the usual SortedList enumeration failure.
                Return mcolProfiles
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeERR)
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeERR, False)
            End Try
        End Get

        Set(ByVal value As SortedList)
            ' The reference is replaced; the old SortedList is left untouched, and code still
            ' holding it keeps seeing its old contents.
            mcolProfiles = value
        End Set
    End Property

    ''' <summary>
    ''' The Obsolete attribute turns each use into a compiler warning pointing callers to goMouse.
    ''' </summary>
    <Obsolete("Use goMouse directly!")> _
    Public Property goMouseVB6() As CBusy Implements _CGlobals.goMouseVB6
        Get
            Dim sNativeERR As String = String.Empty
            Try
                ' CType succeeds only when goMouse holds a CBusy or Nothing. Any other object
                ' raises InvalidCastException, which is logged only if the filter accepts it.
                Return CType(DrasaDex.modMain.goMouse, CBusy)
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeERR)
                ' When the filter accepts a failed cast, it is logged and the getter returns
                ' Nothing, the same value as when goMouse is unset.
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeERR, False)
            End Try
        End Get

        Set(ByVal value As CBusy)
            ' Writes the goMouse variable in modMain, so the change is visible to all code using
            ' that module, not just this instance.
            DrasaDex.modMain.goMouse = value
        End Set
    End Property

    ''' <summary>
    ''' goIni and goIniVB6 share moIni, so a write through either property is seen by reads through
    ''' both.
    ''' </summary>
    Public Property goIni() As CIni Implements _CGlobals.goIni
        Get
            Dim sNativeERR As String = String.Empty
            Try
                ' Returns the same object that goIniVB6 returns.
                Return moIni
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeERR)
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeERR, False)
            End Try
        End Get
        Set(ByVal value As CIni)
            ' Assigning Nothing clears moIni for goIni and goIniVB6 alike.
            moIni = value
        End Set
    End Property

    ''' <summary>
    ''' Obsolete turns each use into a compiler warning carrying this text; reads and writes still
    ''' go through moIni.
    ''' </summary>
    <Obsolete("Please use goIni / CIni")> _
    Public Property goIniVB6() As DrasaDex.INSINI Implements _CGlobals.goIniVB6
        Get
            Dim sNativeERR As String = String.Empty
            Try
                ' Same moIni as goIni, exposed through the INSINI interface for callers typed on
                ' it.
                Return moIni
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeERR)
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeERR, False)
            End Try
        End Get
        Set(ByVal value As DrasaDex.INSINI)
            ' CType narrows back to CIni. An INSINI value that is not a CIni throws
            ' InvalidCastException here, outside any Try, and moIni keeps its previous value.
            ' Nothing is stored as Nothing.
            moIni = CType(value, CIni)
        End Set
    End Property

    ''' <summary>
    ''' goSeasonalityModule stores any implementation of the interface, or Nothing, without checking
    ''' which one it is.
    ''' </summary>
    Public Property goSeasonalityModule() As DrasaDex.ISeasonalityModuleBase Implements _CGlobals.goSeasonalityModule
        Get
            Dim sNativeERR As String = String.Empty
            Try
                Return moSeasonality
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeERR)
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeERR, False)
            End Try
        End Get

        Set(ByVal value As DrasaDex.ISeasonalityModuleBase)
            ' Once this holds Nothing, member calls on the value a caller reads fail at the caller
            ' with NullReferenceException.
            moSeasonality = value
        End Set
    End Property

    ''' <summary>
    ''' goMoneyZoneModule follows the same store-and-return pattern as goSeasonalityModule, with its
    ''' own field moMoneyZone.
    ''' </summary>
    Public Property goMoneyZoneModule() As DrasaDex.IMoneyZoneModuleBase Implements _CGlobals.goMoneyZoneModule
        Get
            Dim sNativeERR As String = String.Empty
            Try
                Return moMoneyZone
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeERR)
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeERR, False)
            End Try
        End Get

        Set(ByVal value As DrasaDex.IMoneyZoneModuleBase)
            moMoneyZone = value
        End Set
    End Property

    ''' <summary>
    ''' goPairTraderModule stores its interface reference in moPairTrader; reads return that same
    ''' object, not a copy.
    ''' </summary>
    Public Property goPairTraderModule() As DrasaDex.IPairTraderModuleBase Implements _CGlobals.goPairTraderModule
        Get
            Dim sNativeERR As String = String.Empty
            Try
                Return moPairTrader
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeERR)
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeERR, False)
            End Try
        End Get

        Set(ByVal value As DrasaDex.IPairTraderModuleBase)
            moPairTrader = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the three module properties above, the download object is not held in a field of this
    ''' class.
    ''' </summary>
    Public Property goOmniDataDownload() As DrasaDex.IOmniDataDownload Implements _CGlobals.goOmniDataDownload
        Get
            Dim sNativeERR As String = String.Empty
            Try
                ' The backing variable lives in modUtilityMain, so every CGlobals instance reads
                ' the same object.
                Return modUtilityMain.goOmniDataDownload
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeERR)
                ' A logged failure here returns Nothing, even if modUtilityMain still holds a
                ' download object.
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeERR, False)
            End Try
        End Get

        Set(ByVal value As DrasaDex.IOmniDataDownload)
            ' Replacing it here replaces it for all code that uses
            ' modUtilityMain.goOmniDataDownload.
            modUtilityMain.goOmniDataDownload = value
        End Set
    End Property
    
    ''' <summary>
    ''' The batch download object is held in a module variable separate from goOmniDataDownload, and
    ''' setting one leaves the other unchanged.
    ''' </summary>
    Public Property goOmniDataBatchDownload() As DrasaDex.IOmniDataBatchDownload Implements _CGlobals.goOmniDataBatchDownload
        Get
            Dim sNativeERR As String = String.Empty
            Try
                ' The backing variable lives in modUtilityMain and is shared across instances.
                Return modUtilityMain.goOmniDataBatchDownload
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeERR)
                ' As in the other getters, the caller gets Nothing after a logged error.
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeERR, False)
            End Try
        End Get

        Set(ByVal value As DrasaDex.IOmniDataBatchDownload)
            ' Replacing it here replaces it for all code that uses
            ' modUtilityMain.goOmniDataBatchDownload.
            modUtilityMain.goOmniDataBatchDownload = value
        End Set
    End Property

#End Region 'VB6 globals (private)

End Class
