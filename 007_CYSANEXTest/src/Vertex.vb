' Vertex with a position and a four-component color, described by Format as position plus diffuse.
Imports Microsoft
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D

Public Structure Vertex
    Public Shared Format As VertexFormats = VertexFormats.Position Or VertexFormats.Diffuse
    ''' <summary>
    ''' Sets only the position; color keeps its zero default.
    ''' </summary>
    Public Sub New(ByVal x As Single, ByVal y As Single, ByVal z As Single)
        Me.posicion.X = x
        Me.posicion.Y = y
        Me.posicion.Z = z
    End Sub


    Public posicion As Vector3
    Public color As Vector4
End Structure
