''' <summary>
''' Stores a line as a list of points drawn as connected segments, with optional point markers and a
''' wide light-blue highlight under the stroke while selected. Line keeps at most two points, while
''' PoliLine below keeps any number and hit-tests every segment. Contains asks SUtil, and only
''' UpdateAll rebuilds SUtil from the points, so a change made through Move or Remove needs an
''' UpdateAll afterwards. Between InitAdd and EndAdd, points are added without rebuilding SUtil and
''' clicks are ignored. During that time a preview set by DrawLine or DrawLines is drawn from the
''' last point.
''' </summary>
Public Class Line
    Inherits GraphicObjectBase


    ''' <summary>
    ''' Holds the uncommitted preview. Redraw joins the last stored point to its first entry and,
    ''' when it has two or more entries, also draws it as a polyline; EndAdd clears it.
    ''' </summary>
    Private intposiblePoints() As Point

    Public Sub New()
    End Sub

    Public Sub New(ByVal RenderControl As Control)
        MyBase.New(RenderControl)
    End Sub

    Protected Overrides Sub Initialize()
        MyBase.Initialize()
        Alist = New List(Of System.Drawing.Point)
        SUtil = New SuperPosicionUtility()
        GUtil = New GraphicUtilities(intGraphics.Pen)
        intShowPoints = True
        intSelectedPen = New Pen(Color.LightBlue)
        intSelectedPen.Width = 7.0!
    End Sub

    Protected Alist As List(Of System.Drawing.Point)
    Protected SUtil As SuperPosicionUtility
    Protected GUtil As GraphicUtilities
    Private intShowPoints As Boolean

    Private intSelectedPen As Pen
    Protected NotUpdate As Boolean

    Property ShowPoints() As Boolean
        Get
            Return intShowPoints
        End Get
        Set(ByVal Value As Boolean)

            intShowPoints = Value
            Refresh()

        End Set
    End Property

    ReadOnly Property Points() As Point()
        Get
            Return Alist.ToArray()
        End Get
    End Property

    Property Color() As Color
        Get
            Return intGraphics.Pen.Color
        End Get
        Set(ByVal Value As Color)

            intGraphics.Pen.Color = Value
            Refresh()

        End Set
    End Property

    Property Width() As Integer
        Get
            Return CInt(intGraphics.Pen.Width)
        End Get
        Set(ByVal Value As Integer)

            ' Only widths 1 to 3 are applied: setting 5 keeps the old width, yet the line still
            ' repaints.
            If (Value < 4 And Value > 0) Then
                intGraphics.Pen.Width = Value
            End If
            Refresh()

        End Set
    End Property

    Public Overrides Property Location() As System.Drawing.Point
        Get
            ' With no points the getter falls through and returns the default Point (0,0).
            If Alist.Count > 0 Then
                Return Alist.Item(0)
            End If
        End Get
        Set(ByVal Value As System.Drawing.Point)
            If Alist.Count > 0 Then
                ' Every point shifts by the offset of the first point: a first point of (10,20)
                ' and a new location of (15,18) move all points by (5,-2).
                Move(Value.X - Alist.Item(0).X, Value.Y - Alist.Item(0).Y)
                UpdateAll()
            End If
        End Set
    End Property

    ReadOnly Property Count() As Integer
        Get
            Return Alist.Count
        End Get
    End Property


    Public Overridable Sub InitAdd()
        NotUpdate = True
    End Sub

    Public Overridable Sub EndAdd()
        NotUpdate = False
        intposiblePoints = Nothing
        UpdateAll()
        Refresh()

    End Sub

    Public Overridable Sub Add(ByVal Corner As System.Drawing.Point)

        ' A third point drops the oldest, so adding A, B and C leaves B and C.
        If Alist.Count = 2 Then
            Alist.RemoveAt(0)
        End If

        Alist.Add(Corner)
        If NotUpdate Then
            Refresh()
        Else
            UpdateAll()
        End If

    End Sub

    Public Sub DrawLine(ByVal newCorner As Point)

        ReDim intposiblePoints(0)
        intposiblePoints(0) = newCorner

    End Sub

    Public Sub DrawLines(ByVal newCorners As Point())

        ' The caller's array itself is kept, so later changes to it show at the next paint.
        intposiblePoints = newCorners

    End Sub

    Public Overrides Sub Redraw(ByVal sender As System.Object, ByVal p As System.Windows.Forms.PaintEventArgs)

        Dim Linestemp As Point()

        If intVisible = False Then
            Exit Sub
        End If

        If Alist.Count > 1 Then


            ' The 7-pixel selection pen is drawn first so that the normal stroke sits on top.
            ' DrawLines needs two points, which is why the Count check above is there.
            If intIsSelected Then
                p.Graphics.DrawLines(intSelectedPen, Alist.ToArray())
            End If

            p.Graphics.DrawLines(intGraphics.Pen, Alist.ToArray())

            If intShowPoints Then
                GraphicUtilities.DrawPoints(p.Graphics, intGraphics.Pen, Alist.ToArray(), GraphicUtilities.ETypeOfPoint.RightTriangle, 3)

            End If

        End If


        If Not intposiblePoints Is Nothing And Alist.Count > 0 Then

            ReDim Linestemp(1)
            Linestemp(0) = Alist.Item(Alist.Count - 1)
            Linestemp(1) = intposiblePoints(0)
            p.Graphics.DrawLines(intGraphics.Pen, Linestemp)

            ' One preview point gives only the segment from the last stored point; two or more
            ' also draw the preview as its own polyline.
            If intposiblePoints.GetUpperBound(0) > 0 Then

                p.Graphics.DrawLines(intGraphics.Pen, intposiblePoints)

            End If

        End If


    End Sub


    ''' <summary>
    ''' Repaints but leaves SUtil stale; Location and On_MouseUp call UpdateAll afterwards.
    ''' </summary>
    Public Overrides Sub Move(ByVal Dx As Integer, ByVal Dy As Integer)

        For n As Integer = 0 To Alist.Count - 1

            Alist.Item(n) = New Point(Alist.Item(n).X + Dx, Alist.Item(n).Y + Dy)

        Next

        Refresh()

    End Sub

    Public Overridable Function Contains(ByVal X As Single, ByVal Y As Single) As Boolean

        Return SUtil.IntersectsWith(X, Y)

    End Function

    Protected Overridable Sub UpdateAll()

        SUtil.Clear()
        SUtil.Start()
        If Alist.Count > 1 Then
            SUtil.Add(Alist.Item(0), Alist.Item(1))
        End If
        SUtil.[End]()

    End Sub


    Protected Overrides Sub On_MouseDown(ByVal sender As System.Object, ByVal m As System.Windows.Forms.MouseEventArgs)

        If Not Me.NotUpdate Then
            ' A hit selects even a locked line, but only an unlocked one is grabbed for moving.
            If Contains(m.X, m.Y) Then
                If intIsLocked = False Then
                    intIHaveMouse = True
                    RenderControl.Cursor = Cursors.SizeAll
                    IsMoving = True
                End If
                intIsSelected = True
                RaiseSelected(Me, New EventArgs)

            Else
                intIsSelected = False
                ' MouseLeave is raised only if this line had been grabbed, which needs an earlier
                ' hit while unlocked.
                If intIHaveMouse Then
                    intIHaveMouse = False
                    RaiseMouseLeave(Me, m)
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' A grabbed line follows the mouse by the step since the last move.
    ''' </summary>
    Protected Overrides Sub On_MouseMove(ByVal sender As System.Object, ByVal m As System.Windows.Forms.MouseEventArgs)

        If IsMoving Then
            Move(m.X - MouseOldPos.X, m.Y - MouseOldPos.Y)
        End If
        MouseOldPos = m.Location
        RaiseMouseMove(Me, m)

    End Sub

    Protected Overrides Sub On_MouseUp(ByVal sender As System.Object, ByVal m As System.Windows.Forms.MouseEventArgs)

        If IsMoving Then
            UpdateAll()
        End If

        IsMoving = False
        IsResizing = 0
        RenderControl.Cursor = Cursors.Default

        RaiseMouseUp(Me, m)

    End Sub

    Protected Overrides Sub On_KeyDown(ByVal sender As System.Object, ByVal k As System.Windows.Forms.KeyEventArgs)

        If k.KeyCode = Keys.Delete And intIsSelected Then
            RaiseBeforeDeleted(Me, New EventArgs())
        End If

    End Sub

    ''' <summary>
    ''' Points are copied through the copy's own Add, so a PoliLine copy keeps all of them. Width
    ''' goes through its setter, so only widths 1 to 3 carry over.
    ''' </summary>
    Protected Overrides Sub CloneCommon(ByVal obj As GraphicObjectBase)
        MyBase.CloneCommon(obj)
        CType(obj, Line).Color = Me.Color
        For Each pt As Point In Me.Points
            CType(obj, Line).Add(pt)
        Next
        CType(obj, Line).Width = Me.Width
        CType(obj, Line).ShowPoints = Me.ShowPoints
        CType(obj, Line).Sizeable = Me.Sizeable
    End Sub

    Public Overrides Function Clone() As Object
        Dim c As Object
        c = New Line(RenderControl)
        CloneCommon(c)
        Return c
    End Function

End Class


Public Class PoliLine
    Inherits Line

    Public Sub New()
    End Sub

    Public Sub New(ByVal RenderControl As Windows.Forms.Control)
        MyBase.New(RenderControl)
    End Sub

    Public Overrides Sub Add(ByVal Corner As System.Drawing.Point)

        Alist.Add(Corner)

        If NotUpdate Then
            Refresh()
        Else
            UpdateAll()
        End If

    End Sub

    ''' <summary>
    ''' Adds every corner and rebuilds SUtil once, even between InitAdd and EndAdd, without
    ''' repainting.
    ''' </summary>
    Public Overridable Overloads Sub Add(ByVal Corners As Point())

        For Each p As Point In Corners
            Alist.Add(p)
        Next

        UpdateAll()

    End Sub


    ''' <summary>
    ''' Neither Remove overload rebuilds SUtil or repaints; both leave that to the caller.
    ''' </summary>
    Protected Sub Remove(ByVal i As Integer)

        Alist.RemoveAt(i)

    End Sub

    Public Overridable Function Remove(ByVal Corner As System.Drawing.Point) As Boolean

        If Alist.Contains(Corner) Then
            Return Alist.Remove(Corner)
        Else
            Return False
        End If

    End Function


    Protected Overrides Sub UpdateAll()

        SUtil.Clear()
        SUtil.Start()
        ' Registers one segment per neighbouring pair: 4 points give 0-1, 1-2 and 2-3. With fewer
        ' than two points the loop does not run.
        For n As Integer = 0 To Alist.Count - 2
            SUtil.Add(Alist.Item(n), Alist.Item(n + 1))
        Next
        SUtil.[End]()

    End Sub

    Public Overrides Function Clone() As Object
        Dim c As Object
        c = New PoliLine(RenderControl)
        CloneCommon(c)
        Return c
    End Function
End Class
