Imports CYSANEX.Math
Imports MidRange
Imports Xunit

''' <summary>
''' Tests the signal classes: an FFT calculator, a parallel sample store, stepping scanners and
''' value-to-screen scales. Wave and PeakIndex build the inputs and read the FFT results. The FFT
''' tests check the output layout for each format, and how the one-pass Widall output feeds the
''' Sines, Cosines and Exponential calculators through OrderToCustom. The scanner tests show that
''' constructor arguments run final, initial, count. The scale tests check that a scale maps only
''' after both its screen and its value range are set.
''' </summary>
Public Class MidRangeTests

    ''' <summary>
    ''' The period is fixed at 128 samples whatever n is: harmonic 4 gives one cycle every 32
    ''' samples, so n = 100 holds a partial cycle.
    ''' </summary>
    Private Shared Function Wave(ByVal n As Integer, ByVal harmonic As Integer, ByVal useSin As Boolean) As Single()
        Dim s(n - 1) As Single
        For i As Integer = 0 To n - 1
            Dim a As Double = 2 * Math.PI * harmonic * i / 128
            s(i) = CSng(If(useSin, Math.Sin(a), Math.Cos(a)))
        Next
        Return s
    End Function

    ''' <summary>
    ''' Ties keep the earlier index, and an empty array returns 0 because the loop never runs.
    ''' </summary>
    Private Shared Function PeakIndex(ByVal pc() As PointC) As Integer
        Dim best As Integer = 0
        For i As Integer = 1 To pc.GetUpperBound(0)
            If pc(i).Module > pc(best).Module Then best = i
        Next
        Return best
    End Function

    ' Spectrum of cos(2*pi*4n/128), cut of 100 samples to 64, frequency of an index.
    <Fact>
    Public Sub FFTModulePeaksAtHarmonic()
        Dim calc As New FFTSystemCalc(Nothing)
        calc.FFTOutputFormat = FFTSystemCalc.EFFTOutputFormat.Module
        ' 128 samples give 64 points, and the spectrum is expected at index 4 with value 1.0 read
        ' from Real.
        calc.In(Wave(128, 4, False))
        Dim pc() As PointC = calc.Data
        Assert.Equal(64, pc.Length)
        Assert.Equal(4, PeakIndex(pc))
        Assert.Equal(4.0, pc(4).Abscissa)
        Assert.Equal(1.0, pc(4).Real, 3)
        ' A 100-sample input is expected to be cut to 64 samples.
        calc.In(Wave(100, 4, False))
        Assert.Equal(64L, calc.Samples)
        Assert.Equal(-0.25, FFTSystemCalc.FrequencyOfIndex(8, 6))
    End Sub

    ' As FFTGraphContainer joins it: one Widall pass, then each format orders its result.
    <Fact>
    Public Sub FFTWidallFeedsSineCosineAndExponential()
        Dim patron As New FFTSystemCalc(Nothing)
        patron.FFTOutputFormat = FFTSystemCalc.EFFTOutputFormat.Widall
        patron.In(Wave(128, 3, True))
        ' Widall returns an array of two arrays, and each of the three calculators orders the same
        ' pair.
        Dim tmp As Array = patron.Data
        Dim sine As New FFTSystemCalc(Nothing) With {.FFTOutputFormat = FFTSystemCalc.EFFTOutputFormat.Sines}
        Dim cosine As New FFTSystemCalc(Nothing) With {.FFTOutputFormat = FFTSystemCalc.EFFTOutputFormat.Cosines}
        Dim expo As New FFTSystemCalc(Nothing) With {.FFTOutputFormat = FFTSystemCalc.EFFTOutputFormat.Exponential}
        sine.OrderToCustom(tmp(0), tmp(1))
        cosine.OrderToCustom(tmp(0), tmp(1))
        expo.OrderToCustom(tmp(0), tmp(1))
        Assert.Equal(64, CType(sine.Data, PointC()).Length)
        ' A pure sine wave puts its whole amplitude in the Imaginary part at index 3 and none in
        ' the cosine Real part.
        Assert.Equal(1.0, CType(sine.Data, PointC())(3).Imaginary, 3)
        Assert.Equal(0.0, CType(cosine.Data, PointC())(3).Real, 3)
        Dim e() As PointC = expo.Data
        ' The exponential layout runs from -63 to 63, so frequency k sits at index 63 + k and the
        ' amplitude is split 0.5 to each side.
        Assert.Equal(127, e.Length)
        Assert.Equal(-63.0, e(0).Abscissa)
        Assert.Equal(0.5, e(63 + 3).Module, 3)
        Assert.Equal(0.5, e(63 - 3).Module, 3)
    End Sub

    ' Refused input: no data, no DataChanged.
    <Fact>
    Public Sub CalculatorsRefuseUnsupportedInput()
        Dim fft As New FFTSystemCalc(Nothing)
        Dim par As New ParallelSystemCalc(Nothing)
        Dim changes As Integer = 0
        AddHandler fft.DataChanged, Sub(s, e) changes += 1
        AddHandler par.DataChanged, Sub(s, e) changes += 1
        ' Neither a string nor a single Single is a sample array, and OrderToCustom refuses halves
        ' of unequal lengths, 8 against 4.
        fft.In("text")
        par.In(3.5F)
        fft.OrderToCustom(New Single(7) {}, New Single(3) {})
        Assert.Equal(0, changes)
        Assert.Null(fft.Data)
        Assert.Null(par.Data)
    End Sub

    ' A full run of 200 points over -10..10.
    <Fact>
    Public Sub AdvancedScannerRunFillsRange()
        ' Arguments are final 10, initial -10 and 200 points, so the run starts at -10 and must
        ' rise strictly without passing 10.
        Dim sc As New AdvancedSingleScanner(10, -10, 200)
        sc.Run()
        Dim v() As Single = sc.OldValues
        Assert.Equal(200, v.Length)
        Assert.Equal(-10.0F, v(0))
        For i As Integer = 1 To 199
            Assert.True(v(i) > v(i - 1) AndAlso v(i) <= 10)
        Next
    End Sub

    ' Linear and logarithmic steps hold at the limits.
    <Fact>
    Public Sub ScannerStepsStopAtLimits()
        Dim lin As New AdvancedSingleScanner(2, 0, 2)
        Dim limits As Integer = 0
        AddHandler lin.GetLimit, Sub(s, e) limits += 1
        ' With two points from 0 to 2 each step adds 1; the third step stays at 2, raises GetLimit
        ' once and stops the scan.
        Assert.Equal(1.0F, lin.StepForward())
        Assert.Equal(2.0F, lin.StepForward())
        Assert.Equal(2.0F, lin.StepForward())
        Assert.Equal(1, limits)
        Assert.Equal(ScannerState.BStopped, lin.State)

        Dim lg As New AdvancedSingleScanner(1000, 1, 3)
        ' Logarithmic steps multiply by 10 from 1 to 1000; the limit is reached on the third step,
        ' and the fourth stays at 1000.
        lg.TypeOfStep = AdvancedSingleScanner.TypeOfIncrement.Logarthmic
        Assert.Equal(10.0F, lg.StepForward(), 3)
        Assert.Equal(100.0F, lg.StepForward(), 2)
        lg.StepForward()
        Assert.Equal(1000.0F, lg.StepForward())
        lg.Value = 10
        ' Going back from 10 reaches 1, and the second backward step stays at that lower limit.
        lg.StepBackward()
        Assert.Equal(1.0F, lg.StepBackward())

        Dim sc As New LinearSingleScanner(4, 0.1, 20)
        ' 21 steps on a 20-point scan, checked not to go past 4.
        For i As Integer = 1 To 21
            sc.StepForward()
        Next
        Assert.True(sc.Value <= 4, CStr(sc.Value))
        sc = New LinearSingleScanner(100, 0, 100)
        For i As Integer = 1 To 60
            sc.StepForward()
        Next
        ' The point count changes mid-scan with no assertion, so this part passes if the backward
        ' step throws nothing.
        sc.NumberOfPoints = 20
        sc.StepBackward()
    End Sub

    ' Error path: a bad range or count is refused and the scan keeps its own.
    <Fact>
    Public Sub ScannerRefusesBadRangeAndCount()
        Dim sc As New AdvancedSingleScanner(10, -10, 200)
        ' The inverted range and the zero count are each refused, and the constructor's values
        ' remain.
        sc.InitialValue = 20
        sc.FinalValue = -20
        sc.NumberOfPoints = 0
        Assert.Equal(-10.0F, sc.InitialValue)
        Assert.Equal(10.0F, sc.FinalValue)
        Assert.Equal(200, sc.NumberOfPoints)
    End Sub

    ' ParallelSystemCalc.In stores the samples and raises DataChanged.
    <Fact>
    Public Sub ParallelInRaisesDataChanged()
        Dim par As New ParallelSystemCalc(Nothing)
        Dim sender As Object = Nothing
        AddHandler par.DataChanged, Sub(s, e) sender = s
        Dim samples() As Single = {1, 2, 3}
        par.In(samples)
        Assert.Same(par, sender)
        ' The test expects the stored array to be the same instance, not a copy.
        Assert.Same(samples, par.Data)
    End Sub

    ' Scale: screen set first, range later (as the axes do) reaches DisplayReady and maps linearly.
    <Fact>
    Public Sub ScaleMapsValuesToScreen()
        Dim sc As New ScaleBasic
        sc.ResetScreen(100, 0)
        ' With only the screen set, the scale is not ready to map.
        Assert.Equal(ScaleBasic.LocalEngineState.DynamicNotCalculated, sc.State)
        sc.Reset(20, 10)
        Assert.Equal(ScaleBasic.LocalEngineState.DisplayReady, sc.State)
        Dim i As IMidRange.IScale = sc
        ' 15 is the middle of 10..20, so it maps to 50, the middle of the 0..100 screen.
        Assert.Equal(50.0F, i.Calc(15), 3)
        Assert.Equal(15.0F, i.CalcInv(50), 3)

        Dim bv As New BVScaleInv
        bv.ResetScreen(200, 0)
        bv.StorageMax(-5)
        ' -5 and the complex value widen the range to -5..5; on this inverted scale 5 maps to
        ' screen 0 and -5 maps to 200.
        bv.StorageMax(New ComplexUndefinied(5, 1))
        Assert.Equal(0.0F, bv.Calc(5), 3)
        Assert.Equal(200.0F, bv.Calc(-5), 3)
        Dim c As New BVScale
        c.StorageMax(New ComplexUndefinied(5, 10))
        c.StorageMax(New ComplexUndefinied(-5, -10))
        ' The limits follow the imaginary parts, ±10, not the real parts, ±5.
        Assert.Equal(10.0F, c.Max)
        Assert.Equal(-10.0F, c.Min)
    End Sub

    ' Scale (error path): an unset scale reads 0..1; an inverted screen is refused unless allowed.
    <Fact>
    Public Sub ScaleRefusesInvertedScreen()
        Dim sc As New ScaleBasic
        Assert.Equal(1.0F, sc.Max)
        Assert.Equal(0.0F, sc.Min)
        ' A screen whose first argument is below its second counts as inverted and throws unless
        ' AllowScreenInversion is set.
        Assert.Throws(Of SystemException)(Sub() sc.ResetScreen(0, 100))
        sc.AllowScreenInversion = True
        sc.ResetScreen(0, 100)
        Assert.Equal(100.0F, sc.ScreenMin)
    End Sub
End Class
