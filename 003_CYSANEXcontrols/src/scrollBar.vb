' Scroll logic with no geometry of its own. It keeps the range, the current value and the two step
' sizes, and moves the value by steps or by the mouse wheel. Each move is reported through
' OnScroll, with the old value rounded to a whole number. ScrollAreaRange and SetMidButtonLocation
' are empty here and overridden by the horizontal and vertical bars to place the thumb. Load sets
' the defaults and then places the thumb.
Imports System.Drawing.Drawing2D

<CLSCompliant(True), System.ComponentModel.DesignTimeVisible(False)> _
Public Class ScrollBar

    Protected Sub on_Load( _
    ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles MyBase.Load
        ' Defaults are a range of 0–100, a large step of 20 and a small step of 5. The thumb is
        ' placed only after these are set because the placement divides by Maximum.
        intStep = 20
        intSmallStep = 5
        intMax = 100
        intMin = 0
        SetMidButtonLocation()

    End Sub

    ''' <summary>
    ''' Range and value state, read and written directly by the subclasses' drag and placement code.
    ''' </summary>
    Protected intMax, intMin As Integer
    Protected intStep, intSmallStep As Single
    Protected intValue As Single

    Public Property Maximum() As Integer
        Get
            Return intMax
        End Get
        Set(ByVal Value As Integer)
            intMax = Value

        End Set
    End Property

    Public Property Minimum() As Integer
        Get
            Return intMin
        End Get
        Set(ByVal Value As Integer)
            intMin = Value
        End Set
    End Property

    <System.ComponentModel.DefaultValue(20)> _
    Public Property LargeChange() As Single
        Get
            Return intStep
        End Get
        Set(ByVal Value As Single)
            ' Zero or negative steps are rejected with an exception; any positive value replaces
            ' the step.
            If Value > 0 Then
                If intStep <> Value Then
                    intStep = Value
                End If
            Else
                Throw New Exception("Step muts be greater than zero")
            End If
        End Set
    End Property

    Public Property Value() As Single
        Get
            Return intValue
        End Get
        Set(ByVal Value As Single)
            ' Clamps to Minimum..Maximum, so with 0–100, 130 stores 100 and -5 stores 0. Neither a
            ' Scroll event nor a thumb move follows.
            If Value >= intMin And Value <= intMax Then
                intValue = Value
            ElseIf (Value < intMin) Then
                intValue = intMin
            Else
                intValue = intMax
            End If
        End Set
    End Property

    <System.ComponentModel.DefaultValue(5)> _
    Public Property SmallChange() As Single
        Get
            Return intSmallStep
        End Get
        Set(ByVal Value As Single)
            If Value > 0 Then
                If intSmallStep <> Value Then
                    intSmallStep = Value
                End If
            Else
                Throw New Exception("SmallStep muts be greater than zero")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Length of the track between the two arrows in pixels. It is zero here, and the horizontal
    ''' and vertical bars override it.
    ''' </summary>
    Protected Overridable ReadOnly Property ScrollAreaRange() As Integer
        Get
            Return 0
        End Get
    End Property

    Public Sub Increment()
        ' The step is added only below Maximum, and any overshoot is then clamped. Value 90 with
        ' step 20 becomes 110, which is clamped to 100 and reported as Last. At Maximum nothing
        ' changes, yet LargeIncrement still fires with equal old and new values.
        Dim i As Integer = intValue
        If intValue < intMax Then
            intValue += intStep
        End If
        If intValue > intMax Then
            intValue = intMax
            Me.OnScroll(New ScrollEventArgs(ScrollEventType.Last, _
            i, intValue, ScrollOrientation.VerticalScroll))
        Else
            Me.OnScroll(New ScrollEventArgs(ScrollEventType.LargeIncrement, _
            i, intValue, ScrollOrientation.VerticalScroll))
        End If
    End Sub

    Public Sub SmallIncrement()
        ' Works like Increment with the small step, so 97 plus 5 clamps to 100 and reports Last.
        Dim i As Integer = intValue
        If intValue < intMax Then
            intValue += intSmallStep
        End If
        If intValue > intMax Then
            intValue = intMax
            Me.OnScroll(New ScrollEventArgs(ScrollEventType.Last, _
            i, intValue, ScrollOrientation.VerticalScroll))
        Else
            Me.OnScroll(New ScrollEventArgs(ScrollEventType.SmallIncrement, _
            i, intValue, ScrollOrientation.VerticalScroll))
        End If
    End Sub

    Public Sub SmallDecrement()
        ' Mirror of SmallIncrement, so 3 minus 5 clamps to Minimum 0 and reports First.
        Dim i As Integer = intValue
        If intValue > intMin Then
            intValue -= intSmallStep
        End If
        If intValue < intMin Then
            intValue = intMin
            Me.OnScroll(New ScrollEventArgs(ScrollEventType.First, _
            i, intValue, ScrollOrientation.VerticalScroll))
        Else
            Me.OnScroll(New ScrollEventArgs(ScrollEventType.SmallDecrement, _
            i, intValue, ScrollOrientation.VerticalScroll))
        End If
    End Sub

    Public Sub Decrement()
        ' Mirror of Increment, so value 10 with step 20 becomes -10, which is clamped to 0 and
        ' reported as First.
        Dim i As Integer = intValue
        If intValue > intMin Then
            intValue -= intStep
        End If
        If intValue < intMin Then
            intValue = intMin
            Me.OnScroll(New ScrollEventArgs(ScrollEventType.First, _
            i, intValue, ScrollOrientation.VerticalScroll))
        Else
            Me.OnScroll(New ScrollEventArgs(ScrollEventType.LargeDecrement, _
            i, intValue, ScrollOrientation.VerticalScroll))
        End If
    End Sub

    Protected Overridable Sub Redraw(ByVal sender As Object, ByVal e As PaintEventArgs) Handles MyBase.Paint
        ' Draws an inset border in ForeColor around the whole control.
        With e.Graphics
            ControlPaint.DrawBorder(e.Graphics, New Rectangle(0, 0, Me.Width, Me.Height), Me.ForeColor, ButtonBorderStyle.Inset)
        End With
    End Sub

    ''' <summary>
    ''' Hook for subclasses to place the thumb from intValue; it does nothing here.
    ''' </summary>
    Protected Overridable Sub SetMidButtonLocation()

    End Sub

    Protected Sub On_MouseScroll(ByVal sender As Object, ByVal e As MouseEventArgs) Handles MyBase.MouseWheel

        ' A wheel notch of Delta 120 with step 20 moves the value by 24, and a positive Delta
        ' lowers it. Unlike Increment, the change is applied first and clamped afterwards, so
        ' passing either limit reports First or Last.
        Dim i As Integer = intValue
        intValue -= e.Delta * intStep / 100
        If intValue < intMin Then
            intValue = intMin
            Me.OnScroll(New ScrollEventArgs(ScrollEventType.First, _
            i, intValue, ScrollOrientation.VerticalScroll))
        ElseIf intValue > intMax Then
            intValue = intMax
            Me.OnScroll(New ScrollEventArgs(ScrollEventType.Last, _
            i, intValue, ScrollOrientation.VerticalScroll))
        ElseIf e.Delta > 0 Then
            Me.OnScroll(New ScrollEventArgs(ScrollEventType.LargeDecrement, _
            i, intValue, ScrollOrientation.VerticalScroll))
        Else
            Me.OnScroll(New ScrollEventArgs(ScrollEventType.LargeIncrement, _
            i, intValue, ScrollOrientation.VerticalScroll))
        End If
        ' Repositions the thumb after every wheel event, including clamped ones.
        SetMidButtonLocation()
    End Sub
End Class
