Imports System.Drawing
Imports System.Windows.Forms
Imports System.ComponentModel
Imports garviTor

Partial Public Class LineCreator
    Private intGraphs As GraphicsObjectsContainer
    Protected WithEvents intControl As Control
    Protected intLine As Line
Public Event LineCreated(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' New lines are orthogonal unless IsOrthogonal is later set to False.
    ''' </summary>
    Public Sub New(ByVal RenderControl As Control)
        MyBase.New()
        intControl = RenderControl
        intGraphs = New GraphicsObjectsContainer()
        intIsOrthogonal = True
    End Sub

    Dim EnableWire As Boolean
    Dim LastPoint As Point
    Dim WireWasCreated As Boolean
    Dim intIsOrthogonal As Boolean
    Dim intPosiblePoint(1) As Point
#Region "IsOrthogonal"
    Public Property IsOrthogonal() As Boolean
        Get
            Return intIsOrthogonal
        End Get
        Set(ByVal Value As Boolean)
            intIsOrthogonal = Value
        End Set
    End Property
#End Region

#Region "Line"
    Private lastwasX As Boolean
    Public ReadOnly Property Line() As Line
        Get
            Return intLine
        End Get
    End Property
    ''' <summary>
    ''' Arms the tool to build into the given line. A Nothing line throws instead of arming.
    ''' </summary>
    Public Sub Construct(ByVal Line As Line)
        If Line Is Nothing Then
            Throw New NullReferenceException
        End If
        EnableWire = True
        intLine = Line
    End Sub

#End Region

 
    ''' <summary>
    ''' A left click starts the wire at the cursor, or fixes the previewed legs and goes on from
    ''' their end.
    ''' </summary>
    Private Sub On_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles intControl.MouseDown
        If EnableWire And e.Button = MouseButtons.Left Then
            If WireWasCreated Then
                SetPosiblePoints(e.Location)
                ' With no second leg the first one was the last: the next preview starts across it.
                If intPosiblePoint(0) <> intPosiblePoint(1) Then
                    intLine.Add(intPosiblePoint(0))
                Else
                    lastwasX = Not lastwasX
                End If
                intLine.Add(intPosiblePoint(1))
            Else
                ' Between InitAdd and EndAdd the line ignores the clicks that build it.
                intLine.InitAdd()
                intLine.Add(e.Location)
                WireWasCreated = True
            End If
            LastPoint = e.Location
        End If
    End Sub

    Private Sub On_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles intControl.MouseMove
        If EnableWire And WireWasCreated Then
            SetPosiblePoints(e.Location)
            intLine.DrawLines(intPosiblePoint)
            intLine.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Corner and end of the wire from LastPoint to p: orthogonal legs along X first, or along Y
    ''' first after lastwasX; a straight segment when not orthogonal.
    ''' </summary>
    Private Sub SetPosiblePoints(ByVal p As Point)
        If Not intIsOrthogonal Then
            intPosiblePoint(0) = p
        ElseIf lastwasX Then
            intPosiblePoint(0) = New Point(LastPoint.X, p.Y)
        Else
            intPosiblePoint(0) = New Point(p.X, LastPoint.Y)
        End If
        intPosiblePoint(1) = p
    End Sub

    ''' <summary>
    ''' Only a right click finishes the line, and only while armed and after a wire exists.
    ''' </summary>
    Private Sub On_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles intControl.MouseUp
        If EnableWire And WireWasCreated And e.Button = MouseButtons.Right Then
            ' A line with a single point gets the first candidate point, so it ends with at least
            ' two.
            If intLine.Count = 1 Then
                intLine.Add(intPosiblePoint(0))
            End If
            intLine.EndAdd()
            ' The flags clear before the event, so handlers see a disarmed tool and another
            ' Construct call is needed.
            EnableWire = False
            WireWasCreated = False
            RaiseEvent LineCreated(Me, New EventArgs)
        End If
    End Sub
End Class
