' Stand-in for the Microsoft.DirectX namespace of Managed DirectX: only the members the program
' calls. Nothing here renders; these values are never handed to a device.
Namespace Microsoft.DirectX

    Public Structure Vector3
        Public X, Y, Z As Single
        Public Sub New(ByVal x As Single, ByVal y As Single, ByVal z As Single)
            Me.X = x : Me.Y = y : Me.Z = z
        End Sub
        ''' <summary>Screen position of v; the stand-in has no viewport to project on and returns v.</summary>
        Public Shared Function Project(ByVal v As Vector3, ByVal viewport As Direct3D.Viewport, ByVal projection As Matrix, ByVal view As Matrix, ByVal world As Matrix) As Vector3
            Return v
        End Function
    End Structure

    Public Structure Vector4
        Public X, Y, Z, W As Single
    End Structure

    Public Structure Matrix
        Public M11, M12, M13, M14, M21, M22, M23, M24, M31, M32, M33, M34, M41, M42, M43, M44 As Single
        Public Shared Operator *(ByVal a As Matrix, ByVal b As Matrix) As Matrix
            Return New Matrix
        End Operator
    End Structure

    Public Structure Quaternion
        Public X, Y, Z, W As Single
        Public Sub New(ByVal x As Single, ByVal y As Single, ByVal z As Single, ByVal w As Single)
            Me.X = x : Me.Y = y : Me.Z = z : Me.W = w
        End Sub
    End Structure

    Public Class GraphicsStream
        Implements IDisposable
        Public Sub Write(ByVal value As Object)
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
