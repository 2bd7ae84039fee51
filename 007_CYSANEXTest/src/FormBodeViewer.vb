Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D
Imports Microsoft.Samples.DirectX.UtilityToolkit


Imports CYSANEX.TopLevel.Parsing
Imports CYSANEX.TopLevel.Laplace
Imports CYSANEX.Math
Imports CYSANEX.Math.Analisys
Imports CYSANEX.Math.Analisys.Transforms
Imports System.Threading.Thread

Imports GraphicsObjects
Imports GraphicsUtilities
Imports CYSANEX.controls
Imports MathUtilities
Imports CYSANEX.Modules



Imports garviTor.StringUtils
Imports daltaTec
Imports MidRange

Partial Public Class FormBodeViewer
    ''' <summary>
    ''' Shared, so every FormBodeViewer instance writes through the same LogUtility.
    ''' </summary>
    Protected Shared LogUtil As LogUtility
    ''' <summary>
    ''' None is 0, so an unassigned DemoLoaded field such as intDemoLoaded starts as None.
    ''' </summary>
    Enum DemoLoaded
        Amplifier1 = 1
        Amplifier2 = 2
        Amplifier3 = 3
        LM741 = 4
        Integrador = 5
        Derivador = 6
        None = 0
    End Enum

    '--- enmascarando opciones ---'
    Private intDemoLoaded As DemoLoaded

    Private disableRootFinding As Boolean
    Private disableRootLocus As Boolean


    ''' <summary>
    ''' The single As clause gives all five names the type VisorCtl.
    ''' </summary>
    Private VisorCtlMod1, VisorCtlPH1, VisorCtlMod2, VisorCtlPH2, _
    VisorCtlCP As CYSANEX.controls.VisorCtl


    Private intD3DManager As ID3DManagable
    Friend WithEvents FullD3DControl1 As FullD3DControl2

    Private frameWork As Microsoft.Samples.DirectX.UtilityToolkit.Framework


    Private ZoomToolBar As ZoomToolStrip
    Private RLToolBar As RLStripToolBar
    Private FRToolBar As FindRootToolStripBar
    Private FFTToolBar As FFTToolStripBar

    Private MainScanner As AdvancedSingleScanner


    Private tnVisors As TreeNode
    Private tnLaplaceFn As TreeNode
    Private tnFunctions As TreeNode
    Private tnCursors As TreeNode
    Private tnScan As TreeNode
    Private tnParams As TreeNode
    Private tnParamsControlled As TreeNode
    Private tnFFTObj As TreeNode
    Private tnRecycleBin As TreeNode

    Private tnSings As TreeNode
    Private tnRL As TreeNode

    Private tnParseableFn As TreeNode
    Private tn3D As TreeNode
    Private tnRootFinding As TreeNode
    Private tnOthers As TreeNode

    Private tnFFTSpectrum As TreeNode


    Private htblListItmObj As Dictionary(Of ListViewItem, Object)
    Private htblNodeObj As Dictionary(Of TreeNode, Object)
    Private htblObjNode As Dictionary(Of Object, TreeNode)

    Private htblfnGoV As Dictionary(Of FunctionBase, GraphOfVisorSimple)
    Private htblfnGoVP As Dictionary(Of FunctionBase, GraphOfVisorSimple)

    Private htblfnSysC As Dictionary(Of FunctionBase, BasicSystemCalc)

    Private Selected3Dfn As FunctionBase

    Private SelectedSing As CYSANEX.Math.Singularity

    Private LapFn As LaplaceFunction
    Private Fn As FunctionBase

    Private Pr As Parameter

    Private selectedObj As Object

    ''' <summary>
    ''' Dim at class level declares a Private field, as with the Dim fields below.
    ''' </summary>
    Dim SystemCalc As AutoSystemCalc

    Private FnProp As FunctionPropertiesDescriptor
    Private ScProp2 As ScannerPropertiesDescriptorBase
    Private SCProp As ScannerPropertiesDescriptor


    Dim dontRun As Boolean

    Dim PreviousOption As Integer

    ''' <summary>
    ''' Both names share the one As clause, so each is a WordItemBase.
    ''' </summary>
    Dim cbItmFn, cbItmMathFn As WordItemBase


#Region " fn's para lambda exp's "

    Delegate Sub simpleDelegate()
    Dim DelPtr As simpleDelegate
    Dim Disable3DLimitChange As Boolean

#End Region

End Class
