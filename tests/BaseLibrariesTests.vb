Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports CYSANEX.Math
Imports daltaTec
Imports Xunit

Public Class BaseLibrariesTests

    ''' <summary>
    ''' Runs Check once per culture name, with that culture set on the current thread before each
    ''' run. The Finally puts the old culture back even when an assertion throws, so no later test
    ''' on the same thread inherits a leftover culture.
    ''' </summary>
    Private Shared Sub InCultures(ByVal Check As Action, ByVal ParamArray Names() As String)
        Dim old As CultureInfo = Thread.CurrentThread.CurrentCulture
        Try
            For Each n As String In Names
                Thread.CurrentThread.CurrentCulture = New CultureInfo(n)
                Check()
            Next
        Finally
            Thread.CurrentThread.CurrentCulture = old
        End Try
    End Sub

    Private Shared Function ReadShared(ByVal Path As String) As String()
        ' FileShare.ReadWrite lets this read succeed while another handle still has the file open
        ' for writing, which a read sharing only Read would refuse.
        Using r As New StreamReader(New FileStream(Path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            ' vbCrLf is listed before vbLf so a CRLF ending counts as one break.
            ' RemoveEmptyEntries drops the empty piece after the final newline, and any blank line
            ' too, so four written lines give exactly four entries.
            Return r.ReadToEnd().Split(New String() {vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
        End Using
    End Function

    ''' <summary>
    ''' A singularity at Re + j·Im, a pole when IsPole is True, with 1 as the third constructor
    ''' argument.
    ''' </summary>
    Private Shared Function Sing(ByVal Re As Single, ByVal Im As Single, ByVal IsPole As Boolean) As Singularity
        Return New Singularity(Re, Im, 1, IsPole)
    End Function

    ' As the main window uses it (New, Reset, Log); Information waits in the buffer until a Warning.
    <Fact>
    Public Sub LogUtilityWritesBufferedInformationBeforeWarningInColumns()
        Dim path As String = IO.Path.GetTempFileName()
        ' GetTempFileName has already created the file. Because of this text, the later count of
        ' exactly four lines also checks that Reset removed the earlier content.
        File.WriteAllText(path, "old run")
        Dim lg As New LogUtility(path)
        lg.Reset()
        ' Writes "info 1" to "info 3"; the assertions then expect these three lines to come first
        ' and in order, ahead of the warning.
        For i As Integer = 1 To 3
            lg.Log("Sender", "info " & i, LogUtility.PriorityLevel.Information)
        Next
        lg.Log("Sender", "careful", LogUtility.PriorityLevel.Warning)
        Dim lines() As String = ReadShared(path)
        Assert.Equal(4, lines.Length)
        ' Each line is in fixed columns: date in characters 0–24, sender in 25–54 (30 wide), level
        ' in 55–66 (12 wide), message from 67 on; for example "Sender" is padded with spaces up to
        ' 30 characters.
        For i As Integer = 0 To 3
            ' IsDate reads the trimmed date column with the current culture's date rules.
            Assert.True(IsDate(lines(i).Substring(0, 25).Trim), lines(i))
            Assert.Equal("Sender", lines(i).Substring(25, 30).Trim)
            ' Only the first seven letters are compared, so the level may be cut short or padded
            ' inside its 12-character column.
            Assert.StartsWith(If(i < 3, "Informa", "Warning"), lines(i).Substring(55, 12))
            Assert.Equal(If(i < 3, "info " & (i + 1), "careful"), lines(i).Substring(67))
        Next
    End Sub

    <Fact>
    Public Sub TextFileEditorReplacesFieldsSavesAsAndReloads()
        ' A Guid folder name keeps repeated or parallel runs from sharing files.
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid.ToString)
        Dim src As String = IO.Path.Combine(dir, "t.txt")
        ' The "out" folder is never created here, so SaveAs returning True means it creates
        ' missing folders itself.
        Dim dst As String = IO.Path.Combine(dir, "out", "t2.txt")
        Directory.CreateDirectory(dir)
        File.WriteAllText(src, "Hola [Nombre]")
        Dim ed As New TextFileEditor
        Assert.True(ed.Open(src))
        Assert.True(ed.ReplaceFields(New Dictionary(Of String, Object) From {{"Nombre", "Ana"}}))
        Assert.True(ed.SaveAs(dst))
        Assert.Equal("Hola Ana", File.ReadAllText(dst))
        ' The replacement changed only the editor's working text: after the reload, saving again
        ' writes the bracketed field unchanged.
        ed.ReloadOriginalText()
        Assert.True(ed.SaveAs(dst))
        Assert.Equal("Hola [Nombre]", File.ReadAllText(dst))
    End Sub

    <Fact>
    Public Sub NumberToWordSpellsFractionAndHundred()
        ' Both cultures must give the same Spanish words, so the result does not depend on the
        ' culture's decimal mark. 12.25 reads as the integer part, then "con", then the two
        ' decimals as a number.
        InCultures(Sub()
                       Assert.Equal("doce con veinticinco", StringUtils.NumberToWord(12.25))
                       Assert.Equal("cien", StringUtils.NumberToWord(100))
                   End Sub, "en-US", "es-AR")
    End Sub

    ' Unit prefixes read in any culture and written as axis labels, power of two, derivative.
    <Fact>
    Public Sub ComplexMathsDecodesPrefixesAndDerives()
        InCultures(Sub()
                       ' "4,7k" must give 4700 even in en-US, where a comma is normally a group
                       ' separator, so DecodeMultiplos treats the comma as a decimal mark. "-5m"
                       ' is -5 × 0.001; it is compared to 9 places because the Single result is
                       ' not exactly -0.005.
                       Assert.Equal(4700.0!, BVStrMath.DecodeMultiplos("4,7k"))
                       Assert.Equal(-0.005, BVStrMath.DecodeMultiplos("-5m"), 9)
                       Assert.Equal(-4700.0!, BVStrMath.DecodeMultiplos("-4,7k"))
                       Assert.False(BVStrMath.Error)
                   End Sub, "en-US", "de-DE", "es-AR")
        ' -0.0045678 is -4.5678 milli; the expected "-4.56", not "-4.57", means the two decimals
        ' are cut rather than rounded. This runs only in en-US, where the decimal mark is a point.
        InCultures(Sub() Assert.Equal("-4.56m", BVStrMath.Multiplos(-0.0045678, 2)), "en-US")
        ' 100 lies between 2^6 and 2^7, so the next power is 128, returned as a Long.
        Assert.Equal(128L, BVMathFunctions.NextPowerOfTwo(100))
        ' The derivative of z² at 3 is 2·3 = 6 with no imaginary part. It is compared to 6 places
        ' because the result is numeric.
        Dim d As ComplexUndefinied = BVMathFunctions.ComplexDerivade(New ComplexUndefinied(3, 0), Function(z) z * z)
        Assert.Equal(6.0, d.Real, 6)
        Assert.Equal(0.0, d.Imaginary, 6)
        Dim m As New BVMathFunctions
        ' GammaLn(5) = ln Γ(5) = ln 4! = ln 24.
        Assert.Equal(System.Math.Log(24), m.GammaLn(5), 6)
        ' C(5, 2) = 5·4 / 2 = 10.
        Assert.Equal(10.0, m.Combinatory(5, 2))
        Dim a As Object = 1, b As Object = 2
        ' The swap can only be seen because a and b are passed as variables; the assertion checks
        ' that their values were exchanged.
        BVMathFunctions.SWAP(a, b)
        Assert.Equal({2, 1}, {a, b})
    End Sub

    ' sqr() of a negative real is imaginary; setting the angle turns the whole vector.
    <Fact>
    Public Sub SquareRootOfNegativeRealIsImaginary()
        ' The principal root of -4 is 0 + 2j.
        Dim r As ComplexUndefinied = BVMathFunctions.Sqr(New ComplexUndefinied(-4, 0))
        Assert.Equal(0.0, r.Real, 9)
        Assert.Equal(2.0, r.Imaginary, 9)
        ' Log is base 10 here: ln(-10) = ln 10 + jπ, and dividing by ln 10 gives 1 + j·π/ln 10,
        ' about 1 + 1.364j.
        Assert.Equal(System.Math.PI / System.Math.Log(10), BVMathFunctions.Log(New ComplexUndefinied(-10, 0)).Imaginary, 4)
        ' Any base to the power 0 + 0j gives 1.
        Assert.Equal(New ComplexUndefinied(1, 0), BVMathFunctions.Power(New ComplexUndefinied(1, 1), New ComplexUndefinied(0, 0)))
        Dim z As New ComplexUndefinied(3, 4)
        ' |3 + 4j| = 5. AngleType is set before Angle, the order this test relies on for 180 to
        ' mean degrees; the length stays 5, giving -5 + 0j.
        z.AngleType = EAngleType.Degree
        z.Angle = 180
        Assert.Equal(-5.0, z.Real, 9)
        Assert.Equal(0.0, z.Imaginary, 9)
    End Sub

    ' Typed zoom ranges, and the zoom combo's write-back read again in any culture.
    ' A single limit, else one range, else an area, told apart by DecodeMultiplos' Error.
    <Fact>
    Public Sub RangeAndAreaParseTypedText()
        Dim r As RangeF
        ' The shared Parse writes into r by reference; "k" multiplies each limit by 1000.
        Assert.True(RangeF.Parse("1k;10k", r))
        Assert.Equal(New RangeF(1000, 10000), r)
        InCultures(Sub()
                       ' Whatever ToString(True) writes must parse back to an equal range in both
                       ' cultures; -0.5 checks that the sign and the decimal mark survive the
                       ' round trip.
                       Dim w As New RangeF(-0.5!, 2500)
                       Dim back As RangeF
                       Assert.True(RangeF.Parse(w.ToString(True), back), w.ToString(True))
                       Assert.Equal(w, back)
                   End Sub, "en-US", "de-DE")
        ' An upper-case K is read as kilo too.
        Assert.Equal(10000.0!, BVStrMath.DecodeMultiplos("10K"))
        Assert.False(BVStrMath.Error)
        BVStrMath.DecodeMultiplos("-5;5")
        Assert.True(BVStrMath.Error)
        ' The instance Parse accepts surrounding spaces and parentheses.
        Assert.True(r.Parse(" (-5;5) "))
        Assert.Equal(New RangeF(-5, 5), r)
        BVStrMath.DecodeMultiplos("(0;10):(-2;2)")
        Assert.True(BVStrMath.Error)
        Dim a As Areaf
        ' X range first, then Y range, joined by a colon.
        Assert.True(a.Parse("(0;10):(-2;2)"))
        Assert.Equal(New RangeF(0, 10), a.XRange)
        Assert.Equal(New RangeF(-2, 2), a.YRange)
    End Sub

    ' Axis steps on the 1-2-5 grid, through zero, and by 45 degrees.
    <Fact>
    Public Sub StepUtilStepsLogGridThroughZeroAnd45Degrees()
        ' On the 1-2-5 grid, 200 steps up to 500 and 500 steps down to 200.
        Assert.Equal(500.0!, BVStepUtil.IncExp(200, True))
        Assert.Equal(200.0!, BVStepUtil.IncExp(500, False))
        ' For a negative value, stepping with False gives -500 from -200, so the size of the
        ' number grows.
        Assert.Equal(-500.0!, BVStepUtil.IncPosOrNegExp(-200, False))
        ' Stepping up from -1 reaches 0, and stepping down from 0 reaches -1, so the sequence
        ' passes through zero instead of skipping it.
        Assert.Equal(0.0!, BVStepUtil.IncPosToFromNegExp(-1, True, 1))
        Assert.Equal(-1.0!, BVStepUtil.IncPosToFromNegExp(0, False, 1))
        ' Moves to the next multiple of 45 away from the value in the chosen direction: 100 goes
        ' up to 135, and -100 goes down to -135.
        Assert.Equal(135.0!, BVStepUtil.UpDown45Degrees(100, True))
        Assert.Equal(-135.0!, BVStepUtil.UpDown45Degrees(-100, False))
    End Sub

    ' The grid of the root locus toolbar (range / 100) snaps to its decimal place; finer grid, more decimals.
    <Fact>
    Public Sub GridBaseSnapsToSpacingPlace()
        Dim g As New GridBase(20, 20, 100)
        ' With these arguments the spacing is one decimal. 3.74 gives 3.7 and 1.26 gives 1.2, so
        ' values are cut to the grid rather than rounded.
        Assert.Equal(3.7!, g.ConvertX(3.74!))
        Assert.Equal(1.2!, g.ConvertY(1.26!))
        ' One step finer keeps two decimals. The two GridUp calls then go back to one decimal and
        ' on to whole units, so 3.74 becomes 3.0.
        g.GridDown()
        Assert.Equal(3.74!, g.ConvertX(3.74!))
        g.GridUp()
        g.GridUp()
        Assert.Equal(3.0!, g.ConvertX(3.74!))
    End Sub

    <Fact>
    Public Sub LaplaceToolsClassifiesSingularities()
        Dim t As New LaplaceTools
        ' A pole and a zero at the same point cancel. Two poles at -2 ± 3j are conjugates. IsEqual
        ' needs the same place and the same kind.
        Assert.Equal(LaplaceTools.ESingCompareResult.Cancelated, t.CompareSings(Sing(-3, 0, True), Sing(-3, 0, False)))
        Assert.Equal(LaplaceTools.ESingCompareResult.Conjugated, t.CompareSings(Sing(-2, 3, True), Sing(-2, -3, True)))
        Assert.True(t.IsEqual(Sing(-3, 0, True), Sing(-3, 0, True)))
    End Sub

    ' Branches: linked pairs, a pair with one side linked, a pole against a zero.
    <Fact>
    Public Sub LaplaceToolsLinkedAndMixedPairs()
        Dim t As New LaplaceTools
        Dim a As Singularity = Sing(-2, 3, True)
        Dim b As Singularity = Sing(-2, -3, True)
        ' Only a is linked to b. c has b's value but no link, so a and c are conjugated but not
        ' paired. b and c are identical unlinked poles, yet CompareSings gives None, so equality
        ' is left to IsEqual.
        a.Conjugate = b
        Dim c As Singularity = Sing(-2, -3, True)
        Assert.Equal(LaplaceTools.ESingCompareResult.ConjugatedAndApareated, t.CompareSings(a, b))
        Assert.Equal(LaplaceTools.ESingCompareResult.ConjugatedButDisApareated, t.CompareSings(a, c))
        Assert.Equal(LaplaceTools.ESingCompareResult.None, t.CompareSings(b, c))
        ' The kind counts in IsEqual: the same point as pole and as zero is not equal.
        Assert.False(t.IsEqual(Sing(-3, 0, True), Sing(-3, 0, False)))
    End Sub

    ' Error paths of typed text: a bad number sets Error until the next good one; a bad range or
    ' area is refused and the old one kept.
    <Fact>
    Public Sub BadRangeTextIsRefusedAndKept()
        ' Unreadable text gives -1 and sets Error. The next good call clears it, so Error reflects
        ' only the last decode.
        Assert.Equal(-1.0!, BVStrMath.DecodeMultiplos("abc"))
        Assert.True(BVStrMath.Error)
        Assert.Equal(2.0!, BVStrMath.DecodeMultiplos("2"))
        Assert.False(BVStrMath.Error)
        Dim r As New RangeF(1, 2)
        ' Nothing is among the inputs: both Parse forms must return False without throwing and
        ' leave r at 1 to 2.
        For Each bad As String In New String() {"a;b", "(1;x)", "1 2", Nothing}
            Assert.False(RangeF.Parse(bad, r))
            Assert.False(r.Parse(bad))
            Assert.Equal(New RangeF(1, 2), r)
        Next
        Dim a As New Areaf(New RangeF(1, 2), New RangeF(3, 4))
        ' One range without a colon is refused, and so is a bad number in the Y part; the old area
        ' stays.
        Assert.False(a.Parse("(0;10)"))
        Assert.False(a.Parse("(0;10):(a;2)"))
        Assert.Equal(New RangeF(1, 2), a.XRange)
    End Sub

    ' Error paths of the utilities: an exception entry flushes the buffer and is written in columns;
    ' a missing file is not opened and nothing loaded is not replaced.
    <Fact>
    Public Sub UtilitiesErrorPaths()
        Dim path As String = IO.Path.GetTempFileName()
        Dim lg As New LogUtility(path)
        lg.Log("Sender", "before", LogUtility.PriorityLevel.Information)
        Try
            Throw New InvalidOperationException("boom")
        Catch ex As Exception
            ' The exception overload returns True and writes the buffered "before" line first,
            ' then its own row. The sender column gets " - " and more added, the level reads
            ' "Excepcion", and the message column holds "failed" followed by the exception
            ' message. Spaces are removed before comparing, since the separator between them is
            ' not fixed.
            Assert.True(lg.Log("Sender", "failed", ex))
        End Try
        Dim lines() As String = ReadShared(path)
        Assert.Equal("before", lines(0).Substring(67))
        Assert.StartsWith("Sender - ", lines(1).Substring(25))
        Assert.StartsWith("Excepcion", lines(1).Substring(55, 12))
        Assert.StartsWith("failedboom", lines(1).Substring(67).Replace(" ", ""))
        Dim ed As New TextFileEditor
        ' A random name in the temp folder does not exist, so Open fails. With nothing opened,
        ' ReplaceFields fails even for an empty dictionary.
        Assert.False(ed.Open(IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid.ToString)))
        Assert.False(ed.ReplaceFields(New Dictionary(Of String, Object)))
    End Sub

    ' About and the full-screen window hide on a user close and can be shown again.
    <Fact>
    Public Sub SecondaryFormsHideOnUserClose()
        Dim about As New SecundaryForms.FrmAbout
        about.Show()
        about.Close()
        Assert.False(about.IsDisposed)
        Assert.False(about.Visible)
        about.Show()
        Assert.True(about.Visible)
        ' HideEnable decides what Close does: while True the window only hides, and once False the
        ' same Close disposes it. About is disposed by hand at the end because its Close only hid
        ' it.
        Dim fs As New SecundaryForms.FrmFullScreen With {.HideEnable = True}
        fs.ShowFullScreen(New Size(200, 100))
        fs.Close()
        Assert.False(fs.IsDisposed)
        Assert.False(fs.Visible)
        fs.HideEnable = False
        fs.ShowFullScreen(New Size(200, 100))
        fs.Close()
        Assert.True(fs.IsDisposed)
        about.Dispose()
    End Sub
End Class
