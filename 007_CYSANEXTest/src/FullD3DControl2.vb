' Hosts a Direct3D view inside a Windows Forms control by serving as the sample framework's
' callback and device-creation object. InitializeApplication attaches the device lifecycle
' handlers, the message procedure and the key handler, then has the framework create a windowed
' 640 by 480 device inside this control. As the device changes, OnCreateDevice, OnResetDevice,
' OnLostDevice and OnDestroyDevice each forward to the Visor3D scene object. OnFrameMove and
' OnFrameRender update and draw each frame. The camera, the hud dialog and the help and stats
' flags are shared between input handling and rendering.
Option Explicit On

Imports System.Windows.Forms
Imports System.ComponentModel

Imports Microsoft
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D

Imports Samples = Microsoft.Samples.DirectX.UtilityToolkit

Partial Public Class FullD3DControl2
    Implements Samples.IFrameworkCallback, Samples.IDeviceCreation

    Private drawingFont As Direct3D.Font

    ''' <summary>
    ''' Batches text drawing; it is rebuilt on each device reset and disposed on device loss.
    ''' </summary>
    Private textSprite As Sprite
    Private isHelpShowing As Boolean
    Private isStatShowing As Boolean
    Private isShowButtons As Boolean
    ''' <summary>
    ''' Updated by HandleMessages and FrameMove, then passed to d3dObj for updating and drawing.
    ''' </summary>
    Private camera As Samples.ModelViewerCamera = New Samples.ModelViewerCamera()

    ''' <summary>
    ''' Created only when a framework is supplied, through the constructor or the frameWork setter.
    ''' InitializeApplication, OnResetDevice, OnFrameRender and OnMsgProc all use it, so a framework
    ''' must be assigned first.
    ''' </summary>
    Private hud As Samples.Dialog

    Public d3dObj As Visor3D

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Me.Initialize()
    End Sub

    Public Sub New(ByVal f As Samples.Framework)
        MyBase.New(f)
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        hud = New Samples.Dialog(MyBase.frameWork)

        Me.Initialize()
    End Sub


    Public Sub Initialize()
        ' The scene object exists before any device does; its device resources come later, in
        ' OnCreateDevice.
        Me.d3dObj = New Visor3D()
    End Sub

    Public Property ShowStats() As Boolean
        Get
            Return isStatShowing
        End Get
        Set(ByVal Value As Boolean)
            isStatShowing = Value
        End Set
    End Property

    <Browsable(False)> _
    Public Overrides Property frameWork() As Samples.Framework
        Get
            Return MyBase.frameWork
        End Get
        Set(ByVal Value As Samples.Framework)
            MyBase.frameWork = Value
            ' A new framework gets a new hud bound to it, so buttons added to the previous hud do
            ' not carry over.
            hud = New Samples.Dialog(MyBase.frameWork)
        End Set
    End Property

    Public Function IsDeviceAcceptable(ByVal caps As Direct3D.Caps, ByVal adapterFormat As Microsoft.DirectX.Direct3D.Format, ByVal backBufferFormat As Microsoft.DirectX.Direct3D.Format, ByVal windowed As Boolean) As Boolean Implements Samples.IDeviceCreation.IsDeviceAcceptable
        ' Accepts a device only if the adapter can do post-pixel-shader blending on textures in
        ' the back-buffer format.
        Return Manager.CheckDeviceFormat(caps.AdapterOrdinal, caps.DeviceType, adapterFormat, Usage.QueryPostPixelShaderBlending, ResourceType.Textures, backBufferFormat)

    End Function

    Public Sub ModifyDeviceSettings(ByVal settings As Samples.DeviceSettings, ByVal caps As Direct3D.Caps) Implements Samples.IDeviceCreation.ModifyDeviceSettings


        ' Hardware vertex processing needs both hardware transform and lighting and vertex shader
        ' 1.1 or later; otherwise vertices are processed in software.
        If caps.DeviceCaps.SupportsHardwareTransformAndLight AndAlso caps.VertexShaderVersion >= New Version(1, 1) Then
            settings.BehaviorFlags = CreateFlags.HardwareVertexProcessing
        Else
            settings.BehaviorFlags = CreateFlags.SoftwareVertexProcessing
        End If

        ' A pure device is requested only on top of hardware vertex processing, never with
        ' software processing.
        If caps.DeviceCaps.SupportsPureDevice AndAlso (settings.BehaviorFlags And CreateFlags.HardwareVertexProcessing) <> 0 Then
            settings.BehaviorFlags = settings.BehaviorFlags Or CreateFlags.PureDevice
        End If

        If (settings.DeviceType = DeviceType.Reference) Then
            Samples.Utility.DisplaySwitchingToRefWarning(frameWork, "HLSLwithoutEffects")
        End If
    End Sub


    Private Sub OnCreateDevice(ByVal sender As Object, ByVal e As Samples.DeviceEventArgs)
        ' Bold Arial at height 15, taken from the framework's resource cache and used by
        ' RenderText through TextHelper.
        drawingFont = Samples.ResourceCache.GetGlobalInstance().CreateFont(e.Device, 15, 0, FontWeight.Bold, 1, False, CharacterSet.Default, Precision.Default, FontQuality.Default, PitchAndFamily.DefaultPitch, "Arial")

        ' Scene resources are built here, ahead of the Reset call in OnResetDevice.
        d3dObj.Initilize(e.Device)

        ' Initialize the camera's position.
        ' 0.5 rad rotation about X and 0.5 rad rotation about Y.
        camera.SetViewQuat(New Quaternion(-0.275F, 0.3F, 0, 0.7F))
    End Sub 'OnCreateDevice

    Private Sub OnResetDevice(ByVal sender As Object, ByVal e As Samples.DeviceEventArgs)
        Dim desc As SurfaceDescription = e.BackBufferDescription
        Dim aspectRatio As Single

        ' Rebuilt on each reset because OnLostDevice disposes it.
        textSprite = New Sprite(e.Device)

        ' Set the default render states
        e.Device.RenderState.Lighting = False
        ' With lighting off, the vertex colors show as they are; with culling off, both faces of
        ' the geometry are drawn.
        e.Device.RenderState.CullMode = Direct3D.Cull.None
        d3dObj.Reset(e.Device)

        ' Configure the camera.

        aspectRatio = CSng(desc.Width) / CSng(desc.Height)
        ' 45-degree field of view, near plane 0.1 and far plane 1000; at 640 by 480 the aspect
        ' ratio is about 1.333.
        camera.SetProjectionParameters(CSng(System.Math.PI) / 4, aspectRatio, 0.1F, 1000.0F)
        camera.SetWindow(desc.Width, desc.Height)
        ' Caps how far the camera can zoom out.
        camera.MaximumRadius = 30

        ' Update the location of the hud dialog.
        hud.SetLocation(desc.Width - 170, 0)
        ' With the location set just above, the hud is a 170-pixel square in the top-right corner;
        ' at width 640 it starts at x = 470.
        hud.SetSize(170, 170)
    End Sub 'OnResetDevice

    Private Sub OnLostDevice(ByVal sender As Object, ByVal e As EventArgs)
        ' The scene object releases its resources first; the sprite disposed next is recreated in
        ' OnResetDevice.
        d3dObj.Close()

        If (Not (textSprite) Is Nothing) Then
            textSprite.Dispose()
        End If
    End Sub 'OnLostDevice

    Private Sub OnDestroyDevice(ByVal sender As Object, ByVal e As EventArgs)
        d3dObj.DestroyDevice()
    End Sub 'OnDestroyDevice

    Public Sub OnFrameMove(ByVal device As Direct3D.Device, ByVal appTime As Double, ByVal elapsedTime As Single) Implements Samples.IFrameworkCallback.OnFrameMove
        ' The camera moves first so that UpdateScreen gets this frame's matrices.
        camera.FrameMove(elapsedTime)
        d3dObj.UpdateScreen(device, camera) ' Update the camera

    End Sub 'OnFrameMove

    Public Sub OnFrameRender(ByVal device As Direct3D.Device, ByVal appTime As Double, ByVal elapsedTime As Single) Implements Samples.IFrameworkCallback.OnFrameRender

        Dim beganScene As Boolean = False

        Try
            ' Clears the color to the control's BackColor and the depth to 1.0, the farthest
            ' value.
            device.Clear(ClearFlags.ZBuffer Or ClearFlags.Target, Me.BackColor(), 1.0F, 0)
            device.BeginScene()
            ' Set only after BeginScene succeeds, so Finally calls EndScene only for a scene that
            ' was begun, even if drawing throws.
            beganScene = True
            d3dObj.Draw(device, camera)
            ' Text and the hud are drawn after the scene so they overlay it.
            RenderText()

            ' Render the hud dialog
            hud.OnRender(elapsedTime)

        Finally
            If (beganScene) Then
                device.EndScene()
            End If
        End Try
    End Sub

#Region " Text and the method that renders it. "
    Private Sub RenderText()
        ' Nothing is drawn when both flags are off, so the "Press F1" hint appears only while
        ' stats are shown.
        If (Not (isStatShowing) AndAlso Not (isHelpShowing)) Then
            Return
        End If

        ' A line spacing of 15 matches the font height.
        Dim txtHelper As Samples.TextHelper = New Samples.TextHelper(drawingFont, textSprite, 15)
        txtHelper.Begin()
        txtHelper.SetInsertionPoint(5, 5)
        txtHelper.SetForegroundColor(New ColorValue(1.0F, 1.0F, 0, 1.0F).ToArgb())
        If (isStatShowing) Then
            txtHelper.DrawTextLine(frameWork.FrameStats)
            txtHelper.DrawTextLine(frameWork.DeviceStats)
        End If
        If (isHelpShowing) Then
            ' Help is anchored to the bottom: with a 480-pixel back buffer, the header sits at y =
            ' 390 and the indented lines start at y = 405.
            txtHelper.SetInsertionPoint(10, frameWork.BackBufferSurfaceDescription.Height - 90)
            txtHelper.SetForegroundColor(New ColorValue(1.0F, 0.75F, 0, 1.0F).ToArgb())
            txtHelper.DrawTextLine("Controls (F1 to hide):")
            txtHelper.SetInsertionPoint(40, frameWork.BackBufferSurfaceDescription.Height - 75)
            txtHelper.DrawTextLine("Rotate model: Left mouse button")
            txtHelper.DrawTextLine("Rotate camera: Right mouse button")
            txtHelper.DrawTextLine("Zoom camera: Mouse wheel scroll")
            txtHelper.DrawTextLine("Hide help: F1")
        Else
            txtHelper.SetForegroundColor(New ColorValue(1.0F, 1.0F, 1.0F, 1.0F).ToArgb())
            txtHelper.DrawTextLine("Press F1 for help")
        End If
        txtHelper.End()
    End Sub
#End Region

    Public Function OnMsgProc(ByVal hWnd As System.IntPtr, ByVal msg As Samples.NativeMethods.WindowMessage, ByVal wParam As System.IntPtr, ByVal lParam As System.IntPtr, ByRef noFurtherProcessing As Boolean) As System.IntPtr Implements Samples.IFrameworkCallback.OnMsgProc

        ' Pass messages to dialog resource manager calls so GUI state is updated correctly
        If (hud.MessageProc(hWnd, msg, wParam, lParam)) Then
            ' A message the hud consumed never reaches the camera, so clicking a button does not
            ' also rotate the view.
            Return IntPtr.Zero
        End If

        ' Pass all messages to the camera so it can respond to user input
        camera.HandleMessages(hWnd, msg, wParam, lParam)

        ' Zero is returned either way, and noFurtherProcessing is left as it came in.
        Return IntPtr.Zero
    End Function

    Public Sub InitializeApplication() Implements Samples.IFrameworkCallback.InitializeApplication
        ' The full-screen and reference buttons are added only when isShowButtons is True, stacked
        ' 24 pixels apart from y = 10.
        If (isShowButtons) Then
            Dim btn1 As Samples.Button
            Dim btn2 As Samples.Button
            Dim y As Integer = 10

            btn1 = hud.AddButton(2, "Toggle full screen", 35, y, 125, 22)
            y += 24
            btn2 = hud.AddButton(3, "Toggle reference (F3)", 35, y, 125, 22)

            AddHandler btn1.Click, AddressOf OnFullscreenClicked
            AddHandler btn2.Click, AddressOf OnRefClicked
        End If
        ' Set the callback functions
        AddHandler frameWork.Disposing, AddressOf OnDestroyDevice
        ' These handlers are attached before CreateDevice, so the first device creation and reset
        ' already reach OnCreateDevice and OnResetDevice.
        AddHandler frameWork.DeviceLost, AddressOf OnLostDevice
        AddHandler frameWork.DeviceCreated, AddressOf OnCreateDevice
        AddHandler frameWork.DeviceReset, AddressOf OnResetDevice
        frameWork.SetWndProcCallback(AddressOf OnMsgProc)
        ' Registers this control for the frame move, frame render and application callbacks.
        frameWork.SetCallbackInterface(Me)

        ' Any failure during framework setup or device creation is shown through the framework's
        ' error display rather than thrown to the caller.
        Try
            ' Show the cursor and clip it when in full screen
            frameWork.SetCursorSettings(True, True)
            ' Initialize the sample framework
            frameWork.Initialize(True, True, True)
            ' Create a windowless control that will be drawn to when Run() is 
            ' * called.
            frameWork.CreateWindowInControl(Me)
            ' Handle key events
            AddHandler frameWork.Window.KeyDown, AddressOf OnKeyEvent
            ' Initialize the app's device-dependent objects
            frameWork.CreateDevice(0, True, 640, 480, Me)
        Catch e As Exception
            frameWork.DisplayErrorMessage(e)
        End Try
    End Sub

    Private Sub OnKeyEvent(ByVal sender As Object, ByVal e As KeyEventArgs)

        Select Case e.KeyCode
            Case Keys.F1
                ' F1 toggles the help text; other keys are ignored here.
                isHelpShowing = Not (isHelpShowing)
        End Select
    End Sub 'OnKeyEvent


    Private Sub OnChangeDevicClicked(ByVal sender As Object, ByVal e As EventArgs)
        ' Shows the settings dialog when it is hidden and hides it when it is shown.
        frameWork.ShowSettingsDialog(Not frameWork.IsD3DSettingsDialogShowing)
    End Sub 'OnChangeDevicClicked

    Private Sub OnFullscreenClicked(ByVal sender As Object, ByVal e As EventArgs)
        frameWork.ToggleFullscreen()
    End Sub 'OnFullscreenClicked

    Private Sub OnRefClicked(ByVal sender As Object, ByVal e As EventArgs)
        frameWork.ToggleReference()
    End Sub 'OnRefClicked

End Class
