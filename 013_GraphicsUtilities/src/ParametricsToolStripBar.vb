' Provides a toolbar band that steps, runs and pauses a parameter scan driven by the shared
' ComplexMultiScanner, and decides which parameters take part in it. SelectedParameter is the hub:
' every add or remove path ends by setting it, and its setter enables either Add or Remove
' depending on whether the scanner already holds that parameter. The step, reset and run buttons
' forward to ScannerProperties. When the scanner raises GetLimit, the handler moves to the UI
' thread and then enables only the buttons that still lead away from the reached limit.
Imports MidRange

Public Class ParametricsToolStripBar
    Inherits ToolStripBase

    ''' <summary>
    ''' The WithEvents declaration is what wires MainScanner.GetLimit to the handler below; Scanner
    ''' exposes this same instance to callers.
    ''' </summary>
    Protected WithEvents MainScanner As New ComplexMultiScanner
    ''' <summary>
    ''' Holds the parameter last assigned through SelectedParameter; the Add and Remove button
    ''' handlers act on it.
    ''' </summary>
    Protected intParam As CYSANEX.Math.ParameterBase
    Protected intSnaps As List(Of Hashtable) = New List(Of Hashtable)
    Protected TlBarBtnAdd As ToolStripButton
    Protected TlBarBtnRemove As ToolStripButton
    Protected TlBarBtnForward As ToolStripButton
    Protected TlBarBtnBackward As ToolStripButton
    Protected TlBarBtnMax As ToolStripButton
    Protected TlBarBtnMin As ToolStripButton
    Protected TlBarBtnParamRun As ToolStripButton
    Protected TlBarBtnSnap As ToolStripButton

    Public Event ParamAdded(ByVal sender As Object, ByVal e As EventArgs)
    Public Event ParamRemoved(ByVal sender As Object, ByVal e As EventArgs)

    Public Sub New(ByVal MainToolBar As ToolStripContainer)
        MyBase.New(MainToolBar)
        InitializeToolBar()
    End Sub

    Private Sub InitializeToolBar()
        ImgLst.Images.Add(New Icon(Me.GetType, "ParamBck.ico"))
        ImgLst.Images.Add(New Icon(Me.GetType, "ParamRun.ico"))
        ImgLst.Images.Add(New Icon(Me.GetType, "ParamFwd.ico"))
        ImgLst.Images.Add(New Icon(Me.GetType, "ParamToBegin.ico"))
        ImgLst.Images.Add(New Icon(Me.GetType, "ParamToEnd.ico"))
        ImgLst.Images.Add(New Icon(Me.GetType, "ParamStop.ico"))
        ImgLst.Images.Add(New Icon(Me.GetType, "AddParam.ico"))
        ImgLst.Images.Add(New Icon(Me.GetType, "RemoveParam.ico"))
        ImgLst.Images.Add(New Icon(Me.GetType, "RemoveParam.ico"))
        Band = New ToolStrip
        Band.Name = "ParamBand"
        Band.ImageList = ImgLst
        ' Each Items.Add call returns the created ToolStripButton; AddressOf resolves to the
        ' private overload with the (sender, e) signature that an EventHandler needs.
        TlBarBtnAdd = Band.Items.Add("", Nothing, AddressOf Add)
        TlBarBtnAdd.ImageIndex = 6
        TlBarBtnAdd.ToolTipText = "Add Selected Parameter"
        TlBarBtnAdd.Enabled = False
        TlBarBtnRemove = Band.Items.Add("", Nothing, AddressOf Remove)
        TlBarBtnRemove.ImageIndex = 7
        TlBarBtnRemove.ToolTipText = "Remove Selected Parameter"
        TlBarBtnRemove.Enabled = False
        Band.Items.Add(New ToolStripSeparator)
        TlBarBtnBackward = Band.Items.Add("", Nothing, AddressOf ParamBackward)
        TlBarBtnBackward.ImageIndex = 0
        TlBarBtnBackward.ToolTipText = "Step Back Parameter Value"
        TlBarBtnParamRun = Band.Items.Add("", Nothing, AddressOf RunParametrics)
        TlBarBtnParamRun.ImageIndex = 1
        TlBarBtnParamRun.ToolTipText = "Start Parametrics Scan"
        TlBarBtnForward = Band.Items.Add("", Nothing, AddressOf ParamForward)
        TlBarBtnForward.ImageIndex = 2
        TlBarBtnForward.ToolTipText = "Step Forward Parameter Value"
        Band.Items.Add(New ToolStripSeparator)
        TlBarBtnMin = Band.Items.Add("", Nothing, AddressOf Reset)
        TlBarBtnMin.ImageIndex = 3
        TlBarBtnMin.ToolTipText = "Reset Parameter to Min Value"
        TlBarBtnMax = (Band.Items.Add("", Nothing, AddressOf SetToMax))
        TlBarBtnMax.ImageIndex = 4
        TlBarBtnMax.ToolTipText = "Set Parameter To Max Value"
        Band.Items.Add(New ToolStripSeparator)
        ' This button is only a toggle: CheckOnClick flips its Checked state and no click handler
        ' is attached.
        TlBarBtnSnap = Band.Items.Add("Take Snap Shots")
        TlBarBtnSnap.ImageIndex = 8
        TlBarBtnSnap.CheckOnClick = True
        TlBarBtnSnap.ToolTipText = "Take Snap Shots"
        TlBarContainer.TopToolStripPanel.Controls.Add(Band)
    End Sub

#Region "Properties"
    Property SelectedParameter() As CYSANEX.Math.ParameterBase

        Get
            Return intParam
        End Get

        Set(ByVal Value As CYSANEX.Math.ParameterBase)
            ' The field is stored first, then the buttons are set from scanner membership, so Add
            ' and Remove are never both enabled.
            intParam = Value
            If Value Is Nothing Then
                TlBarBtnAdd.Enabled = False
                TlBarBtnRemove.Enabled = False
            ElseIf MainScanner.Contains(Value) Then
                TlBarBtnAdd.Enabled = False
                TlBarBtnRemove.Enabled = True
            Else
                TlBarBtnRemove.Enabled = False
                TlBarBtnAdd.Enabled = True
            End If
        End Set

    End Property

    ReadOnly Property Scanner() As ComplexMultiScanner
        Get
            Return MainScanner
        End Get
    End Property
#End Region

#Region "Methods"

    Public Function ContainsParam(ByVal Param As CYSANEX.Math.Parameter) As Boolean
        Return MainScanner.Contains(Param)
    End Function

    ''' <summary>
    ''' Returns the scanner's modifier for Param: a new one when Param is added, or the existing one
    ''' when Param is already present, in which case ParamAdded is not raised.
    ''' </summary>
    Public Function Add(ByVal Param As CYSANEX.Math.Parameter) As ScanResponseModifier
        If Not MainScanner.Contains(Param) Then
            Add = MainScanner.Add(Param)
            ' Set only after the scanner holds Param, so the setter sees it as contained and
            ' enables Remove instead of Add.
            SelectedParameter = Param
            RaiseEvent ParamAdded(Me, New EventArgs)
        Else
            Add = MainScanner.Item(Param)
            SelectedParameter = Param
        End If
    End Function

    Public Sub Add(ByVal Param As CYSANEX.Math.ParameterBase, ByVal RespMod As ScanResponseModifier)
        ' Membership is read before the Add call because afterwards it would always be true and
        ' the event could not be limited to genuinely new parameters.
        Dim revent As Boolean = Not MainScanner.Contains(Param)
        MainScanner.Add(Param, RespMod)
        If revent Then
            RaiseEvent ParamAdded(Me, New EventArgs)
        End If
        SelectedParameter = Param
    End Sub

    Public Sub Remove(ByVal Target As CYSANEX.Math.Parameter)
        If MainScanner.Contains(Target) Then
            MainScanner.Remove(Target)
            ' Reassigned after removal so the setter finds the parameter missing and flips the
            ' buttons back to Add enabled, Remove disabled.
            SelectedParameter = Target
            RaiseEvent ParamRemoved(Me, New EventArgs)
        End If
    End Sub

    Public Sub ParamBackward()
        ' Stepping back moves away from the top, so Forward and Max are re-enabled before the
        ' step.
        EnableButtons(False, True)
        MainScanner.ScannerProperties.StepBackward()
    End Sub

    Public Sub ParamForward()
        ' Mirrors ParamBackward: stepping forward re-enables Backward and Min.
        EnableButtons(True, True)
        MainScanner.ScannerProperties.StepForward()
    End Sub

    Public Sub Reset()
        MainScanner.ScannerProperties.Reset()
    End Sub

    Public Sub SetToMax()
        MainScanner.ScannerProperties.SetToMax()
    End Sub

    ''' <summary>
    ''' Acts as a toggle: while scanning it stops the timer and shows the run icon; otherwise it
    ''' starts the timer and shows the pause icon at index 5.
    ''' </summary>
    Public Sub RunParametrics()
        If MainScanner.ScannerProperties.State = ScannerState.Scanning Then
            MainScanner.ScannerProperties.StopTimer()
            TlBarBtnParamRun.ImageIndex = 1
            TlBarBtnParamRun.ToolTipText = "Run parametrics analisys"
        Else
            ' At the top value a run begins again from the minimum through Reset; in any other
            ' position all four step buttons are enabled first.
            If MainScanner.ScannerProperties.IsAtTopValue Then
                Reset()
            Else
                EnableButtons(False, True)
                EnableButtons(True, True)
            End If
            MainScanner.ScannerProperties.StartTimer()
            TlBarBtnParamRun.ImageIndex = 5
            TlBarBtnParamRun.ToolTipText = "Pause parametrics analisys"
        End If
    End Sub
#End Region

#Region "Events"

    ''' <summary>
    ''' The Remove button handler, which needs a selected parameter; the cast requires that
    ''' parameter to be a CYSANEX.Math.Parameter.
    ''' </summary>
    Private Sub Remove(ByVal sender As Object, ByVal e As EventArgs)
        If intParam IsNot Nothing Then
            Remove(CType(intParam, CYSANEX.Math.Parameter))
        End If
    End Sub

    Private Sub ParamForward(ByVal sender As Object, ByVal e As EventArgs)
        ParamForward()
    End Sub

    Private Sub Add(ByVal sender As Object, ByVal e As EventArgs)
        If intParam IsNot Nothing Then
            Add(CType(intParam, CYSANEX.Math.Parameter))
        End If
    End Sub

    Private Sub ParamBackward(ByVal sender As Object, ByVal e As EventArgs)
        ParamBackward()
    End Sub

    Private Sub Reset(ByVal sender As Object, ByVal e As EventArgs)
        Reset()
    End Sub

    Private Sub SetToMax(ByVal sender As Object, ByVal e As EventArgs)
        SetToMax()
    End Sub

    Private Sub RunParametrics(ByVal sender As Object, ByVal e As EventArgs)
        RunParametrics()
    End Sub

    Private Delegate Sub simpleDelegate()

    ''' <summary>
    ''' GetLimit may arrive on a thread other than the UI thread, so the handler checks this object
    ''' first and then the container, and runs the parameterless overload on the thread that owns
    ''' the controls.
    ''' </summary>
    Private Sub MainScanner_GetLimit(ByVal sender As Object, ByVal e As EventArgs) Handles MainScanner.GetLimit
        If Me.InvokeRequired Then
            Dim d As New simpleDelegate(AddressOf MainScanner_GetLimit)
            Me.Invoke(d)
        ElseIf TlBarContainer.InvokeRequired Then
            Dim d As New simpleDelegate(AddressOf MainScanner_GetLimit)
            Me.TlBarContainer.Invoke(d)
        Else
            MainScanner_GetLimit()
        End If
    End Sub

    ''' <summary>
    ''' At the top value, Forward and Max are disabled, Backward and Min enabled, and the run button
    ''' is reset to its start state; otherwise the opposite pair is disabled.
    ''' </summary>
    Private Sub MainScanner_GetLimit()
        If MainScanner.ScannerProperties.IsAtTopValue Then
            TlBarBtnParamRun.ImageIndex = 1
            TlBarBtnParamRun.ToolTipText = "Run parametrics analisys"
            EnableButtons(False, False)
            EnableButtons(True, True)
        Else
            EnableButtons(True, False)
            EnableButtons(False, True)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Left selects the Backward/Min pair; a False Left selects Forward/Max. Enable sets that
    ''' pair's Enabled state.
    ''' </summary>
    Private Sub EnableButtons(ByVal Left As Boolean, ByVal Enable As Boolean)
        If Left Then
            TlBarBtnBackward.Enabled = Enable
            TlBarBtnMin.Enabled = Enable
        Else
            TlBarBtnForward.Enabled = Enable
            TlBarBtnMax.Enabled = Enable
        End If
    End Sub

End Class
