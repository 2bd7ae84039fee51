' Stand-in for the Microsoft.DirectX.Direct3D namespace of Managed DirectX: only the members the
' program calls. No device is ever created, so the drawing members below are never reached and do
' nothing.
Namespace Microsoft.DirectX.Direct3D

    Public Class Device
        ''' <summary>
        ''' Friend and parameterless, so code outside this assembly cannot build a Device, unlike
        ''' Managed DirectX, whose Device is created publicly from an adapter, device type, window,
        ''' flags and presentation parameters.
        ''' </summary>
        Friend Sub New()
        End Sub
        Public ReadOnly RenderState As New RenderStateManager
        Public Property VertexDeclaration As VertexDeclaration
        Public Property VertexShader As VertexShader
        Public Property Indices As IndexBuffer
        Public Property Viewport As Viewport
        ''' <summary>
        ''' Clear and the other Device methods here do nothing, whereas in Managed DirectX they
        ''' clear the target, begin and end a scene, bind a vertex stream and draw.
        ''' </summary>
        Public Sub Clear(ByVal flags As ClearFlags, ByVal color As System.Drawing.Color, ByVal zdepth As Single, ByVal stencil As Integer)
        End Sub
        Public Sub BeginScene()
        End Sub
        Public Sub EndScene()
        End Sub
        Public Sub SetStreamSource(ByVal streamNumber As Integer, ByVal streamData As VertexBuffer, ByVal offsetInBytes As Integer)
        End Sub
        Public Sub DrawIndexedPrimitives(ByVal primitiveType As PrimitiveType, ByVal baseVertex As Integer, ByVal minVertexIndex As Integer, ByVal numVertices As Integer, ByVal startIndex As Integer, ByVal primCount As Integer)
        End Sub
    End Class

    Public Class RenderStateManager
        Public Property Lighting As Boolean
        Public Property CullMode As Cull
    End Class

    Public Structure Viewport
        Public X, Y, Width, Height As Integer
    End Structure

    Public Structure VertexElement
        Public Stream, Offset As Short
        Public DeclarationType As DeclarationType
        Public DeclarationMethod As DeclarationMethod
        Public DeclarationUsage As DeclarationUsage
        Public UsageIndex As Byte
        Public Shared ReadOnly VertexDeclarationEnd As New VertexElement(255, 0, DeclarationType.Unused, DeclarationMethod.Default, DeclarationUsage.Position, 0)
        Public Sub New(ByVal stream As Short, ByVal offset As Short, ByVal declType As DeclarationType, ByVal declMethod As DeclarationMethod, ByVal declUsage As DeclarationUsage, ByVal usageIndex As Byte)
            Me.Stream = stream : Me.Offset = offset : DeclarationType = declType
            DeclarationMethod = declMethod : DeclarationUsage = declUsage : Me.UsageIndex = usageIndex
        End Sub
    End Structure

    Public Class VertexDeclaration
        Implements IDisposable
        Public Sub New(ByVal device As Device, ByVal elements() As VertexElement)
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class Macro
    End Class

    Public Class Include
    End Class

    Public Class EffectHandle
    End Class

    Public Class ShaderLoader
        ''' <summary>
        ''' Returns Nothing and leaves compilationErrors and constantTable unset. Managed DirectX
        ''' compiles the file and returns the shader code.
        ''' </summary>
        Public Shared Function CompileShaderFromFile(ByVal filename As String, ByVal functionName As String, ByVal defines() As Macro, ByVal includeFile As Include, ByVal profile As String, ByVal flags As ShaderFlags, ByRef compilationErrors As String, ByRef constantTable As ConstantTable) As GraphicsStream
            Return Nothing
        End Function
    End Class

    Public Class ConstantTable
        Implements IDisposable
        Public Function GetConstant(ByVal constant As EffectHandle, ByVal name As String) As EffectHandle
            Return Nothing
        End Function
        Public Sub SetValue(ByVal device As Device, ByVal handle As EffectHandle, ByVal value As Matrix)
        End Sub
        Public Sub SetValue(ByVal device As Device, ByVal handle As EffectHandle, ByVal value As Single)
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class VertexShader
        Implements IDisposable
        Public Sub New(ByVal device As Device, ByVal code As GraphicsStream)
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class IndexBuffer
        Implements IDisposable
        Public Sub New(ByVal typeIndexType As Type, ByVal numberIndices As Integer, ByVal device As Device, ByVal usage As Usage, ByVal pool As Pool)
        End Sub
        ''' <summary>
        ''' A new, empty GraphicsStream whose Write discards its values. In Managed DirectX, Lock
        ''' gives a stream over the buffer's own memory.
        ''' </summary>
        Public Function Lock(ByVal offsetToLock As Integer, ByVal sizeToLock As Integer, ByVal flags As LockFlags) As GraphicsStream
            Return New GraphicsStream
        End Function
        Public Sub Unlock()
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class VertexBuffer
        Implements IDisposable
        Public Sub New(ByVal typeVertexType As Type, ByVal numVerts As Integer, ByVal device As Device, ByVal usage As Usage, ByVal vertexFormat As VertexFormats, ByVal pool As Pool)
        End Sub
        Public Function Lock(ByVal offsetToLock As Integer, ByVal sizeToLock As Integer, ByVal flags As LockFlags) As GraphicsStream
            Return New GraphicsStream
        End Function
        Public Sub Unlock()
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class Manager
        ''' <summary>No adapter exists here, so no format is supported.</summary>
        Public Shared Function CheckDeviceFormat(ByVal adapter As Integer, ByVal deviceType As DeviceType, ByVal adapterFormat As Format, ByVal usage As Usage, ByVal resourceType As ResourceType, ByVal checkFormat As Format) As Boolean
            Return False
        End Function
    End Class

    Public Class Caps
        Public AdapterOrdinal As Integer
        Public DeviceType As DeviceType
        Public DeviceCaps As New DeviceCaps
        Public VertexShaderVersion As New Version(0, 0)
    End Class

    Public Class DeviceCaps
        Public SupportsHardwareTransformAndLight, SupportsPureDevice As Boolean
    End Class

    Public Class Sprite
        Implements IDisposable
        Public Sub New(ByVal device As Device)
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class Font
        Public Sub New(ByVal device As Device, ByVal font As System.Drawing.Font)
        End Sub
        ''' <summary>
        ''' Draws nothing and returns 0. The Managed DirectX method draws the text and returns its
        ''' height.
        ''' </summary>
        Public Function DrawText(ByVal sprite As Sprite, ByVal text As String, ByVal x As Integer, ByVal y As Integer, ByVal color As System.Drawing.Color) As Integer
            Return 0
        End Function
    End Class

    Public Class Line
        Public Sub New(ByVal device As Device)
        End Sub
        Public Property Width As Single
        Public Sub Begin()
        End Sub
        Public Sub DrawTransform(ByVal vertexList() As Vector3, ByVal transform As Matrix, ByVal color As System.Drawing.Color)
        End Sub
        Public Sub [End]()
        End Sub
    End Class

    Public Class Mesh
    End Class

    Public Structure Material
        Public Diffuse As System.Drawing.Color
    End Structure

    Public Structure SurfaceDescription
        Public Width, Height As Integer
    End Structure

    Public Structure ColorValue
        Public Red, Green, Blue, Alpha As Single
        Public Sub New(ByVal r As Single, ByVal g As Single, ByVal b As Single, ByVal a As Single)
            Red = r : Green = g : Blue = b : Alpha = a
        End Sub
        Public Function ToArgb() As Integer
            Return System.Drawing.Color.FromArgb(CInt(Alpha * 255), CInt(Red * 255), CInt(Green * 255), CInt(Blue * 255)).ToArgb()
        End Function
    End Structure

    Public Enum Cull
        None = 1
    End Enum

    <Flags()> Public Enum ClearFlags
        Target = 1
        ZBuffer = 2
    End Enum

    Public Enum PrimitiveType
        TriangleList = 4
    End Enum

    Public Enum DeclarationType
        Float3 = 2
        Float4 = 3
        Unused = 17
    End Enum

    Public Enum DeclarationMethod
        [Default] = 0
    End Enum

    Public Enum DeclarationUsage
        Position = 0
        Color = 10
    End Enum

    <Flags()> Public Enum ShaderFlags
        None = 0
    End Enum

    <Flags()> Public Enum Usage
        None = 0
        QueryPostPixelShaderBlending = &H80000
    End Enum

    Public Enum Pool
        [Default] = 0
    End Enum

    <Flags()> Public Enum LockFlags
        None = 0
    End Enum

    <Flags()> Public Enum VertexFormats
        None = 0
        Position = 2
        Diffuse = &H40
    End Enum

    Public Enum ResourceType
        Textures = 3
    End Enum

    Public Enum Format
        Unknown = 0
    End Enum

    Public Enum DeviceType
        Hardware = 1
        Reference = 2
    End Enum

    <Flags()> Public Enum CreateFlags
        PureDevice = &H10
        SoftwareVertexProcessing = &H20
        HardwareVertexProcessing = &H40
    End Enum

    Public Enum FontWeight
        Bold = 700
    End Enum

    Public Enum CharacterSet
        [Default] = 1
    End Enum

    Public Enum Precision
        [Default] = 0
    End Enum

    Public Enum FontQuality
        [Default] = 0
    End Enum

    Public Enum PitchAndFamily
        DefaultPitch = 0
    End Enum

End Namespace
