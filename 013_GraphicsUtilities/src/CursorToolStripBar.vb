' Places a pair of cursors on the selected function graph of a 2D visor, or instead draws the
' tangent line at the first cursor, driven by a tool strip band of four buttons. Selecting a graph
' through SelectedGoV binds it to MathDeleg and enables the band. Add then creates cursors stored
' in hTbl against the graph they follow. Mouse presses, moves and releases on the render control,
' and arrow or A/D keys, all pass through OnMouseSome, which snaps a cursor onto the curve by
' evaluating Calc at the visor's data x. Each cursor keeps a data-space position so resizes and
' scale changes can recompute its pixel location, and the Visor setter moves all input, paint and
' scale handlers to a new visor.
Option Explicit On
Option Strict On

Imports System.Drawing.Drawing2D
Imports System.Collections.Generic

Public Class CursorToolStripBar
    Inherits ToolStripUtilitiesBase

#Region " Fields "
    ''' <summary>
    ''' Bound to the visor's coordinate mapping; DoDerivade uses it on linear axes to turn a point
    ''' and a slope into tangent end points.
    ''' </summary>
    Protected GMCls As GraphicsObjects.GraphicMathCls
    ''' <summary>
    ''' Evaluates the selected graph; SelectedGoV points it at intCalc, and Calc, DerivadeCalc and
    ''' the logarithmic tangent branches all call through it.
    ''' </summary>
    Protected MathDeleg As MathUtilities.BVMathDelegate

    ''' <summary>
    ''' The selected graph; while it is Nothing, OnMouseSome does nothing and BtnChange only shows a
    ''' message.
    ''' </summary>
    Protected intCalc As CYSANEX.Math.ICalcSC
    Protected intPen2 As Pen
    ''' <summary>
    ''' Maps every cursor to the graph it follows; its keys are what Redraw paints and what Cursors
    ''' exposes, and Remove scans it by graph.
    ''' </summary>
    Protected hTbl As New Dictionary(Of CursorBase, CYSANEX.Math.ICalcSC)

    ''' <summary>
    ''' The current left and right cursors: the left one answers cursor 1 moves (left button,
    ''' unshifted keys), the right one cursor 2. A cursor replaced here stays in hTbl.
    ''' </summary>
    Protected CurL As Cursor
    Protected CurR As Cursor

    ''' <summary>
    ''' Data-space positions of cursors 1 and 2, kept so OnRenderControl_Resize can map them back to
    ''' pixels after the view changes.
    ''' </summary>
    Protected intCursor1Position As PointF
    Protected intCursor2Position As PointF

    ''' <summary>
    ''' Cache behind CursorProperties.
    ''' </summary>
    Protected intCurProp As CursorsProperties
    ''' <summary>
    ''' Last accepted pixel location per cursor; keyboard steps start from here, and it stays at
    ''' (0,0) until a move is accepted.
    ''' </summary>
    Protected PreviousMouse1Location As Point
    Protected PreviousMouse2Location As Point


    ''' <summary>
    ''' Pixels moved per key press: 5 by default, 1 while the small-step button is checked, or any
    ''' positive value set through Step.
    ''' </summary>
    Protected intStep As Integer

    ''' <summary>
    ''' Scratch values shared by OnRenderControl_Resize, OnMouseSome and DoDerivade; each writes
    ''' them before reading.
    ''' </summary>
    Dim x As Single
    Dim y As Single

    ''' <summary>
    ''' Slope of the latest tangent, measured in the plotted scale of each axis.
    ''' </summary>
    Dim pend As Single
    ''' <summary>
    ''' PA1 and PA2 are the pixel end points of the tangent that Redraw draws; only DoDerivade sets
    ''' them.
    ''' </summary>
    Dim PA1, PA2, PA3, PA4 As PointF
    Dim PB1, PB2, PB3, PB4 As PointF
#End Region

#Region "  Band Strip "

    Protected TlBarBtnAddCursors As ToolStripButton
    Protected TlBarBtnSmallStep As ToolStripButton
    Protected TlBarBtnShowDerivade As ToolStripButton
    Protected TlBarBtnEnableCursor As ToolStripButton

#End Region


#Region " Cursor Events "
    ''' <summary>
    ''' Raised when cursors or the tangent view are switched on or a cursor pair is added;
    ''' CursorProperties stays Nothing until both cursors exist.
    ''' </summary>
    Event PropertiesAvailable(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' Raised after each cursor move and each tangent recompute.
    ''' </summary>
    Event CursorsChange(ByVal sender As Object, ByVal e As EventArgs)
    Event CursorAdded(ByVal sender As Object, ByVal e As EventArgs)
    Event CursorRemoved(ByVal sender As Object, ByVal e As EventArgs)
#End Region

#Region "Constructor"
    Sub New(ByVal Visor2D As GraphicsObjects.IVisorBase, ByVal TlBar As ToolStripContainer)
        MyBase.New(Visor2D, TlBar)

        ' The order of the icons fixes the image indices the buttons use: 0 enable, 1 tangent, 2
        ' step, 3 add. Each icon is read from a manifest resource named relative to this type's
        ' namespace.
        ImgLst = New ImageList
        ImgLst.ImageSize = New Size(32, 32)
        ImgLst.ColorDepth = ColorDepth.Depth16Bit
        With ImgLst.Images
            .Add(New Icon(Me.GetType(), "Cursors.ico"))
            .Add(New Icon(Me.GetType(), "RectTang.ico"))
            .Add(New Icon(Me.GetType(), "ChangeStep.ico"))
            .Add(New Icon(Me.GetType(), "AddCursor.ico"))
            .Add(New Icon(Me.GetType(), "RemoveCursor.ico"))
        End With
        GMCls = New GraphicsObjects.GraphicMathCls(CType(Visor2D, GraphicsObjects.IVisorCoordinates))
        GMCls.Pen.Width = 2
        MathDeleg = New MathUtilities.BVMathDelegate
        ' Must follow the image list setup, since the band takes this list and each button picks
        ' its image by index.
        Me.InitializeBand()

        intPen = New Pen(Color.DarkGreen)
        intPen.DashStyle = DashStyle.Dash
        intPen.Width = 2
        intPen2 = New Pen(Color.Blue)
        intPen2.DashStyle = DashStyle.Dash
        intPen2.Width = 2
        ' Matches the unchecked state of the small-step button.
        intStep = 5
        ' These handlers are the ones the Visor setter detaches and reattaches when the visor
        ' changes.
        AddHandler MyBase.intRenderCtl.Resize, AddressOf OnRenderControl_Resize

        AddHandler MyBase.intRenderCtl.KeyDown, AddressOf OnRenderControl_KeyDown
    End Sub


    Private Sub InitializeBand()
        Me.Band = New ToolStrip
        Me.Band.ImageList = Me.ImgLst

        ' Every button sends its Click to BtnChange, which tells them apart by sender.
        Me.TlBarBtnEnableCursor = CType(Band.Items.Add("", Nothing, AddressOf Me.BtnChange), ToolStripButton)
        Me.TlBarBtnEnableCursor.ImageIndex = 0
        Me.TlBarBtnEnableCursor.CheckOnClick = True
        Me.TlBarBtnEnableCursor.Name = "BtnEnableCursors"
        Me.TlBarBtnEnableCursor.ToolTipText = "Enable/Disable Cursors"

        Me.Band.Items.Add(New ToolStripSeparator)

        Me.TlBarBtnAddCursors = CType(Band.Items.Add("", Nothing, AddressOf Me.BtnChange), ToolStripButton)
        Me.TlBarBtnAddCursors.ImageIndex = 3
        Me.TlBarBtnAddCursors.Enabled = False
        Me.TlBarBtnAddCursors.Name = "BtnAddCursors"
        Me.TlBarBtnAddCursors.ToolTipText = "Add new Cursors"

        Me.TlBarBtnShowDerivade = CType(Band.Items.Add("", Nothing, AddressOf Me.BtnChange), ToolStripButton)
        Me.TlBarBtnShowDerivade.ImageIndex = 1
        Me.TlBarBtnShowDerivade.Enabled = False
        Me.TlBarBtnShowDerivade.CheckOnClick = True
        Me.TlBarBtnShowDerivade.Name = "BtnShowDerivade"
        Me.TlBarBtnShowDerivade.ToolTipText = "Show Derivade Cursor"


        Me.TlBarBtnSmallStep = CType(Band.Items.Add("", Nothing, AddressOf Me.BtnChange), ToolStripButton)
        Me.TlBarBtnSmallStep.ImageIndex = 2
        Me.TlBarBtnSmallStep.Enabled = True
        Me.TlBarBtnSmallStep.CheckOnClick = True
        Me.TlBarBtnSmallStep.Name = "BtnSmallStep"
        Me.TlBarBtnSmallStep.ToolTipText = "Select Cursor Step"

        Me.TlBar.TopToolStripPanel.Controls.Add(Band)
    End Sub


#End Region

#Region "Properties"

    <System.ComponentModel.Browsable(False)> _
    Public Overrides Property Visor() As GraphicsObjects.IVisorBase
        Get
            Return intVisor2D
        End Get
        Set(ByVal value As GraphicsObjects.IVisorBase)
            ' Reassigning the same visor or Nothing is ignored, which also keeps handlers from
            ' being attached twice.
            If value Is intVisor2D Then Return
            If value Is Nothing Then Return

            If Not intVisor2D Is Nothing Then
                RemoveHandler intRenderCtl.MouseDown, AddressOf Me.OnRenderControl_MouseDown
                RemoveHandler intRenderCtl.MouseUp, AddressOf Me.OnRenderControl_MouseUp
                RemoveHandler intRenderCtl.MouseMove, AddressOf Me.OnRenderControl_MouseMove
                RemoveHandler intRenderCtl.Paint, AddressOf Me.Redraw

                RemoveHandler intRenderCtl.Resize, AddressOf OnRenderControl_Resize
                RemoveHandler intRenderCtl.KeyDown, AddressOf OnRenderControl_KeyDown
                RemoveHandler intVisor2D.ScaleChange, AddressOf OnVisorChange
            End If
            ' The cast requires a Visor2DGoV; any other IVisorBase makes it throw. GMCls is
            ' repointed so tangent math uses the new visor.
            intVisor2D = CType(value, GraphicsObjects.Visor2DGoV)
            intRenderCtl = intVisor2D.RenderControl
            GMCls.SelectedObject = intVisor2D
            AddHandler intRenderCtl.MouseDown, AddressOf Me.OnRenderControl_MouseDown
            AddHandler intRenderCtl.MouseUp, AddressOf Me.OnRenderControl_MouseUp
            AddHandler intRenderCtl.MouseMove, AddressOf Me.OnRenderControl_MouseMove
            AddHandler intRenderCtl.Paint, AddressOf Me.Redraw

            AddHandler intRenderCtl.Resize, AddressOf OnRenderControl_Resize
            AddHandler intRenderCtl.KeyDown, AddressOf OnRenderControl_KeyDown
            AddHandler intVisor2D.ScaleChange, AddressOf OnVisorChange
        End Set
    End Property

    ''' <summary>
    ''' A live view of the dictionary keys that changes as cursors are added and removed.
    ''' </summary>
    Public ReadOnly Property Cursors() As ICollection(Of CursorBase)
        Get
            Return hTbl.Keys
        End Get
    End Property

    Public Property [Step]() As Integer
        Get
            Return intStep
        End Get
        Set(ByVal Value As Integer)
            ' Zero or negative values are rejected with an error message, and the old step is
            ' kept.
            If Value > 0 Then
                intStep = Value
            Else
                garviTor.MessageManager.Send(Me, New garviTor.MessageEventArgs("Step must be greater than Zero", garviTor.MessageEventArgs.EMessageType.Error))
            End If
        End Set
    End Property

    Public Property SelectedLeftCursor() As CursorBase
        Get
            Return CurL
        End Get
        Set(ByVal Value As CursorBase)
            ' Nothing is ignored; the value must be a Cursor or the cast throws.
            If Value Is Nothing Then Return
            CurL = CType(Value, Cursor)
        End Set
    End Property

    Public Property SelectedRightCursor() As CursorBase
        Get
            Return CurR
        End Get
        Set(ByVal Value As CursorBase)
            If Value Is Nothing Then Return
            CurR = CType(Value, Cursor)
        End Set
    End Property

    Public ReadOnly Property CursorProperties() As CursorsPropertiesBase
        Get
            ' Returns Nothing until both cursors exist; after that the same object is returned,
            ' even when CurL or CurR change, until the add-cursor button builds a new one.
            If intCurProp Is Nothing Then
                If CurL Is Nothing OrElse CurR Is Nothing Then
                    Return Nothing
                Else
                    intCurProp = New CursorsProperties(CurL, CurR)
                End If
            End If
            Return intCurProp
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public Property IsDerivadeCursorVisible() As Boolean
        Get
            Return Me.TlBarBtnShowDerivade.Checked
        End Get
        Set(ByVal Value As Boolean)
            ' Setting Checked from code raises no Click, so BtnChange is bypassed and the event is
            ' raised here instead.
            Me.TlBarBtnShowDerivade.Checked = Value
            If Value Then RaiseEvent PropertiesAvailable(Me, New EventArgs)

        End Set
    End Property


    <System.ComponentModel.Browsable(False)> _
    Public Property CursorsVisibles() As Boolean
        Get
            Return Me.TlBarBtnEnableCursor.Checked
        End Get
        Set(ByVal Value As Boolean)
            Me.TlBarBtnEnableCursor.Checked = Value
            If Value Then RaiseEvent PropertiesAvailable(Me, New EventArgs)
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public Property SelectedGoV() As GraphicsObjects.GraphOfVisorSimple
        Get
            Return CType(intCalc, GraphicsObjects.GraphOfVisorSimple)
        End Get
        Set(ByVal Value As GraphicsObjects.GraphOfVisorSimple)
            ' Pointing MathDeleg at the graph is what makes Calc evaluate it. Clearing the
            ' selection disables and unchecks the cursor and tangent buttons; the step button
            ' stays enabled.
            intCalc = Value
            MathDeleg.SelectedObject = intCalc

            If Value Is Nothing Then
                Me.TlBarBtnEnableCursor.Enabled = False
                Me.TlBarBtnEnableCursor.Checked = False
                Me.TlBarBtnShowDerivade.Checked = False
                Me.TlBarBtnShowDerivade.Enabled = False
                Me.TlBarBtnAddCursors.Enabled = False

            Else
                TlBarBtnAddCursors.Enabled = True
                Me.TlBarBtnEnableCursor.Enabled = True
                Me.TlBarBtnShowDerivade.Enabled = True
            End If
        End Set
    End Property

#End Region

#Region "methods Add Remove Contains"
    Public Function Contains(ByVal CalcObj As CYSANEX.Math.ICalcSC) As Boolean
        ' Searches the values, so it tells whether any cursor follows CalcObj.
        Return hTbl.ContainsValue(CalcObj)
    End Function

    Public Sub Add(ByVal GoV As GraphicsObjects.GraphOfVisorSimple)
        ' Answering No aborts; Yes adds cursors beside the existing ones.
        If hTbl.ContainsValue(CType(GoV, CYSANEX.Math.ICalcSC)) Then
            If MsgBox("selected Graph already have a cursor" & vbNewLine & _
                               "Are you sure to add a new cursor for the selected Graph", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.No Then Return
        End If

        ' On the first call both are Nothing, so CurL becomes "LeftCursor1" and CurR
        ' "RightCursor2", each number taken from the table count after its insert. When both
        ' exist, only the Else branch runs: a new CurL ("LeftCursor3" after a first pair) takes
        ' the left role, and the old one stays in hTbl and is still drawn.
        If CurL Is Nothing Then
            CurL = New Cursor(GoV)
            hTbl.Add(CurL, GoV)
            CurL.ActionButton = Cursor.EMouseSelectButton.Right
            CurL.BackColor = GoV.Color
            CurL.Name = "LeftCursor" & CStr(hTbl.Count)
            RaiseEvent CursorAdded(Me, New EventArgs)
        End If
        If CurR Is Nothing Then
            CurR = New Cursor(GoV)
            hTbl.Add(CurR, GoV)
            CurR.ActionButton = Cursor.EMouseSelectButton.Left
            CurR.BackColor = GoV.Color

            CurR.Name = "RightCursor" & CStr(hTbl.Count)
            RaiseEvent CursorAdded(Me, New EventArgs)

        Else
            CurL = New Cursor(GoV)
            hTbl.Add(CurL, GoV)
            CurL.ActionButton = Cursor.EMouseSelectButton.Left
            CurL.BackColor = GoV.Color
            CurL.Name = "LeftCursor" & CStr(hTbl.Count)
            RaiseEvent CursorAdded(Me, New EventArgs)

        End If
        ' Going through the property also enables the add, enable and tangent buttons.
        SelectedGoV = GoV

    End Sub

    Public Sub Remove(ByVal GoV As GraphicsObjects.GraphOfVisorSimple)
        ' Iterates a copy of the keys, because removing from a Dictionary while enumerating its
        ' Keys throws. Clearing CurL or CurR lets the next Add create that side again.
        For Each cur As CursorBase In New List(Of CursorBase)(hTbl.Keys)
            If TypeOf cur Is Cursor Then
                If CType(cur, Cursor).GraphOfVisor Is GoV Then
                    hTbl.Remove(cur)
                    If cur Is CurL Then CurL = Nothing
                    If cur Is CurR Then CurR = Nothing
                End If
            Else
                ' A key that is not a Cursor triggers a debugger break and is left in the table.
                System.Diagnostics.Debugger.Break()
            End If
        Next
    End Sub

#End Region

#Region "RenderControl events"
    Protected Sub OnRenderControl_Resize(ByVal sender As Object, ByVal e As EventArgs)
        ' Recomputes pixel locations from the stored data positions, and the tangent while it
        ' shows, after a resize or a change of the visor's scale. A cursor that maps beyond one
        ' control size outside the control is held there, off the view.
        Dim w As Single = intRenderCtl.Width, h As Single = intRenderCtl.Height
        ' Example: in a control 400 pixels high, a y that maps to -900 is held at -400, and one
        ' that maps to 1000 is held at 800.
        y = System.Math.Max(-h, System.Math.Min(2 * h, intVisor2D.YCoordinate(intCursor2Position.Y)))
        x = System.Math.Max(-w, System.Math.Min(2 * w, intVisor2D.XCoordinate(intCursor2Position.X)))
        SetCursor2PointsPosition(x, y, intCursor2Position.X, intCursor2Position.Y)
        y = System.Math.Max(-h, System.Math.Min(2 * h, intVisor2D.YCoordinate(intCursor1Position.Y)))
        x = System.Math.Max(-w, System.Math.Min(2 * w, intVisor2D.XCoordinate(intCursor1Position.X)))
        SetCursor1PointsPosition(x, y, intCursor1Position.X, intCursor1Position.Y)
        ' The tangent also needs a selected graph, since DoDerivade evaluates it.
        If TlBarBtnShowDerivade.Checked AndAlso intCalc IsNot Nothing Then DoDerivade()
    End Sub

    Protected Overrides Sub OnVisorChange()
        ' A scale change moves every data point on screen, so the resize recomputation is reused.
        OnRenderControl_Resize(Me, EventArgs.Empty)
    End Sub


    Protected Overrides Sub OnRenderControl_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' All three mouse events share OnMouseSome: a move with a button held drags a cursor, a
        ' move with no button does nothing, and MouseUp reports the released button, so the
        ' release point is applied too.
        OnMouseSome(e.Location, e.Button)
    End Sub

    Protected Overrides Sub OnRenderControl_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        OnMouseSome(e.Location, e.Button)
    End Sub

    Protected Overrides Sub OnRenderControl_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        OnMouseSome(e.Location, e.Button)
    End Sub
    Protected Overridable Sub OnRenderControl_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Dim p As Point
        ' Left/A and Right/D step intStep pixels from the last accepted location; Shift moves
        ' cursor 2 with a right-button event instead of cursor 1 with a left one. Example: intStep
        ' 5 and PreviousMouse1Location (120, 80) give (125, 80) on Right. Any other key returns
        ' without effect.
        If e.KeyCode = Keys.Left OrElse e.KeyCode = Keys.A Then

            If Not e.Shift Then
                p.X = PreviousMouse1Location.X - intStep
                p.Y = PreviousMouse1Location.Y
            Else
                p.X = PreviousMouse2Location.X - intStep
                p.Y = PreviousMouse2Location.Y

            End If
        ElseIf e.KeyCode = Keys.Right OrElse e.KeyCode = Keys.D Then

            If Not e.Shift Then
                p.X = PreviousMouse1Location.X + intStep
                p.Y = PreviousMouse1Location.Y

            Else
                p.X = PreviousMouse2Location.X + intStep
                p.Y = PreviousMouse2Location.Y
            End If


        Else : Return

        End If
        ' OnMouseSome drops a point outside the data rectangle before storing it, so keys cannot
        ' walk a cursor past the edge.
        If e.Shift Then
            OnMouseSome(p, Windows.Forms.MouseButtons.Right)
        Else
            OnMouseSome(p, Windows.Forms.MouseButtons.Left)
        End If


    End Sub

    Public Overrides Sub Redraw(ByVal sender As Object, ByVal p As System.Windows.Forms.PaintEventArgs)
        ' With cursors off nothing is painted. In tangent mode only the segment PA1–PA2 is drawn
        ' with the dark green dashed pen, and the cursors are not.
        If TlBarBtnEnableCursor.Checked Then
            If TlBarBtnShowDerivade.Checked Then
                p.Graphics.DrawLine(intPen, PA1, PA2)
            Else
                ' Every cursor in the table paints itself, including ones no longer held in CurL
                ' or CurR.
                For Each cur As CursorBase In hTbl.Keys
                    cur.Redraw(Me, p)
                Next
            End If

        End If
    End Sub

#End Region


    ''' <summary>
    ''' With CheckOnClick, Checked has already toggled when Click arrives, so each branch reads the
    ''' new state. With no graph selected, the clicked button is unchecked again and a message
    ''' explains why; this guard covers the step button too.
    ''' </summary>
    Protected Sub BtnChange(ByVal sender As Object, ByVal e As EventArgs)
        If intCalc Is Nothing Then
            CType(sender, ToolStripButton).Checked = False
            OnSendMessage(Me, New garviTor.MessageEventArgs("You must select some object before show cursors", garviTor.MessageEventArgs.EMessageType.Information))

            Return
        End If

        If sender Is Me.TlBarBtnShowDerivade Then
            If Me.TlBarBtnShowDerivade.Checked Then
                RaiseEvent PropertiesAvailable(Me, New EventArgs)
            End If
        ElseIf sender Is TlBarBtnAddCursors Then
            ' Adds cursors for the selected graph, turns cursor display on and rebuilds the
            ' properties for the current pair before announcing them.
            Add(CType(intCalc, GraphicsObjects.GraphOfVisorSimple))
            Me.TlBarBtnEnableCursor.Checked = True
            intCurProp = New CursorsProperties(CurL, CurR)
            RaiseEvent PropertiesAvailable(Me, New EventArgs)

        ElseIf sender Is TlBarBtnSmallStep Then
            If TlBarBtnSmallStep.Checked Then
                intStep = 1
            Else
                intStep = 5
            End If

        ElseIf sender Is TlBarBtnEnableCursor Then
            ' Visibility is pushed to each cursor, while Redraw also checks the button itself.
            For Each cur As CursorBase In hTbl.Keys
                cur.Visible = Me.TlBarBtnEnableCursor.Checked
            Next
            If Me.TlBarBtnEnableCursor.Checked Then
                RaiseEvent PropertiesAvailable(Me, New EventArgs)
            End If

        End If
        ' Repaints so the change shows at once.
        Me.intRenderCtl.Refresh()
    End Sub

    ''' <summary>
    ''' Computes the tangent at cursor 1, whose data x the visor supplies. The slope comes from
    ''' samples taken on either side of that x. Each logarithmic branch measures the slope in the
    ''' transformed scale, where the tangent is drawn straight, and places the second end point
    ''' where the line reaches a transformed y of zero.
    ''' </summary>
    Protected Sub DoDerivade()
        x = intVisor2D.Cursor1Position.X
        If intVisor2D.YIsLogaritmic And intVisor2D.XIsLogaritmic Then
            Dim xu, yu, x1u, x2u, Y2, YY1, YY2, Yc, XX1, XX2 As Double
            xu = intVisor2D.UCalcXS(x)
            y = Calc(x)
            yu = intVisor2D.UCalcYS(y)
            ' Samples at ±0.01% of the transformed x: for xu = 2 they are 1.9998 and 2.0002,
            ' 0.0004 apart. If xu is 0, both samples coincide and the division yields NaN or
            ' infinity rather than an error.
            x1u = xu * 0.9999
            x2u = xu * 1.0001
            ' Y2 and YY1 hold x values mapped back to data space; YY2 and Yc are the graph values
            ' there, taken through MathDeleg directly rather than through Calc.
            Y2 = intVisor2D.UInvCalcXS(x1u)
            YY1 = intVisor2D.UInvCalcXS(x2u)
            YY2 = MathDeleg.Calc(CSng(Y2))
            Yc = MathDeleg.Calc(CSng(YY1))
            XX1 = intVisor2D.UCalcYS(Yc)
            XX2 = intVisor2D.UCalcYS(YY2)
            pend = CSng((XX1 - XX2) / (x2u - x1u))
            ' A flat tangent falls back to a horizontal segment that ends at the cursor point.
            If pend <> 0 Then

                PA1 = intVisor2D.Coordinate(x, y)

                ' The crossing with a transformed y of zero is xu − yu/pend, mapped back to a data
                ' x.
                Y2 = intVisor2D.UInvCalcXS(xu - yu / pend)

                PA2 = intVisor2D.Coordinate(CSng(Y2), 1)
            Else
                PA1 = intVisor2D.Coordinate(1, y)
                PA2 = intVisor2D.Coordinate(x, y)
            End If

        ElseIf intVisor2D.YIsLogaritmic Then
            Dim X1, X2, Y1 As Single
            Dim XX1, XX2, YY1, YY2 As Single

            y = Calc(x)

            Y1 = CSng(intVisor2D.UCalcYS(y))
            ' This branch samples ±0.01% of the data x itself, since the x axis is linear.
            X1 = CSng(x * 0.9999)
            X2 = CSng(x * 1.0001)

            XX2 = MathDeleg.Calc(X1)
            XX1 = MathDeleg.Calc(X2)

            YY2 = CSng(intVisor2D.UCalcYS(XX2))
            YY1 = CSng(intVisor2D.UCalcYS(XX1))

            ' Slope of the transformed y against the data x.
            pend = (YY1 - YY2) / (X2 - X1)
            If pend <> 0 Then

                PA1 = intVisor2D.Coordinate(x, y)

                X1 = CSng(intVisor2D.UInvCalcXS(x - Y1 / pend))

                PA2 = intVisor2D.Coordinate(X1, 1)
            Else
                PA1 = intVisor2D.Coordinate(1, y)
                PA2 = intVisor2D.Coordinate(x, y)
            End If

        ElseIf intVisor2D.XIsLogaritmic Then
            Dim X1, X2, Y1, Y2 As Single
            Dim XX1, YY1, YY2 As Single

            y = MathDeleg.Calc(x)
            X1 = CSng(intVisor2D.UCalcXS(x))
            X2 = CSng(X1 * 0.9999)
            XX1 = CSng(X1 * 1.0001)

            YY1 = CSng(intVisor2D.UInvCalcXS(X2))
            YY2 = CSng(intVisor2D.UInvCalcXS(XX1))

            Y1 = MathDeleg.Calc(YY1)
            Y2 = MathDeleg.Calc(YY2)

            ' Slope of the data y against the transformed x; the crossing with y = 0 is X1 −
            ' y/pend, mapped back through UInvCalcXS.
            pend = (Y2 - Y1) / (XX1 - X2)
            If pend <> 0 Then

                PA1 = intVisor2D.Coordinate(x, y)

                YY1 = CSng(intVisor2D.UInvCalcXS(X1 - y / pend))

                PA2 = intVisor2D.Coordinate(YY1, 0)
            Else
                PA1 = intVisor2D.Coordinate(0, y)
                PA2 = intVisor2D.Coordinate(x, y)
            End If
        Else
            y = Calc(x)

            ' On linear axes the slope comes from DerivadeCalc, and GMCls turns the point and
            ' slope into end points.
            pend = DerivadeCalc(x, 0.0001F)
            GMCls.GetTangentCoordinates(x, y, pend, PA1, PA2)

        End If


        ' Each end point far outside the view is pulled back toward the data rectangle along the
        ' line, using the other end to keep the direction.
        Check(PA1, PA2)
        Check(PA2, PA1)

        intVisor2D.Refresh()
        RaiseEvent CursorsChange(Me, New EventArgs)

    End Sub



    ''' <summary>
    ''' The shared input path needs a selected graph and a point inside the visor's data rectangle.
    ''' Tangent mode recomputes from the visor's current cursor 1 position and does not store Loc;
    ''' cursor mode moves cursor 1 on the left button and cursor 2 on the right.
    ''' </summary>
    Protected Sub OnMouseSome(ByVal Loc As Point, ByVal Button As MouseButtons)
        If intCalc Is Nothing Then Return
        Dim r As Rectangle = intVisor2D.DataRectangle
        If Not r.Contains(Loc) Then Exit Sub

        If TlBarBtnShowDerivade.Checked Then
            If Button = Windows.Forms.MouseButtons.Left Or Button = Windows.Forms.MouseButtons.Right Then
                DoDerivade()
            End If

        ElseIf TlBarBtnEnableCursor.Checked Then
            If Button = Windows.Forms.MouseButtons.Left Then
                ' The visor converts the pixel location, and Cursor1Position.X then gives the data
                ' x. The cursor is snapped onto the curve, with its pixel x taken from the mouse
                ' and its pixel y from the graph value.
                intVisor2D.Cursor1Location = Loc

                intCursor1Position.Y = Calc(intVisor2D.Cursor1Position.X)
                y = intVisor2D.YCoordinate(intCursor1Position.Y)
                intCursor1Position.X = intVisor2D.Cursor1Position.X
                SetCursor1PointsPosition(Loc.X, y, intCursor1Position.X, intCursor1Position.Y)
                ' Stored only after the checks above pass, so keyboard steps continue from the
                ' last accepted point.
                PreviousMouse1Location = Loc
            ElseIf Button = Windows.Forms.MouseButtons.Right Then
                intVisor2D.Cursor2Location = Loc
                intCursor2Position.Y = Calc(intVisor2D.Cursor2Position.X)
                intCursor2Position.X = intVisor2D.Cursor2Position.X
                y = intVisor2D.YCoordinate(intCursor2Position.Y)
                SetCursor2PointsPosition(Loc.X, y, intCursor2Position.X, intCursor2Position.Y)
                PreviousMouse2Location = Loc
            Else
                ' Any other button, including none during a plain move, leaves everything
                ' untouched and raises no event.
                Return
            End If
            intVisor2D.Refresh()
            RaiseEvent CursorsChange(Me, New EventArgs)

        End If

    End Sub

    ''' <summary>
    ''' Stores the rounded pixel location and the data position on the left cursor, and does nothing
    ''' without one. CInt rounds halves to even, so 12.5 becomes 12 and 13.5 becomes 14.
    ''' </summary>
    Protected Sub SetCursor1PointsPosition(ByVal x As Single, ByVal y As Single, ByVal xValue As Single, ByVal yValue As Single)
        If CurL Is Nothing Then Exit Sub
        CurL.Location = New Drawing.Point(CInt(x), CInt(y))
        CurL.Position = New PointF(xValue, yValue)


    End Sub

    ''' <summary>
    ''' Same for the right cursor, which cursor 2 moves drive.
    ''' </summary>
    Protected Sub SetCursor2PointsPosition(ByVal x As Single, ByVal y As Single, ByVal xValue As Single, ByVal yValue As Single)
        If CurR Is Nothing Then Exit Sub
        CurR.Location = New Drawing.Point(CInt(x), CInt(y))
        CurR.Position = New PointF(xValue, yValue)

    End Sub

    ''' <summary>
    ''' Slope between two pixel points; an equal X gives an infinite or NaN result rather than an
    ''' exception, since the division is floating point.
    ''' </summary>
    Private Function Pendient(ByVal P1 As PointF, ByVal P2 As PointF) As Single
        Return CSng((P1.Y - P2.Y) / (P1.X - P2.X))
    End Function

    ''' <summary>
    ''' Moves P, passed by reference, to an edge of the data rectangle along the line to SecondP
    ''' when P lies beyond twice the right or bottom edge or beyond their negatives. Only the first
    ''' matching case applies. Returns True when P moved; DoDerivade ignores the result. Example:
    ''' Right 500, P (1200, 300) and SecondP (200, 100) give slope 0.2, so P becomes (500, 300 − 0.2
    ''' × 700) = (500, 160).
    ''' </summary>
    Protected Function Check(ByRef P As PointF, ByVal SecondP As PointF) As Boolean
        If P.X > 2 * intVisor2D.DataRectangle.Right Then
            Dim Pp As PointF = P
            P.X = intVisor2D.DataRectangle.Right
            P.Y = CSng(Pp.Y - Pendient(Pp, SecondP) * (Pp.X - P.X))
            Return True
        ElseIf P.X < (0 - intVisor2D.DataRectangle.Right) Then
            Dim Pp As PointF = P
            P.X = intVisor2D.DataRectangle.Left
            P.Y = CSng(Pp.Y - Pendient(Pp, SecondP) * (Pp.X - P.X))
            Return True
        ElseIf P.Y > 2 * intVisor2D.DataRectangle.Bottom Then
            Dim Pp As PointF = P
            P.Y = intVisor2D.DataRectangle.Bottom
            ' A horizontal line gives no slope to divide by, so P takes SecondP's X.
            If Pp.Y - SecondP.Y = 0 Then
                P.X = SecondP.X
            Else
                P.X = CSng(Pp.X - (Pp.Y - P.Y) / Pendient(Pp, SecondP))
            End If

            Return True
        ElseIf P.Y < (0 - intVisor2D.DataRectangle.Bottom) Then
            Dim Pp As PointF = P
            P.Y = intVisor2D.DataRectangle.Top
            If Pp.Y - SecondP.Y = 0 Then
                P.X = SecondP.X
            Else
                P.X = CSng(Pp.X - (Pp.Y - P.Y) / Pendient(Pp, SecondP))
            End If
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' For complex graphs the argument is (x, 0), unless the object implements IVariableIsReal with
    ''' VariableIsReal equal to VariableMain.Real, which makes it (0, x). Show then picks the real
    ''' part, modulus or imaginary part, and any other setting gives the angle. Other graphs
    ''' evaluate MathDeleg.Calc(x) directly.
    ''' </summary>
    Protected Function Calc(ByVal x As Single) As Single
        If TypeOf (intCalc) Is GraphicsObjects.IComplex Then

            Dim Cmpl As CYSANEX.Math.ComplexUndefinied
            If Not TypeOf intCalc Is MidRange.IVariableIsReal OrElse CType(intCalc, MidRange.IVariableIsReal).VariableIsReal <> CYSANEX.Math.VariableMain.Real Then
                Cmpl = MathDeleg.Calc(New CYSANEX.Math.ComplexUndefinied(x, 0))
            Else
                Cmpl = MathDeleg.Calc(New CYSANEX.Math.ComplexUndefinied(0, x))
            End If

            Select Case CType(intCalc, GraphicsObjects.IComplex).Show

                Case GraphicsObjects.EGraphShowOne.Real
                    Return CSng(Cmpl.Real)

                Case GraphicsObjects.EGraphShowOne.[Module]
                    Return CSng(Cmpl.[Module])

                Case GraphicsObjects.EGraphShowOne.Imaginary
                    Return CSng(Cmpl.Imaginary)

                Case Else
                    Return CSng(Cmpl.Angle)

            End Select
        End If
        Return MathDeleg.Calc(x)

    End Function

    ''' <summary>
    ''' Slope of the selected graph at x with step dx, taken from MathDeleg; DoDerivade passes
    ''' 0.0001.
    ''' </summary>
    Protected Function DerivadeCalc(ByVal x As Single, ByVal dx As Single) As Single

        Return MathDeleg.DerivadeDelegate(x, dx)
    End Function

End Class
