Imports CYSANEX.Math
Imports garviTor

Public Enum GraphColorMode
    CScreen
    CPrinter
    CUser
    PastelColor = CScreen
    MonochromeClear = CPrinter
    MonochromeDark = CUser
End Enum

Public Enum BV2DColors
    CFunc0 = 0
    CFunc1 = 1
    CFunc2 = 2
    CFunc3 = 3
    CFunc4 = 4
    CFunc5 = 5
    CFunc6 = 6
    CFunc7 = 7
    CFunc8 = 8
    CFunc9 = 9
    CStats = 10
    CFunctionName = 11
    CImageBack = 12
    CAxis = 13
    CSubAxis = 14
    CMainAxisLabels = 15
    CMainAxisValue = 16
    CSubAxisValue = 17
    CFrame = 18
    CFrameBorder = 19
    Color1 = CFunc0
    Color2 = CFunc1
    Color3 = CFunc2
    Color4 = CFunc3
    Color5 = CFunc4
    Color6 = CFunc5
    Color7 = CFunc6
    Color8 = CFunc7
    Color9 = CFunc8
    Color10 = CFunc9
    Color11 = CStats
    Color12 = CFunctionName
    Red = CFunc0
    Blue = CFunc2
    BackColor = CImageBack
    IntegralColor = CFrame
    gridColor = CFrameBorder
    Text = CAxis
    AxisColor = CAxis
    splitTextColor = CSubAxis
    SubAxisColor = CSubAxis
    NormalColor = CMainAxisLabels
    LabelColor = CMainAxisLabels
End Enum

''' <summary>
''' The same names have different numbers than in BV2DColors (CStats is 10 there and 0 here), so
''' never convert between them by integer value.
''' </summary>
Public Enum BV3DColors
    CStats = 0
    CFunctionName = 1
    CImageBack = 2
    CAxis = 3
    CSubAxis = 4
    CMainAxisLabels = 5
    CMainAxisValue = 6
    CSubAxisValue = 7
End Enum

Public Enum EEngineState
    EInicializing = 0
    EReady = 1
    EWaitingForData = 2
    EError = 3
    EExternalSetedToIdle = 4
    EBusy = 5
    EDisposing = 6
    Running = EReady
    Idle = EReady
    RedrawingValues = EBusy
    Drawing = EBusy
    [Error] = EError
    Engine_Visor_Coordinates = EInicializing
    NoAttributes = EWaitingForData
    Refreshing = EExternalSetedToIdle
End Enum

Public Enum BVSisColorType
    S2D
    S3D
    SSistem
    _2DColors = S2D
End Enum

Public Enum BVSisColors
    ''' <summary>
    ''' Starts at 50, outside the 2D and 3D numbering.
    ''' </summary>
    CStats = 50
    CFunctionName = 51
End Enum


Public Enum TypeOfBlock
    Generator
    TransferBlock
    Mixer
End Enum

Public Enum TypeOfInputFase
    NonInverter
    Inverter
End Enum

Public Enum TypeOfMixer
    Adder
    Multiplier
    Divider
    Power
End Enum

''' <summary>
''' FInternal lets the scanner's own timer step the sweep. FExternal, the scanner default, requires
''' the caller to step it.
''' </summary>
Public Enum FireTypes
    FInternal
    FExternal
End Enum

Public Enum EColorGradient
    Fire
    Emerald
    NewViolet
    Rainbow
    Custom
End Enum

''' <summary>
''' BRunToTheEnd is value 0 and the scanner default.
''' </summary>
Public Enum BarrierRunTypes
    BRunToTheEnd = 0 'Start in Min--> run until Max --> Stop
    'Only a Run Can Start a BarrierRun in Define State
    BRunGoAndCome = 1 'Start in Min--> run until Max --> reverse Direction
    'until Min--> Reverse until Max.... and Rep
    BRunAndReStart = 2 'Start in Min--> run until Max --> Go to the Min and Go
    'until Max--> Go to the min and go...and Rep
End Enum

Public Enum ScannerState
    BStopped = 0
    BRunning
    ''' <summary>
    ''' BPaused is held only while OnTick is taking a step.
    ''' </summary>
    BPaused
    Scanning = BRunning
End Enum
