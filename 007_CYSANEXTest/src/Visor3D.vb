' Renders a square grid of complex samples as a colored 3D height surface through Direct3D and a
' compiled vertex shader. Samples arrive through SetComplexPlainValue, either as a whole matrix or
' cell by cell between BeginUpdate and EndUpdate. Each finite write stores the raw sample and
' projects it to a real height (module, real, imaginary or angle, optionally in decibels). Writes
' and property setters only raise pending-work flags. UpdateScreen, called before Draw, loads the
' shader constants and then rebuilds or refills the buffers as those flags ask. Initilize must run
' first so the shader, constant table and vertex declaration exist.
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D
Imports System.Drawing
Imports System.Drawing.Design
Imports CYSANEX.Math
Imports garviTor
Imports MidRange
Imports CYSANEX.controls
Imports CYSANEX.TopLevel.Parsing

''' <summary>
''' Clase que dibuja una superficie compleja.
''' </summary>
Partial Public Class Visor3D
    Inherits D3DgraphBase
    Implements ID3DManagable

    Private currentFont As System.Drawing.Font
    Private mesh3DText As Microsoft.DirectX.Direct3D.Mesh
    Private textMaterial As Microsoft.DirectX.Direct3D.Material
    ''' <summary>
    ''' Declared but not referenced anywhere in this class.
    ''' </summary>
    Private objectTwo As Microsoft.DirectX.Matrix
    Private Cutil As RGBFunctions

    ''' <summary>
    ''' Heights above this magnitude (or below its negative) are treated as overflow: they are
    ''' recorded in the overflow lists and their color is clamped to this bound.
    ''' </summary>
    Private Const defaultMax3DValue As Double = 10000000
    Private Max3DValue As Double

    ''' <summary>
    ''' Default grid size. 64 lies inside the 51..499 window that the NumberOfPoints setter accepts,
    ''' so the constructor's assignment takes effect.
    ''' </summary>
    Private Const constVerticesPerEdge As Integer = 64
    ''' <summary>
    ''' Half-width of the default analysis area, giving -10..10 on both axes.
    ''' </summary>
    Private Const DefaultLimit As Single = 10

    Private intState As EngineState

    ''' <summary>
    ''' The state stays Initializing until the end, so the NumberOfPoints assignment below allocates
    ''' the arrays without setting mustUpdate or raising VisorChange. The overflow lists and
    ''' intScale must exist before any value can be written or ResetScale runs.
    ''' </summary>
    Public Sub New()
        intState = EngineState.Initializing
        Max3DValue = defaultMax3DValue
        intScale = New BVScale
        Cutil = New RGBFunctions
        htblOverflows = New List(Of Integer())
        htblNegOverflows = New List(Of Integer())
        NumberOfPoints = constVerticesPerEdge
        intArea = New Areaf(New RangeF(-DefaultLimit, DefaultLimit), New RangeF(-DefaultLimit, DefaultLimit))
        intAutoScale = True
        intXAxis = New Axis
        intYAxis = New Axis : intYAxis.IsVertical = True
        intZAxis = New Axis : intZAxis.IsTrasversal = True
        ResetScale()
        intState = EngineState.Ready
    End Sub

    ''' <summary>
    ''' Builds the per-vertex layout the shader reads: a 3-float position at byte 0 and a 4-float
    ''' color at byte 12, one stream. It then compiles entry point Ripple as a vs_1_1 shader and
    ''' caches handles to its three constants, which UpdateScreen fills every frame. Must run before
    ''' UpdateScreen or Draw, since both use these objects.
    ''' </summary>
    Public Sub Initilize(ByVal Device As Microsoft.DirectX.Direct3D.Device)
        Dim vertexElements() = New VertexElement() {New VertexElement(0, 0, DeclarationType.Float3, _
                                                    DeclarationMethod.Default, DeclarationUsage.Position, 0), _
                                                    New VertexElement(0, 12, DeclarationType.Float4, _
                                                    DeclarationMethod.Default, DeclarationUsage.Color, 0), _
                                                    VertexElement.VertexDeclarationEnd}
        vertexDecl = New Microsoft.DirectX.Direct3D.VertexDeclaration(Device, vertexElements)

        Dim bytecode As Microsoft.DirectX.GraphicsStream
        Dim shaderPath As String
        shaderPath = Microsoft.Samples.DirectX.UtilityToolkit.Utility.FindMediaFile("HLSLwithoutEffects.vsh")
        Dim shaderFlags As Microsoft.DirectX.Direct3D.ShaderFlags = 0
        Dim errors As String = ""
        bytecode = Microsoft.DirectX.Direct3D.ShaderLoader.CompileShaderFromFile(shaderPath, "Ripple", Nothing, Nothing, "vs_1_1", shaderFlags, errors, constantTable)
        Try
            worldViewHandle = constantTable.GetConstant(Nothing, "worldViewProj")
            DxHandle = constantTable.GetConstant(Nothing, "Dx")
            MinXHandle = constantTable.GetConstant(Nothing, "MinX")
            shader = New Microsoft.DirectX.Direct3D.VertexShader(Device, bytecode)
        Finally
            ' The bytecode is only needed to create the VertexShader, so it is released even if a
            ' constant lookup or shader creation throws.
            If bytecode IsNot Nothing Then bytecode.Dispose()
        End Try
    End Sub

    '** Pointers
    Dim shader As Microsoft.DirectX.Direct3D.VertexShader
    Dim constantTable As Microsoft.DirectX.Direct3D.ConstantTable
    Dim vertexDecl As Microsoft.DirectX.Direct3D.VertexDeclaration
    Dim worldViewHandle As Microsoft.DirectX.Direct3D.EffectHandle
    Dim DxHandle As Microsoft.DirectX.Direct3D.EffectHandle
    Dim MinXHandle As Microsoft.DirectX.Direct3D.EffectHandle

    Private intVerticesPerEdge As Integer
    Private intNumberVertices As Integer
    Private intNumberIndices As Integer
    <System.ComponentModel.Description("Utilizar o no autoEscala para ajustar el grafico al tamaño del visor")> _
    Public Property AutoScale() As Boolean
        Get
            Return intAutoScale
        End Get
        Set(ByVal Value As Boolean)
            If intAutoScale = Value Then Exit Property
            intAutoScale = Value
        End Set
    End Property
    <System.ComponentModel.Description("Número de puntos por lado de la grafica 3D")> _
    Public Property NumberOfPoints() As Integer
        Get
            Return intVerticesPerEdge
        End Get
        Set(ByVal Value As Integer)
            ' Only sizes 51 through 499 are accepted; any other value, or the current size, is
            ' silently ignored. Example for 64: 4096 vertices and 6*63*63 = 23814 indices, that is
            ' two triangles per grid cell.
            If Value > 50 AndAlso Value < 500 AndAlso Value <> intVerticesPerEdge Then
                intVerticesPerEdge = Value
                intNumberVertices = intVerticesPerEdge * intVerticesPerEdge
                intNumberIndices = 6 * (intVerticesPerEdge - 1) * (intVerticesPerEdge - 1)
                ' The array bounds are (n, n), so each dimension holds n+1 entries, while the
                ' buffers use only indices 0..n-1. Resizing discards all stored samples.
                intPlanoComplejo = New Double(intVerticesPerEdge, intVerticesPerEdge) {}
                intPlanoComplejoCU = New ComplexUndefinied(intVerticesPerEdge, intVerticesPerEdge) {}
                ' Makes the next UpdateScreen recreate both buffers at the new size through Reset.
                intUpdateVertexBuffer = True
                If intState = EngineState.Ready Then
                    mustUpdate = True
                    RaiseEvent VisorChange(Me, New EventArgs)
                End If
            End If
        End Set
    End Property
    <System.ComponentModel.Description("Escala para ajustar el grafico al tamaño del visor")> _
    Public Property Scale() As Single
        Get
            Return intScale.Scale
        End Get
        Set(ByVal Value As Single)
            If Value = intScale.Scale Then Exit Property
            Dim sMul As Single

            ' Rescales the output range proportionally. Example: scale 2 set to 4 gives sMul = 2,
            ' so both ends of the output range double. A current scale of zero would make this
            ' division yield infinity.
            sMul = Value / intScale.Scale
            intScale.ResetScreen(intScale.OutputRange.Max * sMul, _
                intScale.OutputRange.Min * sMul)
        End Set
    End Property
    ''' <summary>
    ''' The -10..+10 range is declared only as an attribute for the slider editor; the setter does
    ''' not clamp the value.
    ''' </summary>
    <System.ComponentModel.Editor(GetType(TopLevel.Parsing.PropertySlideUI), GetType(UITypeEditor))> _
    <System.ComponentModel.Description("Correccion gamma que hace alineal la búsqueda de color para cada punto")> _
    <RangeableAttibute(-10, +10)> _
    Public Property GammaDeviation() As Integer
        Get
            Return Cutil.Gamma
        End Get
        Set(ByVal Value As Integer)
            Cutil.Gamma = Value
            mustUpdate = True
        End Set
    End Property
    <System.ComponentModel.Description("Gradiente de Color a utilizar")> _
    Public Property ColorGradient() As MidRange.EColorGradient
        Get
            Return Cutil.ColorGradient
        End Get
        Set(ByVal Value As MidRange.EColorGradient)
            Cutil.ColorGradient = Value
            mustUpdate = True
        End Set
    End Property
    Private intShow As ComplexTarget
    Private intShowPrevious As ComplexTarget
    <System.ComponentModel.Description("Tipo de valor complejo que se muestra: Parte real, imaginaria, modulo...")> _
    Public Property ComplexValueShowed() As ComplexTarget Implements ID3DManagable.ComplexValueShowed
        Get
            Return intShow
        End Get
        Set(ByVal Value As ComplexTarget)
            If intShow = Value Then Exit Property
            intShow = Value
            ' Both flags are set because the stored heights must be recomputed from the raw
            ' complex samples for the new target, not just recolored.
            mustUptadeValues = True
            mustUpdate = True
        End Set
    End Property
    Private intClipArea As Area
    <System.ComponentModel.Description("Area a que se graficará. Permite hacer un recorte del area total dibujada")> _
    Public Property ClipArea() As Area
        Get
            Return intClipArea
        End Get
        Set(ByVal Value As Area)
            ' Cells are tested against the clip ranges by grid index, not by coordinate; cells
            ' outside are drawn at height 0.
            If intClipArea <> Value Then
                intClipArea = Value
                mustUpdate = True
            End If
        End Set
    End Property
    Private intArea As Areaf
    <System.ComponentModel.Description("Area a analizar")> _
    Public Property AnalisysArea() As Areaf Implements ID3DManagable.AnalisysArea
        Get
            Return intArea
        End Get
        Set(ByVal Value As Areaf)
            ' Changing the area only raises VisorLimitsChange and marks a redraw. The samples
            ' themselves are expected to be reloaded by whoever handles the event.
            If intArea <> Value Then
                intArea = Value
                mustUpdate = True
                RaiseEvent VisorLimitsChange(Me, New EventArgs)
            End If
        End Set
    End Property

    Private intAxisType As EAxisType
    Public Property AxisType() As garviTor.EAxisType Implements ID3DManagable.AxisType
        Get
            Return intAxisType
        End Get
        Set(ByVal Value As garviTor.EAxisType)
            If intAxisType = Value Then Exit Property
            intAxisType = Value
            mustUpdate = True
        End Set
    End Property

    Private intXAxis, intYAxis, intZAxis As Axis

    Private intScale As BVScale
    Private intPlanoComplejo(,) As Double, intPlanoComplejoCU(,) As ComplexUndefinied
    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property ComplexPlainMatrix() As Double(,) Implements ID3DManagable.ComplexPlainMatrix
        Get
            Return intPlanoComplejo
        End Get
    End Property
    Public Sub ResetScale()
        ' A module plotted linearly cannot be negative, so its screen range starts at 0; every
        ' other target or decibel scale gets a symmetric 1..-1 range.
        If intShow = ComplexTarget.Module AndAlso intAxisType <> garviTor.EAxisType.Decibell Then
            intScale.ResetScreen(1, 0)
        Else
            intScale.ResetScreen(1, -1)
        End If
    End Sub

    ''' <summary>
    ''' Recomputes every height from the stored complex samples for the current target and axis
    ''' type. When auto-scaling, it clears the scale statistics first and feeds each new height back
    ''' through StorageMax.
    ''' </summary>
    Private Sub RefreshComplexPlainValue()
        Dim i, j As Integer
        If intAutoScale Then intScale.Reset(False)
        For i = 0 To intPlanoComplejoCU.GetUpperBound(0)
            For j = 0 To intPlanoComplejoCU.GetUpperBound(1)
                If intShow = ComplexTarget.Module Then
                    intPlanoComplejo(i, j) = intPlanoComplejoCU(i, j).Module
                ElseIf intShow = ComplexTarget.Real Then
                    intPlanoComplejo(i, j) = intPlanoComplejoCU(i, j).Real
                ElseIf intShow = ComplexTarget.Imaginary Then
                    intPlanoComplejo(i, j) = intPlanoComplejoCU(i, j).Imaginary
                Else
                    intPlanoComplejo(i, j) = intPlanoComplejoCU(i, j).Angle
                End If
                If intAxisType = garviTor.EAxisType.Decibell Then
                    ' Decibel conversion: a module of 100 gives 20*log10(100) = 40. Zero gives
                    ' negative infinity and a negative height gives NaN.
                    intPlanoComplejo(i, j) = 20 * System.Math.Log10(intPlanoComplejo(i, j))
                End If
                If intAutoScale Then intScale.StorageMax(intPlanoComplejo(i, j))
            Next
        Next
    End Sub
    '*** Cargar valores
    Public Sub SetComplexPlainValue(ByVal values As ComplexUndefinied(,)) Implements ID3DManagable.SetComplexPlainValue
        Dim i, j As Integer
        Dim x As Integer = values.GetUpperBound(0), y As Integer = values.GetUpperBound(1)
        If x = y AndAlso NumberOfPoints = x Then
            intPlanoComplejoCU = values
            RefreshComplexPlainValue()
        Else
            ' Otherwise the larger bound is requested as the new size and every cell is copied
            ' through the single-cell overload. The setter may ignore that size, for example a
            ' bound of 20, leaving the grid at its old size.
            If x < y Then x = y
            NumberOfPoints = x
            For i = 0 To values.GetUpperBound(0)
                For j = 0 To values.GetUpperBound(1)
                    SetComplexPlainValue(values(i, j), i, j)
                Next
            Next
        End If
    End Sub
    Private htblOverflows, htblNegOverflows As List(Of Integer())
    ''' <summary>
    ''' Stores one sample at the given cell. An infinite sample is only recorded as an overflow; the
    ''' cell keeps its previous raw value and height. The overflow lists are never cleared here, so
    ''' batches should start with BeginUpdate.
    ''' </summary>
    Public Sub SetComplexPlainValue(ByVal value As ComplexUndefinied, _
    ByVal indexX As Integer, ByVal indexY As Integer) Implements ID3DManagable.SetComplexPlainValue
        If value.IsInfinity Then
            htblOverflows.Add(New Integer() {indexX, indexY})
        Else
            intPlanoComplejoCU(indexX, indexY) = value

            If intShow = ComplexTarget.Module Then
                intPlanoComplejo(indexX, indexY) = value.Module
                If value.Module > Max3DValue Then
                    htblOverflows.Add(New Integer() {indexX, indexY})
                ElseIf value.Module < -Max3DValue Then
                    htblNegOverflows.Add(New Integer() {indexX, indexY})
                End If
            ElseIf intShow = ComplexTarget.Real Then
                intPlanoComplejo(indexX, indexY) = value.Real
                If value.Real > Max3DValue Then
                    htblOverflows.Add(New Integer() {indexX, indexY})
                ElseIf value.Real < -Max3DValue Then
                    htblNegOverflows.Add(New Integer() {indexX, indexY})
                End If
            ElseIf intShow = ComplexTarget.Imaginary Then
                intPlanoComplejo(indexX, indexY) = value.Imaginary
                If value.Imaginary > Max3DValue Then
                    htblOverflows.Add(New Integer() {indexX, indexY})
                ElseIf value.Imaginary < -Max3DValue Then
                    htblNegOverflows.Add(New Integer() {indexX, indexY})
                End If
            Else
                intPlanoComplejo(indexX, indexY) = value.Angle
            End If

            If intAxisType = garviTor.EAxisType.Decibell Then
                intPlanoComplejo(indexX, indexY) = 20 * System.Math.Log10(intPlanoComplejo(indexX, indexY))
            End If

            ' The post-conversion height is what feeds the auto-scale statistics, so in decibel
            ' mode the scale follows dB values.
            If intAutoScale Then intScale.StorageMax(intPlanoComplejo(indexX, indexY))
        End If
        mustUpdate = True
        mustUptadeValues = True
    End Sub
    ''' <summary>
    ''' mustUpdate asks for a vertex refill, mustUptadeValues for a height recomputation first, and
    ''' intUpdateVertexBuffer for recreating both buffers. UpdateScreen consumes and clears all
    ''' three.
    ''' </summary>
    Private mustUpdate As Boolean, mustUptadeValues As Boolean, intUpdateVertexBuffer As Boolean
    Private intAutoScale As Boolean
    '** Actualizar visualizador en grupos
    Public Sub BeginUpdate() Implements ID3DManagable.BeginUpdate
        ' This clears the scale statistics and both overflow lists before a batch of
        ' single-cell writes.
        intScale.Reset(False)
        htblOverflows.Clear()
        htblNegOverflows.Clear()
    End Sub
    ''' <summary>
    ''' Only marks a redraw; the heights were already computed by each single-cell write.
    ''' </summary>
    Public Sub EndUpdate() Implements ID3DManagable.EndUpdate
        mustUpdate = True
    End Sub

    Public Enum EngineState As Integer
        Initializing = 0
        Ready
    End Enum

    ''' <summary>
    ''' Releases the shader-side objects made in Initilize, so Initilize must run again before the
    ''' next draw.
    ''' </summary>
    Public Sub DestroyDevice()
        If Not shader Is Nothing Then
            shader.Dispose()
            shader = Nothing
        End If
        If Not constantTable Is Nothing Then constantTable.Dispose()
        If Not vertexDecl Is Nothing Then vertexDecl.Dispose()
    End Sub
    ''' <summary>
    ''' Releases the vertex and index buffers; Reset or UpdateVertexBuffer must recreate them before
    ''' Draw.
    ''' </summary>
    Public Sub Close()
        If Not vb Is Nothing Then vb.Dispose()
        If Not ib Is Nothing Then ib.Dispose()
    End Sub

    ''' <summary>
    ''' Recreates the index and vertex buffers sized for the current grid, then fills the vertices.
    ''' Any exception during creation or filling is caught and discarded, leaving the buffers as far
    ''' as they got.
    ''' </summary>
    Public Sub Reset(ByVal Device As Microsoft.DirectX.Direct3D.Device)
        Dim j, i As Integer

        Try
            ' Create an index buffer to use with the mesh
            If Not ib Is Nothing Then ib.Dispose()
            ' 32-bit indices are needed because the vertex count can exceed 65535 (499*499 =
            ' 249001).
            ib = New IndexBuffer(GetType(Integer), intNumberIndices, Device, _
                0, Pool.Default)

            Dim stream As GraphicsStream = ib.Lock(0, 0, 0)
            ' Initialize the index buffer
            For i = 1 To intVerticesPerEdge - 1
                For j = 1 To intVerticesPerEdge - 1
                    ' Corners a = (i-1, j-1), b = (i-1, j), c = (i, j-1) and d = (i, j) form
                    ' triangles a-c-b and b-c-d. The indices are 32-bit.
                    stream.Write(CInt((i - 1) * intVerticesPerEdge + (j - 1)))
                    ' Example on a 64-wide grid at i = 1, j = 1: the six indices written are 0,
                    ' 64, 1, 1, 64, 65.
                    stream.Write(CInt((i - 0) * intVerticesPerEdge + (j - 1)))
                    stream.Write(CInt((i - 1) * intVerticesPerEdge + (j - 0)))
                    stream.Write(CInt((i - 1) * intVerticesPerEdge + (j - 0)))
                    stream.Write(CInt((i - 0) * intVerticesPerEdge + (j - 1)))
                    stream.Write(CInt((i - 0) * intVerticesPerEdge + (j - 0)))
                Next
            Next
            ib.Unlock()

            ' Create an vertex buffer to upload to the device
            If Not vb Is Nothing Then vb.Dispose()
            vb = New VertexBuffer(GetType(Vertex), intNumberVertices, Device, _
                0, VertexFormats.None, Pool.Default)
            ' Filling the vertices immediately keeps the fresh buffer from being drawn with
            ' undefined contents.
            UpdateVertexBuffer(Device)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Picks the color range, then writes one vertex per grid cell. X and Y span -pi/2..pi/2 in
    ''' equal steps, Z is the height, and the color comes from the height through Cutil.
    ''' </summary>
    Public Sub UpdateVertexBuffer(ByVal device As Microsoft.DirectX.Direct3D.Device)
        Dim autoScaleEnabled As Boolean
        If vb Is Nothing Then vb = New Microsoft.DirectX.Direct3D.VertexBuffer(GetType(Vertex), intNumberVertices, device, 0, Microsoft.DirectX.Direct3D.VertexFormats.None, Microsoft.DirectX.Direct3D.Pool.Default)
        Dim i, j As Integer
        Dim step_divisor As Single
        Dim step_factor As Single
        Dim w_base As Single
        ' // Set the step size for the grid
        step_divisor = intVerticesPerEdge - 1
        ' Example with 64 points: step_divisor = 63, so each step is pi/63 (about 0.0499) and
        ' index 63 lands at +pi/2.
        step_factor = 3.14159265358979323846F / step_divisor
        w_base = -System.Math.PI / 2
        Dim stream As GraphicsStream
        If intAutoScale Then
            ' With overflows, the color range is pinned to plus or minus Max3DValue on the side or
            ' sides that overflowed, keeping the scale's own extreme on the other side.
            If htblOverflows.Count > 0 OrElse htblNegOverflows.Count > 0 Then
                If htblOverflows.Count > 0 AndAlso htblNegOverflows.Count > 0 Then
                    Cutil.Reset(Max3DValue, -Max3DValue)
                ElseIf htblOverflows.Count > 0 Then
                    Cutil.Reset(Max3DValue, intScale.Min)
                Else
                    Cutil.Reset(intScale.Max, -Max3DValue)
                End If
            ElseIf intScale.Max <> 0 AndAlso intScale.SecondMax / intScale.Max > 3 Then
                Cutil.Reset(intScale.SecondMax, intScale.Min)
                autoScaleEnabled = True
            Else
                Cutil.Reset(intScale.Max, intScale.Min)
            End If
            ' Runs only when auto-scaling and restores the screen range for the current target and
            ' axis type.
            ResetScale()
        End If
        stream = vb.Lock(0, 0, Microsoft.DirectX.Direct3D.LockFlags.None)
        ' The outer loop is j and the inner is i, so grid cell (i, j) lands at buffer position j*n
        ' + i. Only indices 0..n-1 are emitted, giving exactly intNumberVertices vertices.
        For j = 0 To step_divisor
            For i = 0 To step_divisor
                Dim col As Color
                ' Overflowing heights get the color of the threshold, but their Z is still the raw
                ' height.
                If intPlanoComplejo(i, j) > Max3DValue Then
                    col = Cutil.RGBEscPictColor(Max3DValue)
                ElseIf intPlanoComplejo(i, j) < -Max3DValue Then
                    col = Cutil.RGBEscPictColor(-Max3DValue)
                ElseIf autoScaleEnabled AndAlso intPlanoComplejo(i, j) > intScale.SecondMax * 3 Then
                    col = Cutil.RGBEscPictColor(intScale.SecondMax * 3)
                Else
                    col = Cutil.RGBEscPictColor(CSng(intPlanoComplejo(i, j)))
                End If
                Dim v1_trans As Vertex
                If intClipArea.IsNull Then
                    v1_trans = New Vertex(i * step_factor + w_base, j * step_factor + w_base, intPlanoComplejo(i, j))
                Else
                    Dim apply As Boolean
                    apply = (intClipArea.XRange.Contains(i) AndAlso intClipArea.YRange.Contains(j))
                    Dim z As Single
                    If apply Then
                        z = intPlanoComplejo(i, j)
                    Else
                        z = 0
                    End If
                    v1_trans = New Vertex(i * step_factor + w_base, j * step_factor + w_base, z)
                End If

                ' Channels are normalized to 0..1 for the Float4 color element; alpha in W is
                ' always written as 0.
                v1_trans.color.X = col.R / 255
                v1_trans.color.W = 0
                v1_trans.color.Z = col.B / 255
                v1_trans.color.Y = col.G / 255

                ' // Write the vertex data to the vertex buffer
                stream.Write(v1_trans)
            Next
        Next
        vb.Unlock()
    End Sub

    ''' <summary>
    ''' Loads the combined world-view-projection matrix, the scale and the origin ordinate into the
    ''' shader. If that fails, the buffers are rebuilt. Afterwards it performs the pending work in
    ''' order: buffer recreation, height recomputation with refill, or a plain refill. All three
    ''' flags are then cleared, even when Reset swallowed an error.
    ''' </summary>
    Public Sub UpdateScreen(ByVal device As Microsoft.DirectX.Direct3D.Device, ByVal camera As Microsoft.Samples.DirectX.UtilityToolkit.ModelViewerCamera)
        Dim matWorld As Microsoft.DirectX.Matrix
        Dim matView As Microsoft.DirectX.Matrix
        Dim matProj As Microsoft.DirectX.Matrix
        Try
            matWorld = camera.WorldMatrix
            matView = camera.ViewMatrix
            matProj = camera.ProjectionMatrix
            ' Matrices multiply left to right here, so vertices go through world, then view, then
            ' projection.
            Dim matWorldViewProjection As Matrix = matWorld * matView * matProj
            constantTable.SetValue(device, worldViewHandle, matWorldViewProjection)
            constantTable.SetValue(device, DxHandle, intScale.Scale)
            constantTable.SetValue(device, MinXHandle, intScale.OriginOrdinate)
        Catch ex As Exception
            Reset(device)
        End Try
        If intUpdateVertexBuffer Then
            ' Reset already refills the vertices, but a pending value recomputation below still
            ' refills them again afterwards.
            Reset(device)
        End If
        If mustUptadeValues Then
            RefreshComplexPlainValue()
            UpdateVertexBuffer(device)
        ElseIf mustUpdate Then
            UpdateVertexBuffer(device)
        End If
        mustUptadeValues = False
        mustUpdate = False
        intUpdateVertexBuffer = False
    End Sub

    Public Event VisorChange(ByVal sender As Object, ByVal e As EventArgs)
    Public Event VisorLimitsChange(ByVal sender As Object, ByVal e As EventArgs)


    ''' <summary>
    ''' Dibuja la instancia actual de <see cref="CYSANEX.Test.Visor3D">Visor3D</see> sobre el dispositivo enviado por parametro
    ''' </summary>
    ''' <param name="Device">Dispositivo <see cref="Microsoft.DirectX.Direct3D.Device">Device3D</see>, sobre el cual se desea realizar el dibujo</param>
    Public Overrides Sub Draw(ByVal Device As Microsoft.DirectX.Direct3D.Device, ByVal camera As Microsoft.Samples.DirectX.UtilityToolkit.ModelViewerCamera)
        Device.VertexDeclaration = vertexDecl
        Device.VertexShader = shader
        Device.SetStreamSource(0, vb, 0)
        Device.Indices = ib
        Device.DrawIndexedPrimitives(PrimitiveType.TriangleList, 0, 0, intNumberVertices, 0, CInt(intNumberIndices / 3))

        ' Only the X axis is checked. All three axes are created together in the constructor, so
        ' the Y and Z axes are drawn under the same check.
        If Not intXAxis Is Nothing Then
            intXAxis.Draw(Device, camera)
            intYAxis.Draw(Device, camera)
            intZAxis.Draw(Device, camera)
        End If

    End Sub

End Class
