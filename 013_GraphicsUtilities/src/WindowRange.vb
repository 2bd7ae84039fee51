' Draws a horizontal range cursor on a VisorXYAdvanced plot: a "(" bracket at Min, a ")" bracket
' at Max and a tick at the centre, all on the y = 0 line, with an optional label, range text and a
' pinch toggle button. The range is kept in data units, and UpdateRects rebuilds three pixel hit
' areas from it whenever the range or the visor's scale changes. Mouse handlers on the visor's
' render control pick a hit area on press and turn each move into a data-unit delta. That delta
' resizes or shifts the range through the Min, Max and Center setters, each of which raises
' RangeChange. While the pinch button is pushed, the side grabbed last before pushing it stays
' fixed, so later drags move only the other bound.
Option Strict On
Imports System.Drawing
Imports GraphicsObjects
Imports CYSANEX.Math


Partial Public Class WindowRange
    Inherits CursorBase


#Region " Private variables "

    ''' <summary>
    ''' Range in data units; every setter below writes here, then calls UpdateRects and raises
    ''' RangeChange.
    ''' </summary>
    Private intRange As RangeF
    Protected intMoveable As Boolean
    Protected intSizeable As Boolean
    Protected WithEvents objVisor2D As VisorXYAdvanced
    Protected WithEvents intPinchBtn As BVButton
    Protected intSelected As Boolean
    ''' <summary>
    ''' Pointer position at the last handled mouse event; each move step measures from here and then
    ''' overwrites it, so deltas are incremental rather than measured from the press point.
    ''' </summary>
    Private intMousePos As Point
    ''' <summary>
    ''' Which part the current drag holds, set on press and cleared on release; while it is none,
    ''' OnMouseMove does nothing.
    ''' </summary>
    Private intMouseCath As EmouseCatch
    ''' <summary>
    ''' Side that pinch mode keeps fixed; it is updated on press only while the pinch button is not
    ''' pushed, so pushing the button freezes the side grabbed last.
    ''' </summary>
    Private intPinchBtnLocation As ECursorFixed
    ''' <summary>
    ''' Pixel hit areas: index 0 is the left handle, 1 the body between the handles, 2 the right
    ''' handle; they are also filled as the highlight when selected.
    ''' </summary>
    Private intRects(2) As Rectangle
    Protected intShowPinch As EShowOptions
    Protected intIsTextVisible As EShowOptions
    Protected intIsLocationVisible As EShowOptions

#End Region

#Region " Public definitions "

    Public Event RangeChange(ByVal sender As Object, ByVal e As System.EventArgs)

    Private Enum ECursorFixed
        none
        Left
        rigth
        center
    End Enum
    Private Enum EmouseCatch
        none
        Left
        rigth
        center
    End Enum

#End Region

#Region " New "
    Public Sub New(ByVal Visor2D As VisorXYAdvanced, ByVal InitialRange As RangeF)
        MyBase.New(Visor2D.RenderControl)
        intRange = InitialRange
        objVisor2D = Visor2D
        intPen.Width = 2
        intBrshBack.Color = Color.FromArgb(100, Color.Gray)
        ' The button starts at (1, 10) and only moves when a press lands on a hit area; it is
        ' given two bitmaps built from embedded icons.
        intPinchBtn = New BVButton(intControl, New Point(1, 10), _
                    New Icon(Me.GetType(), "PinchH.ico").ToBitmap, _
                    New Icon(Me.GetType(), "PinchV.ico").ToBitmap)
        intPinchBtn.ButtonStyle = EButtonStyle.ButtonToggle
        intPinchBtn.Size = New Size(25, 25)

        intShowPinch = EShowOptions.WhenSelected
        intIsLocationVisible = EShowOptions.WhenSelected
        intIsTextVisible = EShowOptions.WhenSelected
        intLabel = "Range1"

        intSizeable = True
        intMoveable = True

        ' Needs objVisor2D assigned above, since the hit areas are computed through the visor's
        ' scale.
        UpdateRects()

        AddHandler intControl.MouseDown, AddressOf Me.OnMouseDown
        AddHandler intControl.MouseMove, AddressOf Me.OnMouseMove
        AddHandler intControl.MouseUp, AddressOf Me.OnMouseUp
        ' Hooked so the pixel hit areas follow the visor's scale changes; SelectedObject unhooks
        ' these same four handlers before switching visors.
        AddHandler Visor2D.ScaleChange, AddressOf Me.OnScaleChange

    End Sub
#End Region

#Region " Visualization properties "
    <ComponentModel.Browsable(False)> _
    Public Property IsTextVisible() As EShowOptions
        Get
            Return intIsTextVisible
        End Get
        Set(ByVal Value As EShowOptions)
            If intIsTextVisible <> Value Then
                intIsTextVisible = Value
                intControl.Refresh()
            End If
        End Set
    End Property
    <ComponentModel.Browsable(False)> _
    Public Property ShowPinch() As EShowOptions
        Get
            Return intShowPinch
        End Get
        Set(ByVal Value As EShowOptions)
            If intShowPinch <> Value Then
                intShowPinch = Value
                intControl.Refresh()
            End If
        End Set
    End Property
    <ComponentModel.Browsable(False)> _
    Public Property IsPositionVisible() As EShowOptions
        Get
            Return intIsLocationVisible
        End Get
        Set(ByVal Value As EShowOptions)
            If intIsLocationVisible <> Value Then
                intIsLocationVisible = Value
                intControl.Refresh()
            End If
        End Set
    End Property
    <ComponentModel.Browsable(False)> _
    Public Property SelectedObject() As VisorBase
        Get
            Return objVisor2D
        End Get
        Set(ByVal Value As VisorBase)

            ' Handlers come off the old control and visor before the swap, so events from the old
            ' visor stop reaching this cursor.
            If Not objVisor2D Is Nothing Then
                RemoveHandler intControl.MouseDown, AddressOf Me.OnMouseDown
                RemoveHandler intControl.MouseMove, AddressOf Me.OnMouseMove
                RemoveHandler intControl.MouseUp, AddressOf Me.OnMouseUp
                RemoveHandler objVisor2D.ScaleChange, AddressOf Me.OnScaleChange
            End If
            ' CType throws InvalidCastException if Value is a VisorBase that is not a
            ' VisorXYAdvanced; Nothing is accepted and leaves the cursor unhooked.
            objVisor2D = CType(Value, VisorXYAdvanced)

            If Not objVisor2D Is Nothing Then
                ' The cursor adopts the new visor's render control, so later mouse events and the
                ' Refresh calls in the setters go to it.
                intControl = objVisor2D.RenderControl
                AddHandler intControl.MouseDown, AddressOf Me.OnMouseDown
                AddHandler intControl.MouseMove, AddressOf Me.OnMouseMove
                AddHandler intControl.MouseUp, AddressOf Me.OnMouseUp
                AddHandler objVisor2D.ScaleChange, AddressOf Me.OnScaleChange
            End If

        End Set
    End Property
    Public Overrides Property ForeColor() As System.Drawing.Color
        Get
            ForeColor = intPen.Color
        End Get
        Set(ByVal Value As System.Drawing.Color)
            intPen.Color = Value
        End Set
    End Property
    <ComponentModel.Browsable(False)> _
    Public Property Moveable() As Boolean
        Get
            Return intMoveable
        End Get
        Set(ByVal Value As Boolean)
            intMoveable = Value
        End Set
    End Property
    <ComponentModel.Browsable(False)> _
    Public Property Sizeable() As Boolean
        Get
            Return intSizeable
        End Get
        Set(ByVal Value As Boolean)
            intSizeable = Value
        End Set
    End Property
    Public Property Center() As Single
        Get
            Center = intRange.Center
        End Get
        Set(ByVal Value As Single)
            ' Shifts both bounds by the same amount, keeping the width: range 2..6 (centre 4) set
            ' to 10 becomes 8..12. It goes through Range, so RangeChange fires once.
            Range = New RangeF(intRange.Min + Value - intRange.Center, intRange.Max + Value - intRange.Center)
        End Set
    End Property
#End Region

#Region " Public properties "
    <ComponentModel.Browsable(False)> _
    Public Property Max() As Single
        Get
            Max = intRange.Max
        End Get
        Set(ByVal Value As Single)
            intRange.Max = Value
            UpdateRects()
            ' Raised on every change, including each of the two bound updates that a single drag
            ' step makes.
            RaiseEvent RangeChange(Me, New System.EventArgs)
        End Set
    End Property
    <ComponentModel.Browsable(False)> _
    Public Property Min() As Single
        Get
            Min = intRange.Min
        End Get
        Set(ByVal Value As Single)
            intRange.Min = Value
            UpdateRects()
            RaiseEvent RangeChange(Me, New System.EventArgs)
        End Set
    End Property
    Public Property Range() As RangeF
        Get
            Range = intRange
        End Get
        Set(ByVal Value As RangeF)
            intRange = Value
            UpdateRects()
            RaiseEvent RangeChange(Me, New System.EventArgs)
        End Set
    End Property
#End Region

#Region " Redraw and Refresh "

    Public Overrides Sub Redraw(ByVal sender As Object, ByVal p As System.Windows.Forms.PaintEventArgs)
        Dim YY As Integer
        Dim XX As Integer

        If Not intVisible Then Exit Sub

        If intSelected Then
            ' The hit areas double as the selection highlight.
            p.Graphics.FillRectangles(intBrshBack, intRects)
        End If

        XX = CInt(objVisor2D.SCalcX(intRange.Center))
        YY = CInt(objVisor2D.SCalcY(0))

        ' Each bracket is a 90° arc of a 20x20 circle whose box lies inside the range. The Max arc
        ' spans -45° to 45° and ends at the Max pixel; the Min arc spans 135° to 225° and starts
        ' at the Min pixel, matching intRects(2) and intRects(0).
        p.Graphics.DrawArc(intPen, CInt(objVisor2D.SCalcX(intRange.Max)) - 20, YY - 10, 20, 20, -45, 90)
        p.Graphics.DrawArc(intPen, CInt(objVisor2D.SCalcX(intRange.Min)), YY - 10, 20, 20, 135, 90)
        p.Graphics.DrawLine(intPen, XX, YY - 10, XX, YY + 10)
        ' The range text sits 42 px and the label 27 px above the y = 0 line, both starting at the
        ' centre pixel.
        If intIsLocationVisible = EShowOptions.Always OrElse (intIsLocationVisible = EShowOptions.WhenSelected AndAlso intSelected) Then
            p.Graphics.DrawString(intRange.ToString, intFont, intBrush, CSng(objVisor2D.SCalcX(intRange.Center)), CSng(objVisor2D.SCalcY(0) - 42))
        End If


        If intIsTextVisible = EShowOptions.Always OrElse (intIsTextVisible = EShowOptions.WhenSelected AndAlso intSelected) Then
            p.Graphics.DrawString(intLabel, intFont, intBrush, CSng(objVisor2D.SCalcX(intRange.Center)), CSng(objVisor2D.SCalcY(0) - 27))
        End If

        If intShowPinch = EShowOptions.Always OrElse (intShowPinch = EShowOptions.WhenSelected AndAlso intSelected) Then
            intPinchBtn.Redraw(sender, p)
        End If


    End Sub

    Public Overrides Sub Refresh()
        ' Repaints the whole visor rather than only this cursor.
        objVisor2D.Refresh()
    End Sub

#End Region

#Region " Private methods "

    Protected Sub OnScaleChange(ByVal sender As Object, ByVal e As System.EventArgs)

        UpdateRects()

    End Sub

    Protected Sub OnMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Ends the drag; selection stays, so the highlight and WhenSelected items remain until a
        ' press misses every hit area.
        intMouseCath = EmouseCatch.none
        Refresh()
    End Sub

    Protected Sub OnMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' A hidden region takes no drag, as it draws nothing.
        If Not intVisible Then Exit Sub
        ' Hit order matters on narrow ranges: the body has zero width below 40 px, and where the
        ' two handles overlap the left one wins.
        If intRects(0).Contains(e.X, e.Y) Then
            intMouseCath = EmouseCatch.Left
            If Not intPinchBtn.Pushed Then intPinchBtnLocation = ECursorFixed.Left
            intMousePos = e.Location
            intSelected = True
        ElseIf intRects(2).Contains(e.X, e.Y) Then
            intMouseCath = EmouseCatch.rigth
            If Not intPinchBtn.Pushed Then intPinchBtnLocation = ECursorFixed.rigth

            intMousePos = e.Location
            intSelected = True
        ElseIf intRects(1).Contains(e.X, e.Y) Then
            intMouseCath = EmouseCatch.center
            If Not intPinchBtn.Pushed Then intPinchBtnLocation = ECursorFixed.center
            intMousePos = e.Location
            intSelected = True
        Else
            intMouseCath = EmouseCatch.none
            If Not intPinchBtn.Pushed Then intPinchBtnLocation = ECursorFixed.none
            intSelected = False
        End If
        ' Runs after intMouseCath is set, since the button is placed next to the grabbed part.
        UpdateBtnLocation()
        Refresh()
    End Sub

    Protected Sub OnMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim dx As Single

        If intMouseCath = EmouseCatch.none Then Exit Sub
        If intSizeable Then
            If Not intPinchBtn.Pushed Then
                ' Unpinned, a handle drag resizes symmetrically about the centre: dragging the
                ' left handle 5 units right gives Min + 5 and Max - 5, so 0..20 becomes 5..15; the
                ' right handle does the mirror.
                dx = CalcScaledDX(e.X, intMousePos.X)
                If intMouseCath = EmouseCatch.Left Then
                    Me.Min = Min + dx
                    Me.Max = Max - dx
                    Refresh()
                    intMousePos = e.Location
                    Exit Sub
                ElseIf intMouseCath = EmouseCatch.rigth Then
                    Me.Min = Min - dx
                    Me.Max = Max + dx
                    Refresh()
                    intMousePos = e.Location
                    Exit Sub
                End If
            ElseIf intMouseCath = EmouseCatch.rigth AndAlso intPinchBtnLocation = ECursorFixed.Left Then
                Me.Max += CalcScaledDX(e.X, intMousePos.X)
                Refresh()
                intMousePos = e.Location
                Exit Sub
            ElseIf intMouseCath = EmouseCatch.Left AndAlso intPinchBtnLocation = ECursorFixed.rigth Then
                Me.Min += CalcScaledDX(e.X, intMousePos.X)
                Refresh()
                intMousePos = e.Location
                Exit Sub
            ElseIf intMouseCath = EmouseCatch.Left AndAlso intPinchBtnLocation = ECursorFixed.Left Then
                Exit Sub
            ElseIf intMouseCath = EmouseCatch.rigth AndAlso intPinchBtnLocation = ECursorFixed.rigth Then
                Exit Sub
            End If
        End If
        ' Reached when sizing is off or the sizing branch did not handle the drag, for example a
        ' body drag.
        If intMoveable Then
            ' While pinched, handle drags that reach here resize symmetrically as in the unpinched
            ' case, and a body drag does nothing.
            If intPinchBtn.Pushed Then
                dx = CalcScaledDX(e.X, intMousePos.X)
                If intMouseCath = EmouseCatch.Left Then
                    Me.Min = Min + dx
                    Me.Max = Max - dx
                    Me.Refresh()
                    intMousePos = e.Location
                    Exit Sub
                ElseIf intMouseCath = EmouseCatch.rigth Then
                    Me.Min = Min - dx
                    Me.Max = Max + dx
                    Me.Refresh()
                    intMousePos = e.Location
                    Exit Sub
                End If
            ElseIf intMouseCath = EmouseCatch.center Then
                ' A body drag shifts the whole range by the pointer's travel in data units,
                ' keeping its width.
                Me.Center = Me.Center + CalcScaledDX(e.X, intMousePos.X)
                Refresh()
            End If
        End If
        ' Updated on every path that did not exit early, so the next delta starts from here.
        intMousePos = e.Location
    End Sub

    Private Sub UpdateBtnLocation()
        ' A pushed button stays where it was, marking the fixed side.
        If intPinchBtn.Pushed Then Exit Sub
        If intMouseCath = EmouseCatch.Left Then
            ' The button sits 22 px above a handle's top-left corner, or 55 px above the body's.
            intPinchBtn.Location = intRects(0).Location
            intPinchBtn.Y -= 22
        ElseIf intMouseCath = EmouseCatch.rigth Then
            intPinchBtn.Location = intRects(2).Location
            intPinchBtn.Y -= 22
        ElseIf intMouseCath = EmouseCatch.center Then
            intPinchBtn.Location = intRects(1).Location
            intPinchBtn.Y -= 55
        End If
    End Sub

    ''' <summary>
    ''' With the Min pixel at 100 and the Max pixel at 300, the handles span 100..120 and 280..300
    ''' and the body spans 120..280, all 20 px tall and centred on the y = 0 line.
    ''' </summary>
    Private Sub UpdateRects()
        Dim x1 As Double = objVisor2D.SCalcX(intRange.Min)
        Dim x2 As Double = objVisor2D.SCalcX(intRange.Max)
        Dim y0 As Double = objVisor2D.SCalcY(0)
        ' On a log or dB axis a bound or y = 0 has no pixel: the hit areas stay as they were.
        If Not (Math.Abs(x1) + Math.Abs(x2) + Math.Abs(y0) < Integer.MaxValue) Then Exit Sub
        ' A NaN fails the comparison above and exits as well, and the bound keeps these CInt
        ' conversions from overflowing.
        Dim xMin As Integer = CInt(x1)
        Dim xMax As Integer = CInt(x2)
        Dim yy As Integer = CInt(y0)
        intRects(0) = New Rectangle(xMin, yy - 10, 20, 20)
        intRects(2) = New Rectangle(xMax - 20, yy - 10, 20, 20)
        ' Width is clamped at 0 once the handles meet, so the body cannot be hit on ranges under
        ' 40 px.
        intRects(1) = New Rectangle(xMin + 20, yy - 10, Math.Max(0, xMax - xMin - 40), 20)
    End Sub

    ''' <summary>
    ''' Converts both pixel x values to data units before subtracting, so the result follows the
    ''' visor's axis mapping rather than a fixed pixel scale; x1 is the new position and x2 the old.
    ''' </summary>
    Private Function CalcScaledDX(ByVal x1 As Integer, ByVal x2 As Integer) As Single
        Return CSng(objVisor2D.SInvCalcX(x1) - objVisor2D.SInvCalcX(x2))
    End Function

#End Region

End Class
