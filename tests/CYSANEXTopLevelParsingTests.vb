Imports CYSANEX.Math
Imports CYSANEX.TopLevel.Parsing
Imports garviTor
Imports Xunit

' FunctionManager and the parser are shared state: classes using them must share this collection.
<Collection("FunctionManager")>
Public Class CYSANEXTopLevelParsingTests

    ' Parses through FunctionManager.Add and keeps the parser's error messages.
    Private Shared Function Parse(ByVal Ecuation As String, ByVal Errors As List(Of String)) As [Function]
        ' The handler collects only error messages whose sender is a Parser, so warnings, or
        ' errors raised by other senders during FunctionManager.Add, leave Errors empty. Errors is
        ' captured by the lambda, so the caller's own list fills in place.
        Dim handler As MessageManager.SendMessageEventHandler = _
            Sub(s, e) If e.MessageType = MessageEventArgs.EMessageType.Error AndAlso TypeOf s Is Parser Then Errors.Add(e.Message)
        AddHandler MessageManager.SendMessage, handler
        ' Try/Finally removes the handler even when Add throws, so the static SendMessage event
        ' never keeps writing into the list of an earlier call.
        Try
            Return FunctionManager.Add(Ecuation)
        Finally
            RemoveHandler MessageManager.SendMessage, handler
        End Try
    End Function

    ''' <summary>
    ''' Parses Ecuation, fails the test if the parser sent any error or if the result recorded by
    ''' FunctionManager is not ParseOk, then evaluates at At and returns the complex value whose
    ''' Real part callers compare.
    ''' </summary>
    Private Shared Function Value(ByVal Ecuation As String, ByVal At As Double) As ComplexUndefinied
        Dim Errors As New List(Of String)
        Dim Fn As [Function] = Parse(Ecuation, Errors)
        Assert.Empty(Errors)
        ' ParseResult is read from FunctionManager right after Parse, so it reflects only the
        ' latest Add; this shared state is why the class sits in the FunctionManager collection.
        Assert.Equal(TypeOfParseError.ParseOk, FunctionManager.ParseResult)
        Return Fn.Calc(At)
    End Function

    ' Named function, evaluation, lookup by name.
    <Fact>
    Public Sub NamedFunctionEvaluatesAndIsKnownByName()
        ' The text before "=" becomes the function's name, which Contains finds afterwards.
        ' Worked: 2*3+1 = 7.
        Dim y As [Function] = FunctionManager.Add("y=2*x+1")
        Assert.Equal(7, y.Calc(3.0).Real, 6)
        Assert.True(FunctionManager.Contains("y"))
        Assert.False(FunctionManager.Contains("NoSuchFunction"))
    End Sub

    ' ")" followed by an operator, wrapped factors, constants, both decimal separators, der().
    <Theory>
    <InlineData("(1+z)*(2+z)", 1.0, 6.0)>
    <InlineData("(1+z)+2", 1.0, 4.0)>
    <InlineData("((z+1))-(z-3)", 1.0, 4.0)>
    <InlineData("sin(pi/2)", 0.0, 1.0)>
    <InlineData("0,5*x", 2.0, 1.0)>
    <InlineData("0.5*x", 2.0, 1.0)>
    <InlineData("-z^2", 3.0, -9.0)>
    <InlineData("der(z^2)", 3.0, 6.0)>
    <InlineData("2*(sin(z)+1)-1", 0.0, 1.0)>
    <InlineData("(1+z) *2", 1.0, 4.0)>
    <InlineData("arctan(z)", 1.0, 0.7854)>
    <InlineData("arctan(z)", -1.0, -0.7854)>
    Public Sub ExpressionsParseAndEvaluate(ByVal Ecuation As String, ByVal At As Double, ByVal Expected As Double)
        ' Values are compared to three decimals, so arctan(1) = 0.785398… matches 0.7854, and
        ' der(z^2) at 3 gives 2*3 = 6.
        Assert.Equal(Expected, Value(Ecuation, At).Real, 3)
    End Sub

    ' Unbalanced parentheses and unknown names are refused with an error message.
    <Theory>
    <InlineData("(1+z", TypeOfParseError.EToMuchParenthesis)>
    <InlineData("1+z)", TypeOfParseError.EOperatorNeededAfterParenthesis)>
    <InlineData("(z)(z)", TypeOfParseError.EOperatorNeededAfterParenthesis)>
    <InlineData("2*foo", TypeOfParseError.EParser)>
    Public Sub BadExpressionsAreRefused(ByVal Ecuation As String, ByVal Expected As TypeOfParseError)
        Dim Errors As New List(Of String)
        ' The returned function is ignored; only the recorded ParseResult and at least one parser
        ' error message are checked.
        Parse(Ecuation, Errors)
        Assert.Equal(Expected, FunctionManager.ParseResult)
        Assert.NotEmpty(Errors)
    End Sub

    ' The default new function sin(x).
    <Fact>
    Public Sub NewFunctionSinX()
        ' Without "name=" the function gets a generated name, expected to start with "Func".
        Dim Fn As [Function] = FunctionManager.Add("sin(x)")
        Assert.StartsWith("Func", Fn.Name)
        Assert.Equal(1, Fn.Calc(System.Math.PI / 2).Real, 6)
    End Sub

    ' Parameters and other functions are found by name and read live.
    <Fact>
    Public Sub ParametersAndFunctionsByName()
        Dim P As New Parameter("PrmT11")
        FunctionManager.Add(P)
        ' The parameter is registered before the expression that uses it is parsed, and it is
        ' changed afterwards.
        P.Real = 1
        FunctionManager.Add("gT11=z*10")
        Dim Fn As [Function] = FunctionManager.Add("x+PrmT11+gT11")
        ' Worked: x=1, PrmT11=1 and gT11(1)=1*10=10 give 12. The second Calc sees PrmT11=3 and
        ' gives 14, so the parameter is read at evaluation time and not at parse time.
        Assert.Equal(12, Fn.Calc(1.0).Real, 6)
        P.Real = 3
        Assert.Equal(14, Fn.Calc(1.0).Real, 6)
    End Sub

    ' Samples 0, 10, 20, 30 over 0..3, on a sample and between two.
    <Fact>
    Public Sub RealArrayFunctionInterpolatesSamples()
        ' Indices 0 to 3 are all written below, so this array holds four samples: 0, 10, 20, 30.
        Dim Fn As New RealArrayFunction(3)
        For i As Integer = 0 To 3
            Fn(i) = 10 * i
        Next
        ' With this range, sample i lies at x = i, so 1.0 reads 10 and 1.5 interpolates halfway
        ' between 10 and 20 to give 15.
        Fn.DefinitionRange = New RangeF(3, 0)
        Assert.Equal(10, Fn.Calc(1.0).Real, 6)
        Assert.Equal(15, Fn.Calc(1.5).Real, 6)
        Assert.Equal(30, Fn.Calc(3.0).Real, 6)
        ' Outside the range a non-periodic function gives a zero module; once periodic, 5.0 is
        ' expected to read 10, the same as 1.0.
        Assert.Equal(0, Fn.Calc(5.0).Module, 6)
        Fn.IsPeriodic = True
        Assert.Equal(10, Fn.Calc(5.0).Real, 6)
    End Sub

    ''' <summary>
    ''' Searches every nested level below Owner for the first control with that name and clicks it.
    ''' Indexing (0) throws if none is found, which fails the test.
    ''' </summary>
    Private Shared Sub Click(ByVal Owner As Control, ByVal Name As String)
        DirectCast(Owner.Controls.Find(Name, True)(0), Button).PerformClick()
    End Sub

    ' The pop-up text editor (its form resources load); OK writes the text, Cancel keeps it.
    <Fact>
    Public Sub FormEditorOkWritesCancelKeeps()
        Using Ed As New FormEditor
            ' Button.PerformClick raises Click only when the button can be selected, which needs a
            ' visible form; Show is called again before each later click for the same reason.
            Ed.Show()
            Ed.Value = "z"
            Ed.Controls.Find("qcTextEditor", True)(0).Text = "x^2"
            Click(Ed, "ButtonOK")
            Assert.Equal("x^2", Ed.Value)
            Assert.False(Ed.IsCanceled)
            Ed.Show()
            Ed.Controls.Find("qcTextEditor", True)(0).Text = "z+1"
            Click(Ed, "ButtonCancel")
            Assert.Equal("x^2", Ed.Value)
            Assert.True(Ed.IsCanceled)
            Ed.Show()
            Dim List As Control = Ed.Controls.Find("lstv_Commands", True)(0)
            ' Sends a WM_KEYDOWN message (0x100) for Enter through the command list's
            ' preprocessing. The form must still be visible afterwards, so Enter in that list does
            ' not act as OK.
            List.PreProcessControlMessage(Message.Create(List.Handle, &H100, New IntPtr(Keys.Enter), IntPtr.Zero))
            Assert.True(Ed.Visible)
        End Using
    End Sub

    ' The slider editor, -10..10; 5 + Accept gives 5, Cancel keeps it.
    <Fact>
    Public Sub SliderAcceptWritesCancelKeeps()
        Using Host As New Form, Sl As New SlidePropertyEditor
            ' The editor is a control, so it is placed on a shown host form; that makes its
            ' buttons visible and clickable by PerformClick.
            Host.Controls.Add(Sl)
            Host.Show()
            Sl.Minimun = -10
            Sl.Maximum = 10
            Sl.Value = 5
            Click(Sl, "ButtonAccept")
            Assert.Equal(5, Sl.Value)
            ' Shown again before the Cancel click; the -3 set afterwards must be dropped, leaving
            ' the accepted 5.
            Sl.Show()
            Sl.Value = -3
            Click(Sl, "ButtonCancel")
            Assert.Equal(5, Sl.Value)
            Assert.True(Sl.IsCanceled)
        End Using
    End Sub

    ' Storage: one point per scan value, f(x) in linear mode, f(j·x) in Bode mode; DataChanged raised.
    <Fact>
    Public Sub StorageFillsDataInBothModes()
        Dim Calc As New AutoSystemCalc(FunctionManager.Add("z*z+1"))
        Dim Changes As Integer
        AddHandler Calc.DataChanged, Sub(s, e) Changes += 1
        ' In linear mode each point's Real is f at its abscissa. Worked: x=2 gives 2*2+1 = 5. The
        ' asserted 200 points are the default scan's count.
        Calc.Storage()
        Dim Pts() As PointC = DirectCast(Calc.Data, PointC())
        Assert.Equal(200, Pts.Length)
        Assert.Equal(1, Changes)
        For Each p As PointC In Pts
            Assert.Equal(p.Abscissa ^ 2 + 1, p.Real, 3)
        Next
        ' In Real mode the variable becomes j·x, so f(j·x) = (j·x)^2+1 = 1-x^2, which is what the
        ' next loop checks.
        Calc.VariableIsReal = VariableMain.Real
        Calc.UseSharedScanner = True
        Calc.Storage()
        Assert.Equal(2, Changes)
        For Each p As PointC In DirectCast(Calc.Data, PointC())
            Assert.Equal(1 - p.Abscissa ^ 2, p.Real, 3)
        Next
        ' Only Outer is in Real mode. It evaluates the inner calc at j·2, and the inner one passes
        ' that on unchanged: (j·2)^2+1 = -3. The j substitution happens once, not twice.
        Dim Outer As New AutoSystemCalc(New AutoSystemCalc(Calc.Function))
        Outer.VariableIsReal = VariableMain.Real
        Assert.Equal(-3, Outer.Calc(2).Real, 6)
    End Sub
End Class
