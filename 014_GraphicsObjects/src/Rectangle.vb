' Models a box whose geometry lives in the frame border intFrameBorder, drawn as an outline with
' an optional fill. The geometry properties forward to the frame border and repaint only when the
' value changes. A click inside toggles selection, Shift keeps or adds to it, and SelectMe shows
' the state by pen width. A left-button drag moves a selected, unlocked box. Ellipse reuses all of
' this and changes only its defaults, painting and cloning.
Imports garviTor.Utiles
Imports garviTor


Public Class RectangleObject
    Inherits GraphicBlockBase

    Sub New(ByVal ScreenRectangle As System.Drawing.Rectangle)

        MyBase.New(ScreenRectangle)

    End Sub

    Sub New(ByVal ScreenRectangle As System.Drawing.Rectangle, ByVal RenderControl As Control)

        MyBase.New(ScreenRectangle, RenderControl)

    End Sub

    Sub New(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal RenderControl As Control)

        MyBase.New(x, y, width, height, RenderControl)

    End Sub


    ''' <summary>
    ''' Pen width 1 matches the width SelectMe uses for an unselected box.
    ''' </summary>
    Protected Overrides Sub Initialize()

        IsResizing = 0
        intSizeable = True
        intVisible = True
        intFrameBorder = New FrameBorders(1, 1, 20, 10)
        intFrameBorder.Reset(1, 1, 1, 1)
        intGraphics.Pen.Color = Color.Brown
        intGraphics.Pen.Width = 1.0!
        intGraphics.Brush.Color = Color.Yellow

    End Sub

    ''' <summary>
    ''' Unlike SelectMe, setting this neither changes the pen width nor raises Selected.
    ''' </summary>
    Public Overrides Property IsSelected() As Boolean
        Get
            Return intIsSelected
        End Get
        Set(ByVal Value As Boolean)
            If intIsSelected = Value Then
                Exit Property
            End If
            intIsSelected = Value
            Refresh()
        End Set
    End Property
    ''' <summary>
    ''' Getters read the frame border's ScreenRectangle, while setters compare and write its own
    ''' Location, Size, Width, Height, X or Y.
    ''' </summary>
    Public Overrides Property Location() As System.Drawing.Point
        Get
            Return intFrameBorder.ScreenRectangle.Location
        End Get
        Set(ByVal Value As System.Drawing.Point)
            If intFrameBorder.Location = Value Then
                Exit Property
            End If
            intFrameBorder.Location = Value
            Refresh()
        End Set
    End Property
    Public Overridable Property Size() As System.Drawing.Size
        Get
            Return intFrameBorder.ScreenRectangle.Size
        End Get
        Set(ByVal Value As System.Drawing.Size)
            If intFrameBorder.Size = Value Then
                Exit Property
            End If
            intFrameBorder.Size = Value
            Refresh()
        End Set
    End Property
    Public Overridable Property Width() As Integer
        Get
            Return intFrameBorder.ScreenRectangle.Width
        End Get
        Set(ByVal Value As Integer)
            If intFrameBorder.Width = Value Then
                Exit Property
            End If
            intFrameBorder.Width = Value
            Refresh()
        End Set
    End Property
    Public Overridable Property Height() As Integer
        Get
            Return intFrameBorder.ScreenRectangle.Height
        End Get
        Set(ByVal Value As Integer)
            If intFrameBorder.Height = Value Then
                Exit Property
            End If
            intFrameBorder.Height = Value
            Refresh()
        End Set
    End Property
    Public Overridable Property X() As Integer
        Get
            Return intFrameBorder.ScreenRectangle.X
        End Get
        Set(ByVal Value As Integer)
            If intFrameBorder.X = Value Then
                Exit Property
            End If
            intFrameBorder.X = Value
            Refresh()
        End Set
    End Property
    Public Overridable Property Y() As Integer
        Get
            Return intFrameBorder.ScreenRectangle.Y
        End Get
        Set(ByVal Value As Integer)
            If intFrameBorder.Y = Value Then
                Exit Property
            End If
            intFrameBorder.Y = Value
            Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Setting the whole rectangle repaints once, whereas setting X, Y, Width and Height one by one
    ''' can repaint four times.
    ''' </summary>
    Overloads Property ScreenRectangle() As System.Drawing.Rectangle
        Get
            Return intFrameBorder.ScreenRectangle
        End Get
        Set(ByVal Value As System.Drawing.Rectangle)
            If intFrameBorder.ScreenRectangle = Value Then
                Exit Property
            End If
            intFrameBorder.ScreenRectangle = Value
            Refresh()
        End Set
    End Property
    Protected Overrides Sub On_KeyDown(ByVal sender As Object, ByVal k As System.Windows.Forms.KeyEventArgs)

        ' Delete only raises BeforeDeleted, and only while selected; removing the box is left to
        ' handlers.
        If k.KeyCode = Keys.Delete Then
            If intIsSelected Then
                RaiseBeforeDeleted(Me, New EventArgs)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Do all the things necessary to do, when mousedown event is raised
    ''' </summary>
    Protected Overrides Sub On_MouseDown(ByVal sender As Object, ByVal m As System.Windows.Forms.MouseEventArgs)

        ' Inside the box, a plain click toggles selection and Shift+click always selects.
        ' ModifierKeys must equal Shift exactly, so Ctrl+Shift counts as a plain click.
        If intFrameBorder.ScreenRectangle.Contains(m.X, m.Y) Then

            If Windows.Forms.Control.ModifierKeys <> Keys.Shift Then
                SelectMe(Not intIsSelected)
            Else
                SelectMe(True)
            End If

        ElseIf intIsSelected And Windows.Forms.Control.ModifierKeys <> Keys.Shift Then

            ' A plain click outside deselects, while Shift+click outside keeps the selection, so
            ' several boxes can stay selected.
            SelectMe(False)

        End If

        MouseOldPos = m.Location
        RaiseOnMousedown(Me, m)

    End Sub

    ''' <summary>
    ''' Dragging with the left button moves a selected box that is not locked.
    ''' </summary>
    Protected Overrides Sub On_MouseMove(ByVal sender As Object, ByVal m As System.Windows.Forms.MouseEventArgs)

        ' MouseOldPos moves only while dragging, and each press resets it, so every drag is
        ' measured from its own press point.
        If m.Button = MouseButtons.Left And intIsSelected And Not intIsLocked Then
            Move(m.X - MouseOldPos.X, m.Y - MouseOldPos.Y)
            MouseOldPos = m.Location
        End If
        RaiseMouseMove(Me, m)

    End Sub

    Protected Overrides Sub On_MouseUp(ByVal sender As Object, ByVal m As System.Windows.Forms.MouseEventArgs)

        ' Releasing outside the box deselects it unless Shift is held.
        If Not intFrameBorder.ScreenRectangle.Contains(m.X, m.Y) Then

            If intIsSelected Then

                If Windows.Forms.Control.ModifierKeys <> Keys.Shift Then

                    SelectMe(False)

                End If

            End If

        End If

        IsResizing = 0
        RenderControl.Cursor = Cursors.Default
        RaiseMouseUp(Me, m)

    End Sub

    ''' <summary>
    ''' Selecting sets pen width 2 and raises Selected; deselecting sets width 1 and raises nothing;
    ''' both repaint. Any other pen width is lost, so a width of 3 becomes 1 after the first
    ''' deselect.
    ''' </summary>
    Protected Overridable Sub SelectMe(ByVal blnSelect As Boolean)

        intIsSelected = blnSelect

        If blnSelect Then

            intGraphics.Pen.Width = 2

            RaiseSelected(Me, New EventArgs())

        Else

            intGraphics.Pen.Width = 1

        End If

        Refresh()

    End Sub

    Public Overrides Sub Redraw(ByVal sender As Object, ByVal p As System.Windows.Forms.PaintEventArgs)

        If intVisible = True Then
            ' The fill follows ScreenRectangle and the outline follows DataRectangle.
            If intFilled Then
                p.Graphics.FillRectangle(intGraphics.Brush, intFrameBorder.ScreenRectangle)
            End If
            p.Graphics.DrawRectangle(intGraphics.Pen, intFrameBorder.DataRectangle)
        End If

    End Sub

    Public Overrides Function Clone() As Object
        Dim c As Object
        ' The copy starts with this box's rectangle and render control before CloneCommon runs.
        c = New RectangleObject(ScreenRectangle, RenderControl)
        CloneCommon(c)
        Return c
    End Function

End Class
