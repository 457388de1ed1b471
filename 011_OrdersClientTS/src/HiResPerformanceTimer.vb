Imports System.Runtime.InteropServices '=> DllImport

Public Class HiResPerformanceTimer

  '******************************************************************************************************
  '    Windows/VB: A high-resolution timer class
  '******************************************************************************************************
  ' Error Handling
  '******************************************************************************************************
  ' * OK: A high-resolution peformance counter exists 
  '     (i.e. the Win32 functions  QueryPerformanceCounter & QueryPerformanceFrequency 
  '     are supported by the underlying hardware/OS version) 
  '             ==> the class will work !
  ' * The underlying hardware/OS platform does not support high-resolution performance counters. 
  '               ==> is the class required at all ? The default Windows Timer control might be the better choice, 
  '               ==> otherwise the constructor will throw an Exception.
  '******************************************************************************************************
  ' Implementation
  '******************************************************************************************************
  ' * Minimum Accuracy (i.e. how "short" the measured time shouldn't be): t > 1000 * TimerOverhead
  '******************************************************************************************************


#Region "Win32Declarations"
  '==================================================================================================================================================
  '
  '   C++ (Win32, MSDN):
  '
  '==================================================================================================================================================
  '   BOOL QueryPerformanceCounter(  LARGE_INTEGER *lpPerformanceCount //  pointer to current performance-counter value  );
  '
  '   remarks:
  '    The QueryPerformanceCounter function retrieves the current value of the performance counter. 
  '
  '    Value: If the function succeeds, the return value is nonzero. If the installed hardware does not support a high-resolution performance counter, 
  '           the function returns zero.
  '==================================================================================================================================================
  '   BOOL QueryPerformanceFrequency(  LARGE_INTEGER *lpFrequency //  pointer to current performance-counter frequency  );
  '
  '    remarks:
  '    The QueryPerformanceFrequency function expresses the performance counter frequency in counts per second. 
  '    The value of the count frequency is set at system boot and is consistent across all processors. 
  '    Therefore, the value need only be queried upon application initialization, and the result can be cached.
  '==================================================================================================================================================
#End Region

#Region "Win32Imports"
  '============================================
  '   Win32 Declarations
  '============================================
  'long QueryPerformanceCounter(_int64 *lpPerformanceCount); // see remarks above !
  <DllImport("Kernel32.dll", EntryPoint:="QueryPerformanceCounter", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Public Shared Function QueryPerformanceCounter( _
                                      ByRef lpPerformanceCount As ULong) _
    As Long
  End Function

  '   long QueryPerformanceFrequency(_int64 *lpFrequency); 
  <DllImport("Kernel32.dll", EntryPoint:="QueryPerformanceFrequency", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
  Public Shared Function QueryPerformanceFrequency( _
                          ByRef lpFrequency As ULong) _
  As Long
  End Function
#End Region


#Region "Fields"
  '*****************************************
  ' Implementation Details (Fields )
  '*****************************************
  Dim _TimerOverhead As Decimal
  Dim _Precision As Decimal

  Dim _TickFrequency As ULong
  Dim _StartTick As ULong
  Dim _CurrentTick As ULong
  Dim _StopTick As ULong
  Dim _Elapsed As ULong
  ''' <summary>
  ''' The number of Start/Stop pairs since AvgReset. With nothing recorded, AvgElapsed returns 0.
  ''' </summary>
  Dim _IterationCounter As Integer = 0
  Dim _ElapsedAccu As Decimal
  Dim _IsRunning As Boolean = False

  ''' <summary>
  ''' These are used only by the constructor's calibration loop.
  ''' </summary>
  Dim iTmp1 As Integer
  Dim dTmp1 As Decimal
#End Region


#Region "Properties"

  ReadOnly Property TickFrequency() As Decimal
    Get
      Return Convert.ToDecimal(_TickFrequency)
    End Get
    ' No Setter !
  End Property


  ReadOnly Property TimerOverhead() As Decimal
    Get
      Return _TimerOverhead
    End Get
    ' No Setter
  End Property


  ReadOnly Property StartTick() As Decimal
    Get
      Return Convert.ToDecimal(_StartTick)
    End Get
    ' No Setter
  End Property


  ReadOnly Property CurrentTick() As Decimal
    Get
      ' Each read queries the counter again and overwrites _CurrentTick.
      QueryPerformanceCounter(_CurrentTick)
      Return Convert.ToDecimal(_CurrentTick)
    End Get
    ' No Setter
  End Property


  ReadOnly Property StopTick() As Decimal
    Get
      Return Convert.ToDecimal(_StopTick)
    End Get
    ' No Setter
  End Property


  ReadOnly Property Elapsed() As Decimal
    Get
      If _IsRunning Then
        Return ((CurrentTick - StartTick) / TickFrequency)
      Else
        Return (((StopTick - StartTick) / TickFrequency) - TimerOverhead)
      End If
    End Get
    ' No Setter
  End Property

  ' Average elapsed time since the statistics were reset. 
  ' No statistics recorded = 0.


  ReadOnly Property AvgElapsed() As Decimal
    Get
      If _IterationCounter = 0 Then Return 0
      Return (_ElapsedAccu / _IterationCounter)
    End Get
    ' No Setter
  End Property


  ReadOnly Property Precision() As Decimal
    Get
      ' Seconds per tick, for example 1 / 10,000,000 Hz = 0.0000001 s.
      Return 1 / TickFrequency
    End Get
    ' No Setter
  End Property


  ReadOnly Property Iterations() As Integer
    Get
      Return _IterationCounter
    End Get
    ' No Setter
  End Property


  ReadOnly Property IsRunning() As Boolean
    Get
      Return (_IsRunning)
    End Get
    ' No Setter
  End Property

#End Region


#Region "Methods"
  Public Sub Start()
    ' The flag is set before the counter is read, so its cost falls outside the measured span.
    _IsRunning = True
    QueryPerformanceCounter(_StartTick)
  End Sub


  Public Sub [Stop]()
    ' The counter is read first so that the state and statistics updates below fall outside the
    ' measured span.
    QueryPerformanceCounter(_StopTick)
    _IsRunning = False
    _IterationCounter += 1
    ' Elapsed is read only after _IsRunning is cleared, so it takes the stopped branch and uses
    ' the _StopTick just captured, not a fresh counter read.
    _ElapsedAccu += Elapsed
  End Sub


  Public Sub AvgReset()
    _ElapsedAccu = 0
    _IterationCounter = 0
  End Sub
#End Region

#Region "Constructors"
  Public Sub New()
    MyBase.New()

    ' A zero return means there is no high-resolution counter. Throwing here means no instance
    ' exists without one, so later divisions by TickFrequency have a frequency that was actually
    ' queried.
    If (0 = QueryPerformanceFrequency(_TickFrequency)) Then
      Throw New Exception("Error: This hardware platform doesn't support high-resolution performance counters!")
    End If

    ' it's OK, measure the timer overhead now ... 
    dTmp1 = 0
    ' _TimerOverhead is still 0 during this loop, so each Start/Stop pair measures the raw
    ' back-to-back cost.
    For iTmp1 = 1 To 1000
      Start()
      [Stop]()
      dTmp1 += (Convert.ToDecimal(_StopTick) - Convert.ToDecimal(_StartTick))
    Next
    ' Iterations is 1000 here, one for each Stop call. For example, 5000 summed ticks / 1000 = 5
    ' ticks, and at 10,000,000 Hz that is 0.0000005 s.
    _TimerOverhead = (dTmp1 / Convert.ToDecimal(Iterations)) / TickFrequency

    ' This must follow the calibration loop, which ran Stop and so filled _ElapsedAccu and
    ' _IterationCounter. Clearing them keeps the calibration pairs out of AvgElapsed.
    AvgReset()

  End Sub
#End Region
End Class
