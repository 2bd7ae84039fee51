' Provides a tool strip that runs root-finding methods on a selected function and draws their
' progress on a 2D visor. The constructor connects a FindRootUtil's point, line and tangent
' drawing delegates to a GraphicMathCls over the same visor. It builds the menus before the band,
' so the drop-down can hold them. A function arrives as a temporary selection and is promoted by
' the Add button; from then on CalcDelegate and DerivadeCalc evaluate it for whichever method menu
' item is checked. The finder's range and an on-screen WindowRange are kept equal in both
' directions, guarded by one flag, and a timer blinks the Run button during step-by-step runs.
Option Strict On
Option Explicit On
Imports garviTor
Imports CYSANEX.Math
Imports CYSANEX.Math.Parsing
Imports GraphicsObjects
Imports System.ComponentModel
Imports System.Drawing
Imports MathUtilities

Partial Public Class FindRootToolStripBar
    Inherits ToolStripUtilitiesBase

    ''' <summary>
    ''' FRoots holds the search range, the stepping state and the result; every button action goes
    ''' through it, and its RangeChange event feeds OnRangeChange.
    ''' </summary>
    Protected WithEvents FRoots As FindRootUtil
    Protected GMCls As GraphicsObjects.GraphicMathCls

    ''' <summary>
    ''' Ticks every 500 ms while a stepped search runs; T_Event uses each tick to flip the Run
    ''' button image.
    ''' </summary>
    Protected WithEvents Tmr As Timer

    ''' <summary>
    ''' intCalc is the function the searches evaluate. CalcDelegate and DerivadeCalc read it with no
    ''' null check, so the buttons that reach them stay disabled while it is Nothing.
    ''' </summary>
    Protected intCalc As ICalcSC
    ''' <summary>
    ''' A candidate function waiting for the Add button before it becomes intCalc.
    ''' </summary>
    Protected intCalcTemp As ICalcSC

    ''' <summary>
    ''' On-screen copy of FRoots.Range; its RangeChange event writes back into FRoots through
    ''' OnGraphicRangeChange.
    ''' </summary>
    Protected WithEvents intFindingRange As WindowRange

    Protected TlBarBtnAddFunc As ToolStripButton
    Protected TLBarBtnAdjustToLimit As ToolStripButton
    Protected TlBarBtnRun As ToolStripButton
    Protected TlBarBtnStepByStep As ToolStripButton
    Protected TlBarBtnShowBracket As ToolStripButton
    Protected TlBarBtnBIn As ToolStripButton
    Protected TlBarBtnBOut As ToolStripButton
    Protected TlBarDD As ToolStripDropDownButton

    Protected WithEvents MnuItmFP As ToolStripMenuItem
    Protected WithEvents MnuItmSec As ToolStripMenuItem
    Protected WithEvents MnuItmBisec As ToolStripMenuItem
    Protected WithEvents MnuItmNewt As ToolStripMenuItem
    Protected WithEvents MnuItmRidd As ToolStripMenuItem
    Protected WithEvents MnuItmBIn As ToolStripMenuItem
    Protected WithEvents MnuItmBOut As ToolStripMenuItem

    ''' <summary>
    ''' Set while one side of the range sync is being written, so the handler for the other side
    ''' does not write back again.
    ''' </summary>
    Private RangeIsChanging As Boolean

    Public Sub New(ByVal Visor2D As IVisorBase, ByVal TlBar As ToolStripContainer)
        MyBase.New(Visor2D, TlBar)
        FRoots = New FindRootUtil
        ' Visor2D must implement IVisorCoordinates, and be a VisorXYAdvanced below, or these CType
        ' casts throw InvalidCastException.
        GMCls = New GraphicsObjects.GraphicMathCls(CType(Visor2D, GraphicsObjects.IVisorCoordinates))
        ' The finder draws its points, lines and tangents through these delegates, so its drawing
        ' lands in visor coordinates.
        FRoots.DrawPointMethod = AddressOf GMCls.DrawPoint
        FRoots.DrawLineMethod = AddressOf GMCls.DrawLine
        FRoots.DrawTangentMethod = AddressOf GMCls.DrawTangent
        FRoots.EnableAnimation = True
        Tmr = New Timer
        Tmr.Interval = 500
        ' The Run button blinks between images 0 and 1.
        ImgLst.Images.Add(New Icon(Me.GetType, "FRStepByStep.ico"))
        ImgLst.Images.Add(New Icon(Me.GetType, "FRFalseP.ico"))
        ' Hidden, as Show/Hide Find Region starts unchecked; Refresh keeps the two together.
        intFindingRange = New WindowRange(CType(Visor2D, VisorXYAdvanced), FRoots.Range) With {.Visible = False}
        ' Menus must exist before InitializeBands, which adds these items to the drop-down; in the
        ' other order it would pass Nothing.
        InitializeMenus()
        InitializeBands()
    End Sub

    Private Sub InitializeBands()
        Band = New ToolStrip
        Band.ImageList = ImgLst

        ' Items.Add with text, image and handler creates a ToolStripButton, so the CType holds;
        ' the button stays off until TemporalSelectedCalcObject gets a value.
        TlBarBtnAddFunc = CType(Band.Items.Add("", New Bitmap(Me.GetType, "PlusXP.bmp"), AddressOf AddSelectedFunction), ToolStripButton)
        TlBarBtnAddFunc.ToolTipText = "Add Selected Function"
        TlBarBtnAddFunc.Enabled = False


        TlBarDD = New ToolStripDropDownButton("", New Bitmap(Me.GetType, "FRFalseP.ico"))
        Band.Items.Add(CType(TlBarDD, ToolStripItem))
        TlBarDD.Name = "BvTlBarBtnFRoot"
        TlBarDD.DropDownItems.Add(CType(MnuItmBisec, ToolStripItem))
        TlBarDD.DropDownItems.Add(CType(MnuItmFP, ToolStripItem))
        TlBarDD.DropDownItems.Add(CType(MnuItmSec, ToolStripItem))
        TlBarDD.DropDownItems.Add(CType(MnuItmRidd, ToolStripItem))
        TlBarDD.DropDownItems.Add(CType(MnuItmNewt, ToolStripItem))
        TlBarDD.DropDownItems.Add(New ToolStripSeparator)
        TlBarDD.DropDownItems.Add(CType(MnuItmBIn, ToolStripItem))
        TlBarDD.DropDownItems.Add(CType(MnuItmBOut, ToolStripItem))
        TlBarDD.ToolTipText = "Find Root"
        ' Clicking the drop-down's own face also runs FindRoot_Click; that sender is not a
        ' ToolStripMenuItem, so the checked method is kept and simply rerun.
        AddHandler TlBarDD.Click, AddressOf FindRoot_Click


        TlBarBtnBIn = CType(Band.Items.Add("", New Bitmap(Me.GetType, "BracketIn.ico"), AddressOf BackedIn), ToolStripButton)
        TlBarBtnBIn.Name = "BvTlBarBtnBracketIn"
        TlBarBtnBIn.ToolTipText = "Bracket In Roots"
        TlBarBtnBIn.Enabled = False

        TlBarBtnBOut = CType(Band.Items.Add("", New Bitmap(Me.GetType, "BracketOut.ico"), AddressOf BackedOut), ToolStripButton)
        TlBarBtnBOut.ToolTipText = "Bracket Out Roots"

        Band.Items.Add(New ToolStripSeparator)

        ' The checked state of this button drives Refresh and Redraw, deciding whether the find
        ' region is shown.
        TlBarBtnShowBracket = CType(Band.Items.Add("", New Bitmap(Me.GetType, "ShowBracket.ico"), AddressOf Refresh), ToolStripButton)
        TlBarBtnShowBracket.CheckOnClick = True
        TlBarBtnShowBracket.ToolTipText = "Show/Hide Find Region"

        TlBarBtnStepByStep = CType(Band.Items.Add("", New Bitmap(Me.GetType, "FRStepByStep.ico"), AddressOf EnableStepping), ToolStripButton)
        TlBarBtnStepByStep.CheckOnClick = True
        TlBarBtnStepByStep.ToolTipText = "Enable Step by Step Root Find"


        ' Created without an image; ImageIndex 0 takes the first icon of ImgLst through
        ' Band.ImageList.
        TlBarBtnRun = CType(Band.Items.Add("", Nothing, AddressOf RunFunctionDraw), ToolStripButton)
        TlBarBtnRun.ImageIndex = 0
        TlBarBtnRun.ToolTipText = "Push to Next Step"
        ' Shown only while stepping is on; EnableStepping keeps it in step.
        TlBarBtnRun.Visible = False

        Band.Items.Add(New ToolStripSeparator)

        TLBarBtnAdjustToLimit = CType(Band.Items.Add("", New Bitmap(Me.GetType, "ExpandToVisor.ico"), AddressOf AdjustToVisorLimit), ToolStripButton)
        TLBarBtnAdjustToLimit.ToolTipText = "Adjust to Visor Limit"

        TlBar.TopToolStripPanel.Controls.Add(Band)

        ' Leaves Show/Hide Find Region and Adjust to Visor Limit usable with no function; the rest
        ' waits for intCalc.
        EnableButtons(False)
    End Sub

    Private Sub InitializeMenus()

        MnuItmFP = New ToolStripMenuItem
        MnuItmSec = New ToolStripMenuItem
        MnuItmBisec = New ToolStripMenuItem
        MnuItmNewt = New ToolStripMenuItem
        MnuItmRidd = New ToolStripMenuItem
        MnuItmBIn = New ToolStripMenuItem
        MnuItmBOut = New ToolStripMenuItem

        ' False Position is the method selected at start.
        MnuItmFP.Checked = True
        MnuItmFP.Checked = True
        MnuItmFP.Text = "False Position"
        MnuItmSec.Text = "Secant Method"
        MnuItmBisec.Text = "Bisection"
        MnuItmNewt.Text = "Newton Raphson"
        MnuItmRidd.Text = "Ridders Method"
        MnuItmBIn.Text = "Bracket In"
        MnuItmBOut.Text = "Bracket Out"
    End Sub


    <Browsable(False)> Public ReadOnly Property RootFinderObject() As FindRootUtil
        Get
            Return FRoots
        End Get
    End Property

    <Browsable(False)> Public Property SelectedCalcObject() As ICalcSC
        Get
            Return intCalc
        End Get
        Set(ByVal Value As ICalcSC)
            ' Reassigning the same object does nothing; assigning Nothing disables the search
            ' buttons.
            If intCalc Is Value Then Exit Property
            intCalc = Value
            EnableButtons(Not intCalc Is Nothing)
        End Set
    End Property

    <Browsable(False)> Public Property TemporalSelectedCalcObject() As ICalcSC
        Get
            Return intCalcTemp
        End Get
        Set(ByVal Value As ICalcSC)
            If intCalcTemp Is Value Then Exit Property
            intCalcTemp = Value
            ' The Add button reflects whether a candidate is waiting.
            TlBarBtnAddFunc.Enabled = Not intCalcTemp Is Nothing
        End Set
    End Property

    <Browsable(False)> Public ReadOnly Property Buttons() As ToolStripItemCollection
        Get
            Return Band.Items
        End Get
    End Property

    Private Sub EnableButtons(ByVal Enabled As Boolean)
        TlBarBtnBIn.Enabled = Enabled
        TlBarBtnBOut.Enabled = Enabled
        TlBarBtnRun.Enabled = Enabled
        TlBarBtnStepByStep.Enabled = Enabled
        TlBarDD.Enabled = Enabled
    End Sub

    Private Sub AddSelectedFunction(ByVal sender As Object, ByVal e As EventArgs)
        ' Promotes the candidate. intCalcTemp stays set, so assigning the same object to
        ' TemporalSelectedCalcObject again hits its identity check and leaves Add disabled.
        intCalc = intCalcTemp
        TlBarBtnAddFunc.Enabled = False
        EnableButtons(Not intCalc Is Nothing)
    End Sub

    Private Sub BackedOut(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmBOut.Click
        BackedOut()
    End Sub

    Private Sub BackedIn(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmBIn.Click
        BackedIn()
    End Sub

    Private Sub RunFunctionDraw(ByVal sender As Object, ByVal e As EventArgs)
        RunFunctionDraw()
    End Sub

    Private Sub EnableStepping(ByVal sender As Object, ByVal e As EventArgs)
        EnableStepping()
    End Sub

    Public Sub BackedIn()
        ' Records every sub-interval of the current range where the function changes sign.
        FRoots.BrackedIn(New RangeF() {FRoots.Range}, AddressOf CalcDelegate)
    End Sub

    Public Sub BackedOut()
        FRoots.BrackedOut(FRoots.Range, AddressOf CalcDelegate)
    End Sub

    Private Sub RunFunctionDraw()
        ' Advances a stepped search by one step; does nothing when stepping is off.
        If FRoots.EnableStepping Then FRoots.NextStep()
    End Sub

    Private Sub EnableStepping()
        ' The toggle lives in FRoots; the button's CheckOnClick state flips alongside it on each
        ' click.
        FRoots.EnableStepping = Not FRoots.EnableStepping
        TlBarBtnRun.Visible = FRoots.EnableStepping
    End Sub

    Private Sub FindRoot()
        ' Drawing goes straight to a Graphics of the render control, outside its Paint cycle.
        Dim G As Graphics = intRenderCtl.CreateGraphics

        ' Repaints the control first, clearing drawing left by an earlier search before new points
        ' are drawn.
        intRenderCtl.Refresh()
        ' Starts the blink timer for a stepped run; T_Event stops it once a root is found or
        ' stepping is off.
        If FRoots.EnableStepping And Not Tmr.Enabled Then Tmr.Start()
        ' The first checked item in this order wins; with none checked no search runs, and
        ' RootFounded is still read below.
        If MnuItmFP.Checked Then
            FRoots.FRFalsePosition(G, AddressOf CalcDelegate)
        ElseIf MnuItmSec.Checked Then
            FRoots.FRSecant(G, AddressOf CalcDelegate)
        ElseIf MnuItmBisec.Checked Then
            FRoots.FRbisection(G, AddressOf CalcDelegate)
        ElseIf MnuItmRidd.Checked Then
            FRoots.FRRidders(G, AddressOf CalcDelegate)
        ElseIf MnuItmNewt.Checked Then
            ' Newton uses DerivadeCalc as the derivative.
            FRoots.FRNewtonRaphsonSafe(G, AddressOf CalcDelegate, AddressOf DerivadeCalc)
        End If

        ' Only a found root is reported; a failed search sends no message.
        If FRoots.RootFounded Then
            OnSendMessage(Me, _
                          New MessageEventArgs("Root Found at x = " & CStr(FRoots.RootValue), _
                                               MessageEventArgs.EMessageType.Info))
        End If

    End Sub


    Private Sub FindRoot_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItmFP.Click, MnuItmSec.Click, MnuItmBisec.Click, MnuItmNewt.Click, MnuItmRidd.Click

        ' Unchecks all five methods and checks the clicked one, so exactly one stays selected
        ' after any menu click.
        If TypeOf sender Is ToolStripMenuItem Then
            MnuItmFP.Checked = False
            MnuItmSec.Checked = False
            MnuItmNewt.Checked = False
            MnuItmBisec.Checked = False
            MnuItmRidd.Checked = False

            CType(sender, ToolStripMenuItem).Checked = True
        End If
        FindRoot()
    End Sub

    Private Sub T_Event(ByVal sender As Object, ByVal e As EventArgs) Handles Tmr.Tick
        ' Stops at image 1 when done; otherwise alternates 0 and 1 each tick, so the 500 ms
        ' interval gives a one-second blink.
        If FRoots.RootFounded Or Not FRoots.EnableStepping Then
            Tmr.Stop()
            TlBarBtnRun.ImageIndex = 1
        ElseIf TlBarBtnRun.ImageIndex = 0 Then
            TlBarBtnRun.ImageIndex = 1
        Else
            TlBarBtnRun.ImageIndex = 0
        End If
    End Sub

    Protected Sub AdjustToVisorLimit(ByVal sender As Object, ByVal e As EventArgs)
        ' Skips the assignment and the repaint when the range already equals the visor's X range.
        If intVisor2D Is Nothing OrElse FRoots.Range = intVisor2D.XRange Then Exit Sub
        FRoots.Range = intVisor2D.XRange
        CType(intVisor2D, VisorBase).Refresh()
    End Sub

    ''' <summary>
    ''' Adapter from Single to the Double-based ICalcSC: only the real part of the result is used,
    ''' then narrowed back to Single.
    ''' </summary>
    Friend Function CalcDelegate(ByVal s As Single) As Single
        Return CSng(intCalc.Calc(CDbl(s)).Real)
    End Function

    ''' <summary>
    ''' Central difference (f(s1+ds) - f(s1-ds)) / (2·ds). For f(x)=x², s1=1, ds=0.1: y1=0.81,
    ''' y2=1.21, 0.5·0.4/0.1=2. ds must be nonzero; at zero the Single division gives NaN or
    ''' infinity.
    ''' </summary>
    Friend Function DerivadeCalc(ByVal s1 As Single, ByVal ds As Single) As Single
        Dim y1 As Single
        Dim y2 As Single
        y1 = CSng(intCalc.Calc(CDbl(s1 - ds)).Real)
        y2 = CSng(intCalc.Calc(CDbl(s1 + ds)).Real)

        Return 0.5! * (y2 - y1) / ds
    End Function

    Private Overloads Sub Refresh(ByVal sender As Object, ByVal e As EventArgs)
        Refresh()
    End Sub

    Public Overrides Sub Refresh()
        ' Ties the region graphic's visibility to the toggle; when shown, OnRangeChange copies in
        ' FRoots.Range so the graphic starts from the finder's current range.
        intFindingRange.Visible = TlBarBtnShowBracket.Checked
        If TlBarBtnShowBracket.Checked Then
            OnRangeChange(Me, New EventArgs())
        End If
        MyBase.Refresh()
    End Sub

    Protected Sub OnGraphicRangeChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles intFindingRange.RangeChange
        ' Graphic to finder: if setting FRoots.Range raises RangeChange, the flag makes
        ' OnRangeChange skip it, so the two handlers do not call each other.
        If Not RangeIsChanging Then
            RangeIsChanging = True
            FRoots.Range = intFindingRange.Range
            RangeIsChanging = False
        End If
    End Sub

    Protected Sub OnRangeChange(ByVal sender As Object, ByVal e As EventArgs) Handles FRoots.RangeChange
        ' Finder to graphic, guarded the same way; Refresh also calls this directly with Me as
        ' sender.
        If Not RangeIsChanging Then
            RangeIsChanging = True
            intFindingRange.Range = FRoots.Range
            RangeIsChanging = False
        End If
    End Sub

    ''' <summary>
    ''' Left empty, so mouse down, up and move on the render control do nothing in this tool.
    ''' </summary>
    Protected Overrides Sub OnRenderControl_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

    End Sub

    Protected Overrides Sub OnRenderControl_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

    End Sub

    Protected Overrides Sub OnRenderControl_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

    End Sub

    Public Overrides Sub Redraw(ByVal sender As Object, ByVal p As System.Windows.Forms.PaintEventArgs)
        ' Paint hook: the find region is drawn only while Show/Hide Find Region is checked.
        If TlBarBtnShowBracket.Checked Then intFindingRange.Redraw(Me, p)
    End Sub
End Class
