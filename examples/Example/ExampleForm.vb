''' <summary>
''' Example of the library parts the main window does not use: prints the library calls' results,
''' then (without --print) shows one form hosting the controls and the graphic objects.
''' </summary>
Public Class ExampleForm
    Inherits Form

    ''' <summary>
    ''' Invariant culture makes every printed decimal use a dot, whatever the machine's regional
    ''' settings are.
    ''' </summary>
    Private Shared ReadOnly Inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture

    ''' <summary>
    ''' The printed results always come out. The window opens only when no argument equals "--print"
    ''' exactly.
    ''' </summary>
    Public Shared Sub Main(ByVal args() As String)
        PrintResults()
        If Array.IndexOf(args, "--print") < 0 Then Application.Run(New ExampleForm())
    End Sub

    Private Shared Sub Print(ByVal job As String, ByVal what As String, ByVal value As Object)
        ' Single and Double values print with at most four decimals and no trailing zeros: 7.0
        ' prints "7" and 0.333333 prints "0.3333". Other types use their own ToString.
        If TypeOf value Is Single Or TypeOf value Is Double Then value = CDbl(value).ToString("0.####", Inv)
        Console.WriteLine("{0} {1} = {2}", job, what, value)
    End Sub

    Private Shared Sub PrintResults()
        ' Parse and evaluate through FunctionManager.
        Dim errors As Integer = 0
        AddHandler MessageManager.SendMessage, Sub(s, e) If e.MessageType = MessageEventArgs.EMessageType.Error Then errors += 1
        ' 2*3+1, so the expected value is 7.
        Print("B3", "y=2*x+1 at 3", FunctionManager.Add("y=2*x+1").Calc(3.0).Real)
        Print("B3", "Contains(""y"")", FunctionManager.Contains("y"))
        ' Each pair is an expression and the point it is evaluated at. "0,5*x" and "0.5*x" differ
        ' only in the decimal separator, so their two lines show how each is read.
        For Each t In {Tuple.Create("(1+z)*(2+z)", 1.0), Tuple.Create("(1+z)+2", 1.0), Tuple.Create("sin(pi/2)", 0.0),
                       Tuple.Create("0,5*x", 2.0), Tuple.Create("0.5*x", 2.0), Tuple.Create("der(x^2)", 3.0)}
            Print("B3", t.Item1 & " at " & t.Item2.ToString(Inv), FunctionManager.Add(t.Item1).Calc(t.Item2).Real)
        Next
        Print("B3", "error messages", errors)

        ' Real roots of 2x-3 on -10..10 by each method, none for x^2+1, brackets.
        Dim fr As New FindRootUtil()
        Dim found As Boolean
        AddHandler fr.RootFound, Sub(s, e) found = True
        ' Linear with its root at 1.5. The derivative delegate returns the constant 2, which is
        ' exact for this function.
        Dim f As OperSingleDelegate = Function(v) 2 * v - 3
        Dim d As OperBinDelegate = Function(v, a) 2
        ' The calls are wrapped in lambdas so that each runs inside the loop, after found has been
        ' reset. Every method but NewtonRaphson gets Nothing as its first argument.
        Dim methods As New Dictionary(Of String, Func(Of Single)) From {
            {"FalsePosition", Function() fr.FRFalsePosition(Nothing, f)}, {"Secant", Function() fr.FRSecant(Nothing, f)},
            {"Bisection", Function() fr.FRbisection(Nothing, f)}, {"Ridders", Function() fr.FRRidders(Nothing, f)},
            {"NewtonRaphsonSafe", Function() fr.FRNewtonRaphsonSafe(Nothing, f, d)}, {"NewtonRaphson", Function() fr.FRNewtonRaphson(f, d)}}
        For Each m In methods
            ' Reset before each call, so each printed line shows whether that method alone raised
            ' RootFound.
            found = False
            Print("H5", "2x-3 " & m.Key, m.Value.Invoke().ToString("0.###", Inv) & ", RootFound raised " & found)
        Next
        ' x^2+1 has no real root, so this line and RootFounded show how a failed search is
        ' reported.
        Print("H5", "x^2+1 Bisection", fr.FRbisection(Function(v) v * v + 1))
        Print("H5", "x^2+1 RootFounded", fr.RootFounded)
        ' A fresh instance, so Range and KnownRanges carry nothing over from the searches above.
        fr = New FindRootUtil()
        ' x^2-3 has its roots at about ±1.732. The loop prints every range that KnownRanges holds
        ' afterwards.
        fr.BrackedIn(New RangeF() {fr.Range}, Function(v) v * v - 3)
        For Each r As RangeF In fr.KnownRanges
            Print("H5", "x^2-3 BrackedIn range", r.Min.ToString("0.0", Inv) & ".." & r.Max.ToString("0.0", Inv))
        Next
        fr = New FindRootUtil()
        ' The root of x-30 lies at 30. The line after prints Range as it stands once BrackedOut
        ' returns.
        fr.BrackedOut(fr.Range, Function(v) v - 30)
        Print("H5", "x-30 BrackedOut range", fr.Range.Min.ToString(Inv) & ".." & fr.Range.Max.ToString(Inv))

        ' FFT of cos(2*pi*4n/128).
        Dim fft As New FFTSystemCalc(Nothing)
        fft.FFTOutputFormat = FFTSystemCalc.EFFTOutputFormat.Module
        ' 128 samples of a cosine with 4 whole cycles. Its energy falls in bin 4 and its mirror,
        ' and Array.IndexOf reports where the largest Module entry sits.
        fft.In(Enumerable.Range(0, 128).Select(Function(n) CSng(Math.Cos(2 * Math.PI * 4 * n / 128))).ToArray())
        Dim pc() As PointC = fft.Data
        Print("I5", "largest Module at index", Array.IndexOf(pc, pc.OrderBy(Function(p) -p.Module).First()))
        ' 100 zero samples. The next line prints how many samples the calculator kept.
        fft.In(New Single(99) {})
        Print("I5", "100 samples cut to", fft.Samples)
        Print("I5", "FrequencyOfIndex(8, 6)", FFTSystemCalc.FrequencyOfIndex(8, 6))

        ' LogUtility writes three Information lines, then a Warning.
        Dim logPath As String = IO.Path.Combine(IO.Path.GetTempPath(), "example.log")
        Dim lg As New LogUtility(logPath)
        lg.Reset()
        For i As Integer = 1 To 3
            lg.Log("Example", "info " & i, LogUtility.PriorityLevel.Information)
        Next
        lg.Log("Example", "careful", LogUtility.PriorityLevel.Warning)
        ' Opened with FileShare.ReadWrite, so the read does not fail if the log file is still open
        ' for writing.
        Using r As New IO.StreamReader(New IO.FileStream(logPath, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite))
            Print("P1", logPath, vbLf & r.ReadToEnd().TrimEnd())
        End Using

        ' TextFileEditor fills a field, saves as, undoes.
        Dim src As String = IO.Path.Combine(IO.Path.GetTempPath(), "example.txt")
        Dim dst As String = IO.Path.Combine(IO.Path.GetTempPath(), "example-out.txt")
        ' The source holds one field in brackets, which ReplaceFields fills from the dictionary
        ' key of the same name.
        IO.File.WriteAllText(src, "Hola [Nombre]")
        Dim ed As New TextFileEditor()
        ed.Open(src)
        ed.ReplaceFields(New Dictionary(Of String, Object) From {{"Nombre", "Ana"}})
        ed.SaveAs(dst)
        Print("P2", "ReplaceFields Nombre = Ana", IO.File.ReadAllText(dst))
        ' SaveAs writes to the same output path again, so the file read back here holds the text
        ' after the reload.
        ed.ReloadOriginalText()
        ed.SaveAs(dst)
        Print("P2", "ReloadOriginalText", IO.File.ReadAllText(dst))

        ' StringUtils.NumberToWord.
        Print("P3", "NumberToWord(12.25)", StringUtils.NumberToWord(12.25))
        Print("P3", "NumberToWord(100)", StringUtils.NumberToWord(100))
    End Sub

    Public Sub New()
        Text = "Example: library controls and graphic objects"
        ClientSize = New Size(640, 400)

        ' Two 16 by 16 bitmaps, each cleared to one colour, give the buttons image indexes 0 and
        ' 1.
        Dim bar As New C.BVToolBar()
        Dim band As New C.BVToolBarBand("band")
        bar.ButtonSize = New Size(24, 24)
        bar.ImageList = New ImageList()
        For Each col As Color In {Color.SteelBlue, Color.IndianRed}
            Dim bmp As New Bitmap(16, 16)
            Graphics.FromImage(bmp).Clear(col)
            bar.ImageList.Images.Add(bmp)
        Next
        bar.Bands.Add(band)
        band.Buttons.Add(New C.BVToolBarButton("one") With {.ImageIndex = 0})
        band.Buttons.Add(New C.BVToolBarButton("two") With {.ImageIndex = 1})
        AddHandler bar.ButtonClick, Sub(s, e) Console.WriteLine("ButtonClick " & e.Button.Name)

        Dim pad As New C.Pad() With {.Bounds = New System.Drawing.Rectangle(10, 40, 90, 90)}
        AddHandler pad.DirectionChange, Sub(s, e) Console.WriteLine("DirectionChange " & e.Direction.ToString())
        Dim hs As New C.HScrollBar() With {.Bounds = New System.Drawing.Rectangle(110, 40, 200, 20)}
        Dim vs As New C.VScrollBar() With {.Bounds = New System.Drawing.Rectangle(320, 40, 20, 90)}
        AddHandler hs.Scroll, Sub(s, e) Console.WriteLine("HScroll " & e.Type.ToString() & ", Value " & hs.Value)
        AddHandler vs.Scroll, Sub(s, e) Console.WriteLine("VScroll " & e.Type.ToString() & ", Value " & vs.Value)
        Dim colors As New C.ColorComboBox() With {.Bounds = New System.Drawing.Rectangle(110, 70, 200, 20)}
        colors.SelectedColor = Color.Red

        ' Paint is not handled by the list itself here: list.Paint is wired to group.Redraw, and
        ' expanding the group calls Refresh so that handler runs again.
        Dim list As New C.CategorizedList() With {.Bounds = New System.Drawing.Rectangle(10, 140, 200, 120), .BackColor = Color.White}
        Dim group As New C.ItemGroup(list, "Group")
        group.Add(New C.ListItem(list, "First item"))
        group.Add(New C.ListItem(list, "Second item"))
        group.Location = New Point(0, 0)
        AddHandler list.Paint, AddressOf group.Redraw
        AddHandler group.OnExpand, Sub(s, e) list.Refresh()

        ' Graphic objects on a panel; the container's pen and font draw its caption.
        Dim panel As New Panel() With {.Bounds = New System.Drawing.Rectangle(220, 140, 410, 250), .BackColor = Color.White}
        Dim gc As New GraphicsObjectsContainer()
        ' Draws a border one pixel inside the panel, then the caption near its bottom edge, using
        ' the container's pen, font and brush.
        AddHandler panel.Paint, Sub(s, e)
                                    e.Graphics.DrawRectangle(gc.Pen, 0, 0, panel.Width - 1, panel.Height - 1)
                                    e.Graphics.DrawString("Left clicks draw a wire, right click ends it", gc.Font, gc.Brush, 5, 230)
                                End Sub
        ' Corners are added between InitAdd and EndAdd, giving a two-point line from (20, 20) to
        ' (120, 80).
        Dim ln As New Line(panel)
        ln.InitAdd()
        ln.Add(New Point(20, 20))
        ln.Add(New Point(120, 80))
        ln.EndAdd()
        Dim rc As New RectangleObject(150, 20, 80, 50, panel) With {.Filled = True}
        Dim el As New Ellipse(260, 20, 80, 50, panel) With {.Filled = True}
        For Each g As GraphicObjectBase In New GraphicObjectBase() {ln, rc, el}
            AddHandler g.Selected, Sub(s, e) Console.WriteLine("Selected " & s.GetType().Name)
        Next
        ' The creator builds a PoliLine from clicks on the panel. LineCreated prints how many
        ' corners it ended with.
        Dim creator As New LineCreator(panel)
        creator.Construct(New PoliLine(panel))
        AddHandler creator.LineCreated, Sub(s, e) Console.WriteLine("LineCreated, corners " & creator.Line.Count)

        Controls.AddRange(New Control() {pad, hs, vs, colors, list, panel, bar})
        Dim popup As New C.PopUpForm()
        ' The popup is placed on Shown, when the form is on screen and PointToScreen gives its
        ' real position. Show(Me) makes the form its owner.
        AddHandler Shown, Sub(s, e)
                              popup.Controls.Add(New Label() With {.Text = "PopUpForm", .Dock = DockStyle.Fill, .BackColor = Color.LightYellow})
                              popup.StartPosition = FormStartPosition.Manual
                              popup.Location = PointToScreen(New Point(360, 40))
                              popup.Show(Me)
                          End Sub
    End Sub
End Class
