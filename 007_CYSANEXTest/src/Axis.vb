' Draws one labeled axis line in a Direct3D scene: a segment from an origin along a direction
' vector scaled by a length, transformed by the camera's world, view and projection matrices. The
' properties set the origin, length, direction components, pixel width and label text. The three
' orientation properties each set a unit direction and a matching one-letter label together. Draw
' creates its line and font objects on first use from the device it is given and keeps them
' afterwards.
Imports System.Drawing
Imports System.Drawing.Imaging


Imports Microsoft
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D

Public Class Axis
    Inherits CYSANEX.Test.D3DgraphBase
    ''' <summary>
    ''' Direction components and the scale l; Draw puts the far end at O + l * (x, y, z).
    ''' </summary>
    Protected x, y, z, l As Single
    Dim w As Integer 'width
    Protected intLabelVisible As Boolean
    Protected O As Vector3
    Protected verts(1) As Vector3

    Protected lin As Direct3D.Line
    Dim drawingFont As Direct3D.Font
    Protected intLabel As String
    Dim currentFont As System.Drawing.Font
    Dim mesh3DText As Mesh
    Dim textMaterial As Material
    Dim objectTwo As Matrix

    ''' <summary>
    ''' Starts as a horizontal axis labeled "x" with length 2 and width 1, so with O left at zero
    ''' the segment runs to (2, 0, 0).
    ''' </summary>
    Public Sub New() ' Required for inheritance
        numvertices = 2
        IsHorizontal = True
        l = 2
        w = 1
    End Sub

    ''' <summary>
    ''' Draws the segment from O to O + l*(x, y, z) through the camera, and the label at its end
    ''' when LabelVisible.
    ''' </summary>
    Public Overrides Sub Draw(ByVal Device As Direct3D.Device, ByVal camera As Samples.DirectX.UtilityToolkit.ModelViewerCamera)
        ' Created lazily and then kept, so later calls reuse the line bound to the first device
        ' passed in.
        If lin Is Nothing Then lin = New Direct3D.Line(Device)
        verts(0) = O
        ' For example, O = (1, 0, 0), l = 2 and direction (0, 1, 0) put the far end at (1, 2, 0).
        verts(1) = New Vector3(O.X + l * x, O.Y + l * y, O.Z + l * z)
        lin.Width = w
        lin.Begin()
        lin.DrawTransform(verts, camera.WorldMatrix * camera.ViewMatrix * camera.ProjectionMatrix, Color.White)
        lin.End()
        ' While LabelVisible is False, neither the label nor its font is touched.
        If Not intLabelVisible Then Exit Sub
        If drawingFont Is Nothing Then
            currentFont = New System.Drawing.Font("Arial", 10)
            drawingFont = New Direct3D.Font(Device, currentFont)
        End If
        ' Projects the far end into viewport pixels so the label starts at the on-screen tip;
        ' Project takes the projection, view and then world matrices.
        Dim p As Vector3 = Vector3.Project(verts(1), Device.Viewport, camera.ProjectionMatrix, camera.ViewMatrix, camera.WorldMatrix)
        drawingFont.DrawText(Nothing, intLabel, CInt(p.X), CInt(p.Y), Color.White)
    End Sub

    Public Property LabelVisible() As Boolean
        Get
            Return intLabelVisible
        End Get
        Set(ByVal Value As Boolean)
            intLabelVisible = Value
        End Set
    End Property
    Public Property Label() As String
        Get
            Return intLabel
        End Get
        Set(ByVal Value As String)
            ' Nothing is stored as an empty string, so Draw has a string to hand to DrawText.
            If Value Is Nothing Then
                intLabel = ""
            Else
                intLabel = Value
            End If
        End Set
    End Property
    Public Property Origin() As Vector3
        Get
            Return O
        End Get
        Set(ByVal Value As Vector3)
            O = Value
        End Set
    End Property

    Public Property lenght() As Single
        Get
            Return l
        End Get
        Set(ByVal Value As Single)
            ' Zero and negative lengths throw, so l stays positive.
            If Value > 0 Then
                l = Value
            Else
                Throw New Exception("Lenght must be greater than 0")
            End If
        End Set
    End Property
    Public Property horizontalComponent() As Single
        Get
            Return x
        End Get
        Set(ByVal Value As Single)
            x = Value
        End Set
    End Property
    Public Property verticalComponent() As Single
        Get
            Return y
        End Get
        Set(ByVal Value As Single)
            y = Value
        End Set
    End Property
    Public Property deepComponent() As Single
        Get
            Return z
        End Get
        Set(ByVal Value As Single)
            z = Value
        End Set
    End Property
    Public Property Width() As Integer
        Get
            Return w
        End Get
        Set(ByVal Value As Integer)
            w = Value
        End Set
    End Property

    Public Property IsTrasversal() As Boolean
        Get
            ' True only for exactly (0, 0, 1); otherwise no Return runs and the getter yields the
            ' Boolean default, False.
            If x = 0 AndAlso y = 0 AndAlso z = 1 Then
                Return True
            Else
            End If
        End Get
        Set(ByVal Value As Boolean)
            ' Assigning False changes nothing; True sets the unit z direction and replaces the
            ' label with "z".
            If Value = True Then
                x = 0
                y = 0
                z = 1
                intLabel = "z"
            End If
        End Set
    End Property
    Public Property IsHorizontal() As Boolean
        Get
            ' True only for exactly (1, 0, 0); otherwise the getter yields False.
            If x = 1 AndAlso y = 0 AndAlso z = 0 Then
                Return True
            Else
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Value = True Then
                x = 1
                y = 0
                z = 0
                intLabel = "x"
            End If
        End Set
    End Property
    Public Property IsVertical() As Boolean
        Get
            ' True only for exactly (0, 1, 0); otherwise the getter yields False.
            If x = 0 AndAlso y = 1 AndAlso z = 0 Then
                Return True
            Else
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Value = True Then
                x = 0
                y = 1
                z = 0
                intLabel = "y"
            End If
        End Set
    End Property
End Class
