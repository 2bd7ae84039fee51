' Steps a single value through a range in fixed increments, either on each outside call or on a
' timer tick, and keeps the visited values in a history buffer sized to the number of points. The
' step is always the range width dx divided by the point count. Range setters recompute it through
' UpdateValues, and point count or step setters go through SetLenght first, which also resizes the
' history. StepForward and StepBackward move one step via CalcNextValue or CalcPreviousValue,
' whose behaviour at the range ends depends on RunType, then write the circular history and raise
' DataChanged. OnTick uses a lock-guarded state flag to skip overlapping ticks and to stop when a
' run ends.
Imports garviTor
Imports System.Drawing
Imports System.Timers
Imports CYSANEX.Math

Public Class LinearSingleScanner
    Implements IIconnable, IDataChangeEvent

    ''' <summary>
    ''' Raised by the StepModule setter when the requested step would need Int32.MaxValue points or
    ''' more, so a listener can pick a coarser step.
    ''' </summary>
    Public Event GetStepLimit(ByVal sender As Object, ByVal e As System.EventArgs)

    'Time was change beacuse graphs may be very slow to handle 1 ms events
    Protected WithEvents tm As New System.Timers.Timer(100)

    Event DataChanged As IDataChangeEvent.DataChangedEventHandler Implements IDataChangeEvent.DataChanged
    'Let the parent to check for the limits
    Public Delegate Sub GetLimitEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' Raised when a step reaches an end of the range, and by Reset and SetToMax, so the owner can
    ''' react to the limit.
    ''' </summary>
    Public Event GetLimit As GetLimitEventHandler
    Public Delegate Sub TickEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' Raised by OnTick after each timed step, on the timer's thread and before the timer restarts;
    ''' a handler that calls StopTimer here keeps it off.
    ''' </summary>
    Public Event Tick As TickEventHandler

    Protected intRange As RangeF
    Protected internalValue As Single
    Protected intNOfPoints As Int32
    Protected intStep As Single

    ''' <summary>
    ''' Circular history of stepped values, one slot per point (indices 0 to NumberOfPoints - 1);
    ''' intOldValuesPtr is the slot written last.
    ''' </summary>
    Protected intOldValues() As Single
    Protected intOldValuesPtr As Int32

    ''' <summary>
    ''' Defaults to external firing, so StartTimer and Run leave the timer off until this is set to
    ''' FInternal.
    ''' </summary>
    Protected intFireType As FireTypes = FireTypes.FExternal
    Protected intBarrierState As ScannerState = ScannerState.BStopped
    Protected intRunType As BarrierRunTypes = BarrierRunTypes.BRunToTheEnd
    ''' <summary>
    ''' Chooses StepForward or StepBackward in OnTick and the direction in Run; BRunGoAndCome also
    ''' flips it at the range ends.
    ''' </summary>
    Protected blnGo As Boolean = True
    'Do go from inital to final or in revers

    Protected intIcon As Drawing.Icon

    ''' <summary>
    ''' Guards intBarrierState changes shared by OnTick and StopTimer, which can run on different
    ''' threads.
    ''' </summary>
    Private ReadOnly tmLock As New Object()

    Public Sub New()
        MyClass.New(100, 0, 100)
    End Sub

    ''' <summary>
    ''' Order matters: the range is stored before NumberOfPoints so SetLenght computes the step from
    ''' it and sizes the history; the value is then placed at Min and the step recomputed. A count
    ''' below 1 is reported through MessageManager and not stored.
    ''' </summary>
    Public Sub New(ByVal Max As Single, ByVal Min As Single, ByVal steps As Int64)
        MyBase.New()
        intRange.Max = Max
        intRange.Min = Min
        Me.NumberOfPoints = CType(steps, Int32)
        internalValue = intRange.Min
        ' Loaded as an embedded resource scoped by the runtime type, so a derived class in another
        ' namespace or assembly needs its own Scan.ico.
        intIcon = New Icon(Me.GetType(), "Scan.ico")
        UpdateValues()
    End Sub

    Property StepModule() As Single
        Get
            Return intStep
        End Get
        Set(ByVal value As Single)
            If value > 0 Then
                ' The step is turned into a point count and the stored step is recomputed from
                ' that count, so it can differ from the request: dx 100 with a step of 30 gives
                ' 3.33, rounded to 3 points, and a stored step of 33.33.
                Dim n As Double = CDbl(intRange.dx) / value
                ' Counts that would not fit in an Int32 are refused and reported, leaving step and
                ' points unchanged.
                If n >= Int32.MaxValue Then
                    RaiseSendMessage(Me, New MessageEventArgs("Too many points, must grow the Step", MessageEventArgs.EMessageType.EError))
                    RaiseEvent GetStepLimit(Me, New System.EventArgs()) 'limit check
                Else
                    SetLenght(CType(n, Int32), "Too many points, must grow the Step", "Step can't be negative or zero")
                End If
            Else
                RaiseSendMessage(Me, New MessageEventArgs("Step can't be negative or zero", MessageEventArgs.EMessageType.EError))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Each accepted count also recomputes the step and returns the value to Min.
    ''' </summary>
    <System.ComponentModel.Description("Numero de puntos utilizado en el Barrido")> Overridable Property NumberOfPoints() As Int32
        Get
            Return intNOfPoints
        End Get
        Set(ByVal Value As Integer)
            SetLenght(Value, "Too many points, was Setted to " & CStr(Int32.MaxValue), _
            "Number of Points can't be negative or zero")
        End Set
    End Property

    Property FireType() As FireTypes
        Get
            Return intFireType
        End Get
        Set(ByVal Value As FireTypes)
            intFireType = Value
        End Set
    End Property

    Property RunType() As BarrierRunTypes
        Get
            Return intRunType
        End Get
        Set(ByVal Value As BarrierRunTypes)
            intRunType = Value
        End Set
    End Property

    Property State() As ScannerState
        Get
            Return intBarrierState
        End Get
        Set(ByVal Value As ScannerState)
            intBarrierState = Value
            ' Any state other than BRunning stops the timer; setting BRunning does not start it,
            ' only StartTimer, Run or OnTick do.
            If Value <> ScannerState.BRunning Then
                tm.Stop()
            End If
        End Set
    End Property


    'the rutine put at minumum value at the end
    <System.ComponentModel.Browsable(False)> Overridable Property InitialValue() As Single
        Get
            Return intRange.Min
        End Get
        Set(ByVal Value As Single)
            ' Changing either end recomputes the step from the current point count and moves the
            ' value to Min; the history keeps its size and contents.
            intRange.Min = Value
            UpdateValues()
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> Overridable Property FinalValue() As Single
        Get
            Return intRange.Max
        End Get
        Set(ByVal Value As Single)
            intRange.Max = Value
            UpdateValues()
        End Set
    End Property

    <System.ComponentModel.Description("Rango interno de Barrido del Scanner")> Overridable Property Range() As RangeF
        Get
            Return intRange
        End Get
        Set(ByVal Rang As RangeF)
            intRange = Rang
            UpdateValues()
        End Set
    End Property

    Property TimeEvent() As Double
        Get
            Return tm.Interval
        End Get
        Set(ByVal Value As Double)
            ' Milliseconds between timed steps; takes effect on the running timer.
            tm.Interval = Value
        End Set
    End Property

    'set the direction of barrido
    Property Fordward() As Boolean
        Get
            Return blnGo
        End Get
        Set(ByVal Value As Boolean)
            blnGo = Value
        End Set
    End Property


    Property Value() As Single
        Get
            Return internalValue
        End Get
        Set(ByVal Val As Single)
            ' Out-of-range values are clamped, not rejected: with Min 0 and Max 100, 150 stores
            ' 100 and -5 stores 0. Neither DataChanged nor the history is touched.
            If Val <= intRange.Max Then
                If Val >= intRange.Min Then
                    internalValue = Val
                Else
                    internalValue = intRange.Min
                End If
            Else
                internalValue = intRange.Max
            End If
        End Set
    End Property


    ReadOnly Property IsAtTopValue() As Boolean
        Get
            ' Exact Single comparison; the clamping in BRunToTheEnd and in the Value setter lands
            ' exactly on Max, so those paths can make it True.
            Return internalValue = intRange.Max
        End Get
    End Property

    ReadOnly Property IsAtBottomValue() As Boolean
        Get
            Return internalValue = intRange.Min
        End Get
    End Property

    ReadOnly Property NextValue() As Single
        Get
            Dim v As Single
            ' Computes into a local, so internalValue stays put, but the limit handling still
            ' runs: at an end this can raise GetLimit, flip Fordward or set the state to BStopped.
            CalcNextValue(v)
            Return v
        End Get
    End Property

    ReadOnly Property PreviousValue() As Single
        Get
            ' Returns the current value, the one NextValue steps from.
            Return internalValue
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    ReadOnly Property OldValues() As Single()
        Get
            Return intOldValues
        End Get
    End Property

    ReadOnly Property CalculatedPosition() As Int32
        Get
            ' Index of the history slot written last.
            Return intOldValuesPtr
        End Get
    End Property


    Property Icon() As System.Drawing.Icon Implements garviTor.IIconnable.Icon
        Get
            Return intIcon
        End Get
        Set(ByVal Value As System.Drawing.Icon)
            ' Nothing is ignored, so the loaded icon is kept.
            If Not Value Is Nothing Then intIcon = Value
        End Set
    End Property

    Sub StartTimer()
        ' Only an internal fire type starts timed stepping; otherwise a message is sent and the
        ' state is left as it was.
        If intFireType = FireTypes.FInternal Then
            intBarrierState = ScannerState.BRunning
            tm.Start()
        Else
            MessageManager.Send(Me, New MessageEventArgs("Timer is Setted to External Fire"))
        End If
    End Sub

    Sub StopTimer()
        SyncLock tmLock
            ' Setting BStopped under the lock stops an OnTick already in progress from restarting
            ' the timer when it re-checks the state.
            tm.Enabled = False
            intBarrierState = ScannerState.BStopped
        End SyncLock
    End Sub

    Protected Sub OnTick(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tm.Elapsed

        Dim blnRun As Boolean
        SyncLock tmLock
            ' Switching BRunning to BPaused under the lock makes an overlapping Elapsed see a
            ' non-running state and skip, instead of stepping twice.
            blnRun = (Me.intBarrierState = ScannerState.BRunning)
            If blnRun Then intBarrierState = ScannerState.BPaused
        End SyncLock
        If blnRun Then
            ' The timer stays stopped while the step and Tick handlers run, so slow handlers delay
            ' the next tick rather than stacking ticks.
            If tm.Enabled Then tm.Stop()
            If blnGo Then
                StepForward()
            Else
                StepBackward()
            End If

            RaiseEvent Tick(Me, New EventArgs())
            SyncLock tmLock
                ' Restart only if nothing changed the state meanwhile: StopTimer, or BRunToTheEnd
                ' reaching its end inside the step calculation, sets BStopped and leaves the timer
                ' off.
                If intBarrierState = ScannerState.BPaused Then
                    intBarrierState = ScannerState.BRunning
                    tm.Start()
                End If
            End SyncLock
        Else
            MessageManager.Send(Me, New MessageEventArgs("Tick Skipped, Barrier is Bussy"))
        End If
    End Sub

    Sub Run()
        tm.Stop()

        ' Forward fill: slot 0 takes the current value and each later slot the next one; with Min
        ' 0, step 25 and 4 points the buffer becomes 0, 25, 50, 75 and the value ends at 75. The
        ' pointer stays on the last slot, so the next StepForward wraps to 0.
        If blnGo Then
            intOldValuesPtr = 0
            intOldValues(0) = internalValue
            While intOldValuesPtr < intOldValues.GetUpperBound(0)
                CalcNextValue(internalValue)
                intOldValuesPtr += 1
                intOldValues(intOldValuesPtr) = internalValue
            End While
            intOldValuesPtr = intOldValues.GetUpperBound(0)
        Else
            ' Backward fill walks from the current pointer down to slot 0, each slot taking the
            ' previous value, and leaves the pointer at 0.
            While (intOldValuesPtr >= 0)
                CalcPreviousValue(internalValue)
                intOldValues(intOldValuesPtr) = internalValue
                intOldValuesPtr -= 1
            End While
            intOldValuesPtr = 0
        End If

        ' Only an internal fire type continues as a timed scan after the fill.
        If intFireType = FireTypes.FInternal Then
            intBarrierState = ScannerState.BRunning
            tm.Start()
        End If
    End Sub


    Function StepForward() As Single
        ' Stopping here keeps an external step from interleaving with a timed one; OnTick restarts
        ' the timer afterwards while the state is still BPaused.
        tm.Stop()
        CalcNextValue(internalValue)
        StepForward = internalValue
        intOldValuesPtr += 1
        ' Wrapping to 0 after the last slot makes the buffer hold the most recent NumberOfPoints
        ' values.
        If intOldValuesPtr > intOldValues.GetUpperBound(0) Then intOldValuesPtr = 0
        intOldValues(intOldValuesPtr) = internalValue
        RaiseEvent DataChanged(Me, New System.EventArgs())
    End Function

    Function StepBackward() As Single
        tm.Stop()
        CalcPreviousValue(internalValue)
        StepBackward = internalValue
        intOldValuesPtr -= 1
        ' Mirrors StepForward's wrap, going from slot 0 to the last slot.
        If intOldValuesPtr < 0 Then intOldValuesPtr = intOldValues.GetUpperBound(0)
        intOldValues(intOldValuesPtr) = internalValue

        RaiseEvent DataChanged(Me, New System.EventArgs())
    End Function


    Sub Reset()
        ' Acts only when the value is above Min; it then clears the history by reallocating it and
        ' rewinds the pointer. At or below Min no event is raised.
        If internalValue > intRange.Min Then
            internalValue = intRange.Min
            intOldValuesPtr = 0
            ReDim intOldValues(intNOfPoints - 1)
            RaiseEvent DataChanged(Me, New System.EventArgs())

            RaiseEvent GetLimit(Me, New System.EventArgs()) 'limit check
        End If
    End Sub

    Sub SetToMax()
        ' Unlike Reset, the history contents are kept; only the pointer moves to slot 0.
        If internalValue < intRange.Max Then
            internalValue = intRange.Max
            intOldValuesPtr = 0
            RaiseEvent DataChanged(Me, New System.EventArgs())

            RaiseEvent GetLimit(Me, New System.EventArgs()) 'limit check
        End If
    End Sub

    ''' <summary>
    ''' Returns False at a limit. Callers pass internalValue itself as v, so each branch reads
    ''' internalValue before writing v. Outside BRunToTheEnd the stepped value is not clamped to the range.
    ''' </summary>
    Protected Overridable Function CalcNextValue(ByRef v As Single) As Boolean
        CalcNextValue = True
        ' BRunAndReStart: with Min 0, Max 100 and step 25, from 0 it yields 25, 50, 75, 100, then,
        ' being at Max, jumps to 0 and returns False.
        If intRunType = BarrierRunTypes.BRunAndReStart Then
            If (internalValue < intRange.Max) Then
                v = internalValue + intStep
            Else
                v = intRange.Min
                CalcNextValue = False
                RaiseEvent GetLimit(Me, New System.EventArgs()) 'limit check
            End If
        Else
            ' BRunGoAndCome: at Max going forward it steps back once and clears Fordward, at Min
            ' going backward it steps up and sets it, so OnTick's next call uses the other
            ' stepping method. From 75 forward with step 25: 100, then 75 with Fordward False.
            If intRunType = BarrierRunTypes.BRunGoAndCome Then
                If (internalValue < intRange.Max) AndAlso (blnGo) Then
                    v = internalValue + intStep
                ElseIf (internalValue > intRange.Min) AndAlso Not (blnGo) Then
                    v = internalValue - intStep
                ElseIf (internalValue >= intRange.Max) AndAlso (blnGo) Then
                    v = internalValue - intStep
                    blnGo = False
                    CalcNextValue = False
                    RaiseEvent GetLimit(Me, New System.EventArgs()) 'limit check
                Else
                    v = internalValue + intStep
                    blnGo = True
                    CalcNextValue = False
                    RaiseEvent GetLimit(Me, New System.EventArgs()) 'limit check
                End If
            Else
                ' BRunToTheEnd: an overshoot is clamped onto Max, and a call made at Max sets
                ' BStopped, so the OnTick re-check leaves the timer off.
                If intRunType = BarrierRunTypes.BRunToTheEnd Then
                    If (internalValue < intRange.Max) Then
                        v = internalValue + intStep
                        If v > intRange.Max Then v = intRange.Max
                    Else
                        v = intRange.Max
                        CalcNextValue = False
                        intBarrierState = ScannerState.BStopped
                        RaiseEvent GetLimit(Me, New System.EventArgs()) 'limit check
                    End If
                Else
                    'BreakPoint
                    System.Diagnostics.Debugger.Break()
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Mirror of CalcNextValue toward Min with the same False-at-limit rule. BRunAndReStart wraps
    ''' from Min to Max. BRunGoAndCome steps down regardless of Fordward and only bounces at Min,
    ''' toggling that flag.
    ''' </summary>
    Protected Overridable Function CalcPreviousValue(ByRef v As Single) As Boolean
        CalcPreviousValue = True
        If intRunType = BarrierRunTypes.BRunAndReStart Then
            If internalValue > intRange.Min Then
                v = internalValue - intStep
            Else
                v = intRange.Max
                CalcPreviousValue = False
                RaiseEvent GetLimit(Me, New System.EventArgs()) 'limit check
            End If
        Else
            If intRunType = BarrierRunTypes.BRunGoAndCome Then
                If internalValue > intRange.Min Then
                    v = internalValue - intStep
                Else
                    v = internalValue + intStep
                    blnGo = Not blnGo
                    CalcPreviousValue = False
                    RaiseEvent GetLimit(Me, New System.EventArgs()) 'limit check
                End If
            Else
                If intRunType = BarrierRunTypes.BRunToTheEnd Then
                    If internalValue > intRange.Min Then
                        v = internalValue - intStep
                        If v < intRange.Min Then v = intRange.Min
                    Else
                        v = intRange.Min
                        CalcPreviousValue = False
                        intBarrierState = ScannerState.BStopped
                        RaiseEvent GetLimit(Me, New System.EventArgs()) 'limit check
                    End If
                Else
                    System.Diagnostics.Debugger.Break()
                End If
            End If
        End If
    End Function

    Protected Overridable Sub UpdateValues()
        ' With dx 100 and 4 points the step is 25. DataChanged is raised only when the value
        ' actually had to move back to Min.
        intStep = intRange.dx / intNOfPoints
        If internalValue <> intRange.Min Then
            internalValue = intRange.Min
            RaiseEvent DataChanged(Me, New System.EventArgs())
        End If
    End Sub

    Protected Sub SetLenght(ByVal Lenght As Int32, ByVal intMaxErrorMsg As String, ByVal intMinErrorMsg As String)
        ' A count below 1 is reported with the caller's minimum message and changes nothing.
        If Lenght < 1 Then
            garviTor.MessageManager.Send(Me, New MessageEventArgs(intMinErrorMsg, MessageEventArgs.EMessageType.EError))
        Else
            If Lenght <= Int32.MaxValue Then
                intNOfPoints = Lenght
                Me.UpdateValues()
            Else
                intNOfPoints = Int32.MaxValue
                UpdateValues()
                MessageManager.Send(Me, New MessageEventArgs(intMaxErrorMsg, MessageEventArgs.EMessageType.EError))
                RaiseEvent GetStepLimit(Me, New System.EventArgs()) 'limit check
            End If
            ' Every accepted count reallocates the history, clearing the old values, but the
            ' pointer is left where it was unless it falls outside the new buffer.
            ReDim intOldValues(intNOfPoints - 1)
            If intOldValuesPtr > intOldValues.GetUpperBound(0) Then intOldValuesPtr = intOldValues.GetUpperBound(0)
        End If
    End Sub

    ''' <summary>
    ''' VB only lets the declaring class raise its events, so derived classes use these helpers;
    ''' this one ignores its arguments and sends Me with fresh EventArgs.
    ''' </summary>
    Protected Sub RaiseDataChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent DataChanged(Me, New System.EventArgs())
    End Sub

    Protected Sub RaiseSendMessage(ByVal sender As Object, ByVal e As MessageEventArgs)
        garviTor.MessageManager.Send(sender, e)
    End Sub

    ''' <summary>
    ''' Unlike RaiseDataChanged, passes the given sender and arguments on unchanged.
    ''' </summary>
    Protected Sub OnGetLimit(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent GetLimit(sender, e)
    End Sub


End Class
