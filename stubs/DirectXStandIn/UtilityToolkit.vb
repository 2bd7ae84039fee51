' Stand-in for the DirectX sample framework (Microsoft.Samples.DirectX.UtilityToolkit): only the
' members the program calls. The Framework keeps the window it is given and runs the WinForms
' message loop of that window's form; it never creates a device, so no device event is raised.
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D

Namespace Microsoft.Samples.DirectX.UtilityToolkit

    Public Delegate Sub DeviceEventHandler(ByVal sender As Object, ByVal e As DeviceEventArgs)
    Public Delegate Function WndProcCallback(ByVal hWnd As IntPtr, ByVal msg As NativeMethods.WindowMessage, ByVal wParam As IntPtr, ByVal lParam As IntPtr, ByRef noFurtherProcessing As Boolean) As IntPtr

    Public Class DeviceEventArgs
        Inherits EventArgs
        Public Device As Device
        Public BackBufferDescription As SurfaceDescription
    End Class

    Public Class DeviceSettings
        Public BehaviorFlags As CreateFlags
        Public DeviceType As DeviceType
    End Class

    Public Class NativeMethods
        Public Enum WindowMessage
            KeyDown = &H100
        End Enum
    End Class

    Public Interface IFrameworkCallback
        Sub OnFrameMove(ByVal device As Device, ByVal appTime As Double, ByVal elapsedTime As Single)
        Sub OnFrameRender(ByVal device As Device, ByVal appTime As Double, ByVal elapsedTime As Single)
        Function OnMsgProc(ByVal hWnd As IntPtr, ByVal msg As NativeMethods.WindowMessage, ByVal wParam As IntPtr, ByVal lParam As IntPtr, ByRef noFurtherProcessing As Boolean) As IntPtr
        Sub InitializeApplication()
    End Interface

    Public Interface IDeviceCreation
        Function IsDeviceAcceptable(ByVal caps As Caps, ByVal adapterFormat As Format, ByVal backBufferFormat As Format, ByVal windowed As Boolean) As Boolean
        Sub ModifyDeviceSettings(ByVal settings As DeviceSettings, ByVal caps As Caps)
    End Interface

    Public Class Framework
        Implements IDisposable

        Private intWindow As Control
        Private isDisposed As Boolean

        Public Event Disposing As EventHandler
        Public Event DeviceLost As EventHandler
        Public Event DeviceCreated As DeviceEventHandler
        Public Event DeviceReset As DeviceEventHandler

        ''' <summary>The control given to CreateWindowInControl.</summary>
        Public ReadOnly Property Window() As Control
            Get
                Return intWindow
            End Get
        End Property
        Public Sub CreateWindowInControl(ByVal control As Control)
            intWindow = control
        End Sub
        ''' <summary>Runs the message loop of the window's form (else the first open form) until it closes.</summary>
        Public Sub MainLoop()
            Dim frm As Form = Nothing
            If intWindow IsNot Nothing Then frm = intWindow.FindForm()
            If frm Is Nothing AndAlso Application.OpenForms.Count > 0 Then frm = Application.OpenForms(0)
            If frm IsNot Nothing Then Application.Run(frm)
        End Sub
        Public ReadOnly Property ExitCode() As Integer
            Get
                Return 0
            End Get
        End Property
        ''' <summary>No device is created, so no device event follows.</summary>
        Public Sub CreateDevice(ByVal adapterOrdinal As Integer, ByVal windowed As Boolean, ByVal suggestedWidth As Integer, ByVal suggestedHeight As Integer, ByVal callback As IDeviceCreation)
        End Sub
        ''' <summary>Writes the error out; shows no modal box.</summary>
        Public Sub DisplayErrorMessage(ByVal e As Exception)
            Console.Error.WriteLine(e.Message)
        End Sub
        Public Sub SetCursorSettings(ByVal showCursorWhenFullscreen As Boolean, ByVal clipCursorWhenFullscreen As Boolean)
        End Sub
        Public Sub Initialize(ByVal parseCommandLine As Boolean, ByVal handleDefaultHotkeys As Boolean, ByVal showMessageBoxOnError As Boolean)
        End Sub
        Public Sub SetWndProcCallback(ByVal callback As WndProcCallback)
        End Sub
        Public Sub SetCallbackInterface(ByVal callback As IFrameworkCallback)
        End Sub
        Public ReadOnly Property FrameStats() As String
            Get
                ' Always empty in this stub; the sample framework fills FrameStats with frame-rate
                ' text.
                Return ""
            End Get
        End Property
        Public ReadOnly Property DeviceStats() As String
            Get
                Return ""
            End Get
        End Property
        Public ReadOnly Property BackBufferSurfaceDescription() As SurfaceDescription
            Get
                Return New SurfaceDescription
            End Get
        End Property
        Public ReadOnly Property IsD3DSettingsDialogShowing() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Sub ShowSettingsDialog(ByVal show As Boolean)
        End Sub
        Public Sub ToggleFullscreen()
        End Sub
        Public Sub ToggleReference()
        End Sub
        ''' <summary>May be called more than once; raises Disposing the first time only.</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            If isDisposed Then Exit Sub
            isDisposed = True
            RaiseEvent Disposing(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class GraphicsControlWindow
        Inherits UserControl
        Private intFrameWork As Framework
        Public Sub New()
        End Sub
        Public Sub New(ByVal f As Framework)
            intFrameWork = f
        End Sub
        Public Overridable Property frameWork() As Framework
            Get
                Return intFrameWork
            End Get
            Set(ByVal Value As Framework)
                intFrameWork = Value
            End Set
        End Property
    End Class

    Public Class ModelViewerCamera
        Public Property MaximumRadius As Single
        Public ReadOnly Property WorldMatrix() As Matrix
            Get
                ' Gives an all-zero matrix whatever the camera settings, and so do ViewMatrix and
                ' ProjectionMatrix; the sample framework's ModelViewerCamera builds these from its
                ' radius, view quaternion, projection parameters and mouse input.
                Return New Matrix
            End Get
        End Property
        Public ReadOnly Property ViewMatrix() As Matrix
            Get
                Return New Matrix
            End Get
        End Property
        Public ReadOnly Property ProjectionMatrix() As Matrix
            Get
                Return New Matrix
            End Get
        End Property
        Public Sub SetViewQuat(ByVal q As Quaternion)
        End Sub
        Public Sub SetProjectionParameters(ByVal fieldOfView As Single, ByVal aspect As Single, ByVal near As Single, ByVal far As Single)
        End Sub
        Public Sub SetWindow(ByVal width As Integer, ByVal height As Integer)
        End Sub
        Public Sub FrameMove(ByVal elapsedTime As Single)
        End Sub
        Public Function HandleMessages(ByVal hWnd As IntPtr, ByVal msg As NativeMethods.WindowMessage, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Boolean
            Return False
        End Function
    End Class

    Public Class Button
        Public Event Click As EventHandler
    End Class

    Public Class Dialog
        Public Sub New(ByVal parent As Framework)
        End Sub
        Public Function AddButton(ByVal id As Integer, ByVal text As String, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer) As Button
            Return New Button
        End Function
        Public Sub SetLocation(ByVal x As Integer, ByVal y As Integer)
        End Sub
        Public Sub SetSize(ByVal width As Integer, ByVal height As Integer)
        End Sub
        Public Sub OnRender(ByVal elapsedTime As Single)
        End Sub
        Public Function MessageProc(ByVal hWnd As IntPtr, ByVal msg As NativeMethods.WindowMessage, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Boolean
            Return False
        End Function
    End Class

    Public Class TextHelper
        Public Sub New(ByVal font As Direct3D.Font, ByVal sprite As Sprite, ByVal lineHeight As Integer)
        End Sub
        Public Sub Begin()
        End Sub
        Public Sub SetInsertionPoint(ByVal x As Integer, ByVal y As Integer)
        End Sub
        Public Sub SetForegroundColor(ByVal color As Integer)
        End Sub
        Public Sub DrawTextLine(ByVal text As String)
        End Sub
        Public Sub [End]()
        End Sub
    End Class

    Public Class ResourceCache
        Private Shared instance As New ResourceCache
        Public Shared Function GetGlobalInstance() As ResourceCache
            Return instance
        End Function
        Public Function CreateFont(ByVal device As Device, ByVal height As Integer, ByVal width As Integer, ByVal weight As FontWeight, ByVal mip As Integer, ByVal italic As Boolean, ByVal charSet As CharacterSet, ByVal outputPrecision As Precision, ByVal quality As FontQuality, ByVal pitchFamily As PitchAndFamily, ByVal faceName As String) As Direct3D.Font
            ' Always gives Nothing in this stub, so callers get no font; the sample framework's
            ' cache creates a Direct3D font on the device, or hands back one it already made.
            Return Nothing
        End Function
    End Class

    Public Class Utility
        Public Shared Function FindMediaFile(ByVal filename As String) As String
            ' Gives the name back unchanged; the sample framework searches its media folders for
            ' the file and returns the path it finds.
            Return filename
        End Function
        Public Shared Sub DisplaySwitchingToRefWarning(ByVal framework As Framework, ByVal sampleName As String)
        End Sub
    End Class

End Namespace
