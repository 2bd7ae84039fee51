Imports System.ComponentModel
Imports System.Reflection
Imports System.Windows.Forms.Design
Imports Xunit
Imports C = CYSANEX.controls

''' <summary>
''' Each test fires the controls' protected On* handlers through reflection instead of real mouse or
''' keyboard input.
''' </summary>
Public Class CYSANEXcontrolsTests

    ''' <summary>
    ''' The method is looked up on Control as a non-public instance member and invoked on ctl.
    ''' Because invoking a virtual method's MethodInfo dispatches virtually, a derived control's
    ''' override runs.
    ''' </summary>
    Private Shared Sub Raise(ByVal ctl As Control, ByVal name As String, ByVal e As EventArgs)
        GetType(Control).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(ctl, New Object() {e})
    End Sub

    <Fact>
    Public Sub PadEachArrowRaisesDirectionChange()
        Dim pad As New C.Pad()
        Dim got As New List(Of C.PadDirection)
        ' The handler records every direction in the order it arrives, so the final array also
        ' checks that each arrow reports only its own direction.
        AddHandler pad.DirectionChange, Sub(s, e) got.Add(e.Direction)
        For Each n In {"btnUp", "btnRight", "btnDown", "btnLeft"}
            Raise(pad.Controls(n), "OnClick", EventArgs.Empty)
        Next
        Assert.Equal({C.PadDirection.Up, C.PadDirection.Right, C.PadDirection.Down, C.PadDirection.Left}, got.ToArray())
    End Sub

    ''' <summary>
    ''' Sets up a 0..100 bar with a large step of 20, performs one step and returns the last Scroll
    ''' arguments, or Nothing if none was raised. The handler stays attached after return.
    ''' </summary>
    Private Shared Function LastScroll(ByVal bar As C.ScrollBar, ByVal value As Single, ByVal stepUp As Boolean) As ScrollEventArgs
        Dim got As ScrollEventArgs = Nothing
        ' Maximum is set before Value so every value used here (5 to 95) is inside 0..100 when it
        ' is assigned.
        bar.Maximum = 100
        bar.Value = value
        bar.LargeChange = 20
        AddHandler bar.Scroll, Sub(s, e) got = e
        If stepUp Then bar.Increment() Else bar.Decrement()
        Return got
    End Function

    <Fact>
    Public Sub ScrollBarsIncrementPastMaximumStopAtItWithLast()
        For Each bar As C.ScrollBar In {New C.HScrollBar(), New C.VScrollBar()}
            ' Worked: 95+20 = 115 is past 100, so the value is clipped to 100 and the event type
            ' is Last, with old 95 and new 100.
            Dim e = LastScroll(bar, 95, True)
            Assert.Equal(100.0F, bar.Value)
            Assert.Equal(ScrollEventType.Last, e.Type)
            Assert.Equal(95, e.OldValue)
            Assert.Equal(100, e.NewValue)
            ' LastScroll's handler is still attached; this second one also writes e, so later
            ' events overwrite it.
            AddHandler bar.Scroll, Sub(s, a) e = a
            ' Pressing the thumb at (5,5) and dragging 495 pixels past it overshoots the track in
            ' both directions. The value pins at Maximum with Last, and the -500 drag pins it at 0
            ' with First.
            Raise(bar.Controls("btnMiddle"), "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
            Raise(bar.Controls("btnMiddle"), "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 500, 500, 0))
            Assert.Equal(100.0F, bar.Value)
            Assert.Equal(ScrollEventType.Last, e.Type)
            Raise(bar.Controls("btnMiddle"), "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, -500, -500, 0))
            Assert.Equal(0.0F, bar.Value)
            Assert.Equal(ScrollEventType.First, e.Type)
        Next
    End Sub

    <Fact>
    Public Sub ScrollBarStepsInsideRangeFirstAtStartAndBadStepsRefused()
        Dim bar As New C.HScrollBar()
        ' Worked: 80+20 lands exactly on 100 without clipping, so the type stays LargeIncrement.
        ' Only a clipped step, such as 5-20 = -15 becoming 0 below, reports First or Last.
        Assert.Equal(ScrollEventType.LargeIncrement, LastScroll(bar, 80, True).Type)
        Assert.Equal(100.0F, bar.Value)
        bar = New C.HScrollBar()
        Assert.Equal(ScrollEventType.First, LastScroll(bar, 5, False).Type)
        Assert.Equal(0.0F, bar.Value)
        ' xUnit's Assert.Throws(Of Exception) passes only for exactly System.Exception, not for a
        ' subclass such as ArgumentException.
        Assert.Throws(Of Exception)(Sub() bar.LargeChange = 0)
        Assert.Throws(Of Exception)(Sub() bar.SmallChange = -1)
    End Sub

    ''' <summary>
    ''' Builds a toolbar with one band holding two 24x24 buttons, and returns them through ByRef so
    ''' tests can click and inspect them.
    ''' </summary>
    Private Shared Function ToolBarWithTwoButtons(ByRef b1 As C.BVToolBarButton, ByRef b2 As C.BVToolBarButton) As C.BVToolBar
        Dim bar As New C.BVToolBar()
        bar.ButtonSize = New Size(24, 24)
        Dim band As New C.BVToolBarBand("band")
        bar.Bands.Add(band)
        b1 = New C.BVToolBarButton("one")
        b2 = New C.BVToolBarButton("two")
        band.Buttons.Add(b1)
        band.Buttons.Add(b2)
        Return bar
    End Function

    Private Shared Function ClickAt(ByVal bar As C.BVToolBar, ByVal b As C.BVToolBarButton) As C.BVToolBarButton
        Dim got As C.BVToolBarButton = Nothing
        ' Each call attaches a new handler that writes to its own local got, so handlers left from
        ' earlier calls never change this call's result.
        AddHandler bar.ButtonClick, Sub(s, e) got = e.Button
        Dim p = b.Location
        ' The press lands 5 pixels inside the button's Location on the bar itself, so the bar must
        ' find the button by position.
        Raise(bar, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, p.X + 5, p.Y + 5, 0))
        Return got
    End Function

    <Fact>
    Public Sub ToolBarButtonClickCarriesTheButton()
        Dim b1 As C.BVToolBarButton = Nothing, b2 As C.BVToolBarButton = Nothing
        Dim bar = ToolBarWithTwoButtons(b1, b2)
        ' The second button is clicked first, so a result by position cannot pass by matching
        ' insertion order.
        Assert.Same(b2, ClickAt(bar, b2))
        Assert.Same(b1, ClickAt(bar, b1))
    End Sub

    ' Clear tells once, and the cleared buttons neither tell nor run by name.
    <Fact>
    Public Sub ToolBarClearedButtonsAreGone()
        Dim buttons As New C.BVToolBarButtonCollection(New C.BVToolBar())
        Dim b As New C.BVToolBarButton("one")
        Dim ran As Integer, changes As Integer
        ' The delegate is registered under the button's text "one", and Execute runs it by that
        ' name.
        buttons.Add(b, New garviTor.BasicDelegate(Sub() ran += 1))
        AddHandler buttons.Change, Sub(s, e) changes += 1
        buttons.Clear()
        ' Toggling Visible after Clear would raise another Change if the collection still listened
        ' to the button.
        b.Visible = Not b.Visible
        buttons.Execute("one")
        ' Expected: no buttons left, exactly one Change raised by Clear, and the delegate not run.
        Assert.Equal({0, 1, 0}, {buttons.Count, changes, ran})
    End Sub

    <Fact>
    Public Sub ToolBarDisabledButtonIsDeadAndToggleFlips()
        Dim b1 As C.BVToolBarButton = Nothing, b2 As C.BVToolBarButton = Nothing
        Dim bar = ToolBarWithTwoButtons(b1, b2)
        b1.Enabled = False
        ' A disabled button raises no ButtonClick, so ClickAt returns Nothing.
        Assert.Null(ClickAt(bar, b1))
        b2.Style = ToolBarButtonStyle.ToggleButton
        Assert.Same(b2, ClickAt(bar, b2))
        ' Pushed starts False on a new button and a toggle click flips it to True.
        Assert.True(b2.Pushed)
    End Sub

    <Fact>
    Public Sub PopUpFormIsBorderlessAndTopmost()
        Using f As New C.PopUpForm()
            Assert.Equal(FormBorderStyle.None, f.FormBorderStyle)
            Assert.True(f.TopMost)
        End Using
    End Sub

    ''' <summary>
    ''' The smallest editor: a TextBox shows the current value as text, and the edited value is
    ''' whatever text the box holds.
    ''' </summary>
    Private Class TextEditor : Inherits C.PropertyEditorBase
        Protected Overrides Function GetEditControl(ByVal PropertyName As String, ByVal CurrentValue As Object) As Control
            Return New TextBox With {.Text = CStr(CurrentValue)}
        End Function
        Protected Overrides Function GetEditedValue(ByVal EditControl As Control, ByVal PropertyName As String, ByVal OldValue As Object) As Object
            Return EditControl.Text
        End Function
    End Class

    ''' <summary>
    ''' One object plays both the descriptor context and the editor service. GetService returns
    ''' itself for any type unless HasService is False.
    ''' </summary>
    Private Class FakeHost : Implements ITypeDescriptorContext, IWindowsFormsEditorService
        Public Escape As Boolean
        Public HasService As Boolean = True
        Public Property Text As String = "old"
        Public ReadOnly Property Container As IContainer Implements ITypeDescriptorContext.Container
        Public ReadOnly Property Instance As Object Implements ITypeDescriptorContext.Instance
            Get
                Return Me
            End Get
        End Property
        Public ReadOnly Property PropertyDescriptor As PropertyDescriptor Implements ITypeDescriptorContext.PropertyDescriptor
            Get
                ' Describes the host's own Text property, so the editor edits a real property of
                ' the instance it is given.
                Return TypeDescriptor.GetProperties(Me)("Text")
            End Get
        End Property
        Public Sub OnComponentChanged() Implements ITypeDescriptorContext.OnComponentChanged
        End Sub
        Public Function OnComponentChanging() As Boolean Implements ITypeDescriptorContext.OnComponentChanging
            Return True
        End Function
        Public Function GetService(ByVal t As Type) As Object Implements IServiceProvider.GetService
            If HasService Then Return Me
            Return Nothing
        End Function
        Public Sub CloseDropDown() Implements IWindowsFormsEditorService.CloseDropDown
        End Sub
        ''' <summary>
        ''' Stands in for the user: types "5" into the edit control and, when Escape is set, sends
        ''' Escape through OnPreviewKeyDown.
        ''' </summary>
        Public Sub DropDownControl(ByVal ctl As Control) Implements IWindowsFormsEditorService.DropDownControl
            ctl.Text = "5"
            If Escape Then Raise(ctl, "OnPreviewKeyDown", New PreviewKeyDownEventArgs(Keys.Escape))
        End Sub
        Public Function ShowDialog(ByVal dialog As Form) As DialogResult Implements IWindowsFormsEditorService.ShowDialog
            Return DialogResult.OK
        End Function
    End Class

    <Fact>
    Public Sub PropertyEditorAcceptsEditKeepsValueOnEscapeOrWithoutService()
        Dim ed As New TextEditor()
        Dim h As New FakeHost()
        ' Worked: "5" is accepted; with Escape set the value stays "old"; and with no service the
        ' editor never drops down, so it also stays "old".
        Assert.Equal("5", ed.EditValue(h, h, "old"))
        h.Escape = True
        Assert.Equal("old", ed.EditValue(h, h, "old"))
        h.Escape = False
        h.HasService = False
        Assert.Equal("old", ed.EditValue(h, h, "old"))
    End Sub
End Class
