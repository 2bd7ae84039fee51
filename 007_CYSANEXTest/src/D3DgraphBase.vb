' Abstract base for drawable scene objects: it holds vertex and index buffers with their counts
' and requires a Draw that takes the device and the camera.
Imports Microsoft
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D


Public MustInherit Class D3DgraphBase
    Protected vb As VertexBuffer
    Protected ib As IndexBuffer

    Protected numvertices As Integer
    Protected numindices As Integer

    Public MustOverride Sub Draw(ByVal Device As Direct3D.Device, ByVal camera As Samples.DirectX.UtilityToolkit.ModelViewerCamera)

End Class
