Imports System.Drawing
Imports System.Windows.Forms
Imports System.ComponentModel
Imports garviTor

Partial Public Class LineCreator
    Private intGraphs As GraphicsObjectsContainer
    Protected WithEvents intControl As Control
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
