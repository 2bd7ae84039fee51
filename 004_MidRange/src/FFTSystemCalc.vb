' Computes discrete Fourier transforms of sampled data and reshapes the spectrum into PointC
' arrays. In accepts PointF, Single or PointC arrays, and each FFT overload cuts the input to a
' power-of-two count stored in intSamples. FourierTransform then runs an in-place radix-2
' transform: a bit-reversal copy followed by butterfly stages. OrderToCustom turns the raw real
' and imaginary arrays into magnitude, sine, cosine or two-sided exponential points, and
' intFFTOutputFormat decides both the size of the result in GetPointCArray and its layout.
' DirectRange and InverseRange derive each other through intSamples, and AutoRange lets each FFT
' reset IRange.
Imports CYSANEX.Math
Imports System.Drawing
Imports garviTor

<System.CLSCompliant(True)> _
Partial Public Class FFTSystemCalc

    Inherits ParallelSystemCalc

#Region "Constants"
    ''' <summary>
    ''' Pi2 is the full-turn angle used by CalcFrequency and by every FourierTransform overload.
    ''' </summary>
    Public Const PiSobre2 As Double = 1.5707963267948966  'Math.PI / 2
    Public Const Pi2 As Double = 6.283185307179586        'Math.PI * 2
    Public Const Pi1 As Double = 0.017453292519943295  'Math.PI / 180
    Public Const Pi10 As Double = 0.17453292519943295
    Public Const Neper As Double = 2.718281828459045
    Public Const cteLn10 As Double = 2.302585092994046
    Public Const cteLn2 As Double = 0.6931471805599453
    Public Const cteInvLn2 As Double = 1.4426950408889634
    Public Const cte2Pow63 As Double = 9223372036854775808.0
    Public Const intOverflow As Double = 1.0E+30
    Public Const intInfinitecimal As Double = 1.0E-30
#End Region


#Region "Initialization"

    ''' <summary>
    ''' Passes fn to the base class unchanged.
    ''' </summary>
    Sub New(ByVal fn As ICalcU)
        MyBase.New(fn)
    End Sub

    Protected Overrides Sub Initialize()
        ' Icon(Type, String) loads FFT.ico as a resource embedded in this type's assembly, located
        ' through the type's namespace.
        intIcon = New Icon(Me.GetType(), "FFT.ico")
    End Sub

#End Region

#Region "Variables and Enums"

    ''' <summary>
    ''' Sines, Cosines and Widall carry the same values as Sine, Cosine and NoReOrder, so every
    ''' format comparison treats an alias exactly like its original.
    ''' </summary>
    Public Enum EFFTOutputFormat
        [Module]
        Sine
        Cosine
        Exponential
        NoReOrder
        Sines = Sine
        Cosines = Cosine
        Widall = NoReOrder
    End Enum

    Protected intFFTOutputFormat As EFFTOutputFormat
    Protected intInverseFFT As Boolean
    ''' <summary>
    ''' Count of samples actually transformed. Each FFT overload overwrites it, and the range
    ''' properties, DirectToInverse and the Samples setter all depend on it.
    ''' </summary>
    Protected intSamples As Long
    Protected FRange As RangeF            'ParallelSpace
    Protected IRange As RangeF            'ReciprocalSpace
    ''' <summary>
    ''' When True, every FFT call overwrites IRange with 0 to intSamples. Setting DirectRange or
    ''' InverseRange turns it on.
    ''' </summary>
    Protected intAutoRange As Boolean

#End Region

#Region "Properties"

    Public Property FFTOutputFormat() As EFFTOutputFormat
        Get
            Return intFFTOutputFormat
        End Get
        Set(ByVal Value As EFFTOutputFormat)
            intFFTOutputFormat = Value
        End Set
    End Property

    Public Property InverseTransform() As Boolean
        Get
            Return intInverseFFT
        End Get
        Set(ByVal Value As Boolean)
            intInverseFFT = Value
        End Set
    End Property

    Public Property Samples() As Long
        Get
            Return intSamples
        End Get
        Set(ByVal Value As Long)
            'This clause is important in order to have automatic processing based on FFT input value in the system algorithm
            'In order to perform a good and valid FFT, data must be power of 2
            If IsPowerOfTwo(Value) Then
                intSamples = Value
            Else
                ' IsPowerOfTwo rejects 0 and 1, so those values also take this branch. When
                ' MessageManager.Send returns True, Stop suspends execution as a breakpoint would;
                ' otherwise the adjusted count simply stands.
                intSamples = PreviousPowerOfTwo(Value + 1)
                If MessageManager.Send(Me, New MessageEventArgs("Samples was changed to be power of 2 : " + CStr(intSamples), MessageEventArgs.EMessageType.EWarning)) Then
                    Stop
                End If
            End If
        End Set
    End Property

    Public Property DirectRange() As RangeF
        Get
            Return FRange
        End Get
        Set(ByVal value As RangeF)
            ' IRange is recomputed only when the range differs, spanning intSamples times dx. With
            ' 1024 samples and dx 0.5, IRange becomes 0 to 512, or -512 to 512 for Exponential. If
            ' intSamples is still 0, the span is 0.
            If FRange <> value Then
                FRange = value
                If intFFTOutputFormat = EFFTOutputFormat.Exponential Then
                    IRange.Min = -intSamples * FRange.dx
                    IRange.Max = intSamples * FRange.dx
                Else
                    IRange.Min = 0
                    IRange.Max = intSamples * FRange.dx
                End If
            End If
            ' Set even when the range is unchanged, so the next FFT overwrites IRange with 0 to
            ' intSamples and replaces the span computed above.
            intAutoRange = True
        End Set
    End Property

    Public Property InverseRange() As RangeF
        Get
            Return IRange
        End Get
        Set(ByVal value As RangeF)
            If (IRange <> value) Then
                IRange = value
                ' FRange is rebuilt to start at 0 and end at IRange's dx divided by the sample
                ' count.
                FRange.Min = 0
                FRange.Max = IRange.dx / intSamples
            End If
            intAutoRange = True
        End Set
    End Property

    Public Property AutoRange() As Boolean
        Get
            Return intAutoRange
        End Get
        Set(ByVal value As Boolean)
            intAutoRange = value
        End Set
    End Property

#End Region

#Region "Event Functions"

    ''' <summary>
    ''' Type checks run in the order PointF, Single, PointC. The transform result goes to the
    ''' inherited intdata before DataChanged is raised. Any other type, Nothing included, reports an
    ''' error and returns the default False without touching intdata.
    ''' </summary>
    Public Overrides Function [In](ByVal o As Object) As Boolean
        If TypeOf o Is PointF() Then
            intdata = FFT(CType(o, System.Drawing.PointF()))
        ElseIf TypeOf o Is Single() Then
            intdata = FFT(CType(o, System.Single()))
        ElseIf TypeOf o Is CYSANEX.Math.PointC() Then
            intdata = FFT(CType(o, CYSANEX.Math.PointC()))
        Else
            NotifieErrorType()
            Exit Function
        End If
        RaiseDataChanged(Me, New EventArgs)
        Return True
    End Function

#End Region

#Region "Errors Function"

    Private Sub NotifieErrorType()
        ' When Send returns True, Stop suspends execution like a breakpoint.
        If MessageManager.Send(Me, New MessageEventArgs("Unsuported Input Type", MessageEventArgs.EMessageType.EError)) Then
            Stop
        End If
    End Sub

#End Region

#Region "Class Functions"

    ''' <summary>
    ''' Returns the position of the lowest set bit among bits 0 to 62. For a power of two this
    ''' is its base-2 logarithm, so 1024 gives 10. When none of those bits is set, the result
    ''' stays 0.
    ''' </summary>
    Public Shared Function NumberOfBitsNeeded(ByVal PowerOfTwo As Long) As Byte
        Dim i As Byte

        For i = 0 To 62
            If (PowerOfTwo And CLng(Math.Pow(2, i))) <> 0 Then
                NumberOfBitsNeeded = i
                Exit Function
            End If
        Next i

    End Function

    ''' <summary>
    ''' X And (X - 1) clears the lowest set bit and leaves 0 only when exactly one bit was set. So 8
    ''' And 7 = 0 gives True, while 12 And 11 = 8 leaves the default False. Values below 2 are
    ''' rejected first, 1 included.
    ''' </summary>
    Public Shared Function IsPowerOfTwo(ByVal X As Long) As Boolean

        If (X < 2) Then
            IsPowerOfTwo = False
            Exit Function
        End If
        If ((X And (X - 1)) = 0) Then
            IsPowerOfTwo = True
        End If

    End Function

    ''' <summary>
    ''' Shifts the low NumBits bits of Index out at the bottom and into Rev in reverse order, so
    ''' bits above NumBits are ignored. Index 6 (110) with 3 bits gives 3 (011).
    ''' </summary>
    Public Shared Function ReverseBits(ByVal Index As Long, ByVal NumBits As Byte) As Long

        Dim i As Byte
        Dim Rev As Long

        For i = 0 To NumBits - 1
            Rev = (Rev * 2) Or (Index And 1)
            Index = Index \ 2
        Next i
        ReverseBits = Rev

    End Function

    ''' <summary>
    ''' Maps a bin index to a signed frequency in cycles per sample. With 8 samples, index 3 gives
    ''' 0.375 and index 4 gives 0.5. Index 6 wraps to the negative half and gives -0.25, and index 8
    ''' or above gives 0.
    ''' </summary>
    Public Shared Function FrequencyOfIndex(ByVal NumberOfSamples As Long, ByVal Index As Long) As Double

        If Index >= NumberOfSamples Then
            FrequencyOfIndex = 0
        ElseIf Index <= NumberOfSamples / 2 Then
            FrequencyOfIndex = CDbl(Index) / CDbl(NumberOfSamples)
        Else 'Index > NumberOfSamples / 2
            FrequencyOfIndex = -(CDbl(NumberOfSamples - Index) / CDbl(NumberOfSamples))
        End If

    End Function

    'see Numerical Recipes in C, Second Edition, estimating Fourier transforms pg. 514
    Public Shared Sub CalcFrequency(ByVal NumberOfSamples As Long, ByVal FrequencyIndex As Long, _
                        ByVal RealIn() As Double, ByVal ImagIn() As Double, _
                        ByRef RealOut As Double, ByRef ImagOut As Double)

        Dim ArgumentStep As Double
        Dim Coefficient As Double
        Dim OldSinForArgumentStep As Double
        Dim SinForArgumentStep As Double
        Dim NewSinForArgumentStep As Double
        Dim OldCosForArgumentStep As Double
        Dim CosForArgumentStep As Double
        Dim NewCosForArgumentStep As Double
        Dim i As Long

        ' Evaluates a single transform bin directly in O(N), adding the sum of x(i) times
        ' e^(-j·i·θ), with θ = 2π·FrequencyIndex/N, into RealOut and ImagOut. Because the sums
        ' accumulate onto the incoming values, the caller must zero both first.
        ArgumentStep = Pi2 * FrequencyIndex / NumberOfSamples
        ' Seeds the recurrence sin(n·a) = 2·cos(a)·sin((n-1)·a) - sin((n-2)·a), and its cosine
        ' twin, with the angles -2θ and -θ. The first pass then yields angle 0 and pass i yields
        ' -i·θ, with no Sin or Cos calls inside the loop.
        OldSinForArgumentStep = Math.Sin(-2 * ArgumentStep)
        SinForArgumentStep = Math.Sin(-ArgumentStep)
        OldCosForArgumentStep = Math.Cos(-2 * ArgumentStep)
        CosForArgumentStep = Math.Cos(-ArgumentStep)
        Coefficient = 2 * CosForArgumentStep
        For i = 0 To NumberOfSamples - 1
            NewSinForArgumentStep = Coefficient * SinForArgumentStep - OldSinForArgumentStep
            OldSinForArgumentStep = SinForArgumentStep
            SinForArgumentStep = NewSinForArgumentStep
            NewCosForArgumentStep = Coefficient * CosForArgumentStep - OldCosForArgumentStep
            OldCosForArgumentStep = CosForArgumentStep
            CosForArgumentStep = NewCosForArgumentStep
            ' With c = cos(iθ) and s = -sin(iθ), these two lines add the real and imaginary parts
            ' of (RealIn + j·ImagIn)·(c + j·s).
            RealOut = RealOut + RealIn(i) * NewCosForArgumentStep - ImagIn(i) * NewSinForArgumentStep
            ImagOut = ImagOut + ImagIn(i) * NewCosForArgumentStep + RealIn(i) * NewSinForArgumentStep
        Next i
    End Sub

    ''' <summary>
    ''' Converts an index to a position on the direct axis. Index 10 with FRange.Min 2 and dx 0.5
    ''' gives 7.
    ''' </summary>
    Public Function InverseToDirect(ByVal s As Single) As Single
        Return FRange.Min + s * FRange.dx
    End Function

    ''' <summary>
    ''' Scales a value by IRange.dx over the sample count. intSamples must be nonzero for a finite
    ''' result.
    ''' </summary>
    Public Function DirectToInverse(ByVal s As Single) As Single
        Return s * IRange.dx / intSamples
    End Function

    Public Sub OrderToCustom(ByVal Ro As Single(), ByVal Io As Single())
        Dim PCData() As PointC

        ' TypeOf is False for Nothing, so a null array reaches the error branch here. Arrays of
        ' different lengths are rejected next.
        If (Not TypeOf Ro Is Single()) OrElse (Not TypeOf Io Is Single()) Then
            NotifieErrorType()
        ElseIf Ro.GetUpperBound(0) <> Io.GetUpperBound(0) Then
            NotifieErrorType()
        Else
            ' The result array is sized from the current format through GetPointCArray, filled,
            ' and stored as intdata before DataChanged is raised.
            PCData = GetPointCArray(Ro.Length)
            Me.OrderToCustom(PCData, Ro, Io, intFFTOutputFormat)
            intdata = PCData
            RaiseDataChanged(Me, New EventArgs)
        End If

    End Sub

    ''' <summary>
    ''' Fills PC from the transform Ro + j*Io of N = Ro.Length samples in the given format; the
    ''' abscissa is the harmonic index. One-sided formats double every term but the first.
    ''' </summary>
    Public Sub OrderToCustom(ByVal PC() As PointC, ByVal Ro() As Single, ByVal Io() As Single, ByVal Format As EFFTOutputFormat)
        ' N is the transform length. Every layout except the raw one divides by it, so the points
        ' are scaled rather than raw sums.
        Dim N As Integer = Ro.Length
        Dim k, i As Integer
        Dim m As Double

        For i = 0 To PC.GetUpperBound(0)
            k = i
            m = If(i = 0, 1.0, 2.0)
            If Format = EFFTOutputFormat.Module Then
                PC(i) = New PointC(m * Math.Sqrt(CDbl(Ro(k)) * Ro(k) + CDbl(Io(k)) * Io(k)) / N, 0, k)
            ElseIf Format = EFFTOutputFormat.Sine Then
                PC(i) = New PointC(0, m * Io(k) / N, k)
            ElseIf Format = EFFTOutputFormat.Cosine Then
                PC(i) = New PointC(m * Ro(k) / N, 0, k)
            ElseIf Format = EFFTOutputFormat.Exponential Then
                ' Centres the index so the array runs from negative to positive harmonics. With N
                ' = 8 and 7 points, i = 0 gives k = -3, read from slot 5, and i = 6 gives k = 3.
                ' Adding N before Mod keeps the slot non-negative.
                k = i - (N \ 2 - 1)
                PC(i) = New PointC(Ro((k + N) Mod N) / N, Io((k + N) Mod N) / N, k)
            Else
                ' NoReOrder and its alias copy the values without dividing by N or doubling, with
                ' k as the abscissa.
                PC(i) = New PointC(Ro(k), Io(k), k)
            End If
        Next i
    End Sub

    'see Numerical Recipes in C, Second Edition, Danielson-Lanczos section pg. 504
    Public Shared Sub FourierTransform(ByVal NumSamples As Long, ByVal RealIn() As Double, ByVal ImageIn() As Double, ByVal RealOut() As Double, ByVal ImagOut() As Double, ByVal intInverseFFT As Boolean)

        Dim AngularNumerator As Double
        Dim TrigonometricRecurrenceFactor As Double
        Dim AngleIncrement As Double
        Dim WR As Double
        Dim WI As Double
        Dim WPI As Double
        Dim WTemp As Double
        Dim TR As Double
        Dim TI As Double
        Dim i As Long
        Dim Index As Long
        Dim K As Long
        Dim BlockEnd As Long
        Dim BlockSize As Long
        Dim J As Long
        Dim NumBits As Byte

        ' The sign sets the twiddle direction. W turns by AngularNumerator/BlockSize per
        ' butterfly, so the forward pass multiplies by e^(+j·2π·i/BlockSize) and the inverse by
        ' e^(-j·2π·i/BlockSize).
        If intInverseFFT Then
            AngularNumerator = -Pi2
        Else
            AngularNumerator = Pi2
        End If

        ' A length that is not a power of two of at least 2 shows a message box and returns with
        ' the output arrays untouched.
        If Not IsPowerOfTwo(NumSamples) Or (NumSamples < 2) Then
            MsgBox("Error in procedure Fourier:" + vbNewLine + " NumSamples is " _
                   + CStr(NumSamples) + ", which is not a positive integer power of two.", , _
                "Error!")
            Exit Sub
        End If

        NumBits = NumberOfBitsNeeded(NumSamples)

        'do the bit reversal
        For i = 0 To NumSamples - 1
            ' Copies each input into its bit-reversed slot so the stages below can combine
            ' neighbours in place. With 8 samples, input 1 lands in slot 4 and input 3 in slot 6.
            ' The input arrays are only read, and the output arrays need at least NumSamples
            ' elements.
            Index = ReverseBits(i, NumBits)
            RealOut(Index) = RealIn(i)
            ImagOut(Index) = ImageIn(i)
        Next i

        ' BlockEnd is always half of BlockSize. Stages use blocks of 2, 4, and so on up to
        ' NumSamples, so 8 samples take three stages.
        BlockEnd = 1
        BlockSize = 2

        While BlockSize <= NumSamples

            AngleIncrement = AngularNumerator / BlockSize

            ' Together with the next line this gives 2·sin²(δ/2), which equals 1 - cos δ but keeps
            ' precision when δ is small in large blocks.
            TrigonometricRecurrenceFactor = Math.Sin(0.5 * AngleIncrement)
            TrigonometricRecurrenceFactor = 2.0 * TrigonometricRecurrenceFactor * TrigonometricRecurrenceFactor

            WPI = Math.Sin(AngleIncrement)

            J = 0

            ' Each pass handles one block starting at J and restarts the twiddle at 1.
            While J < NumSamples    'Case Odd Multiple of Half

                WR = 1.0
                WI = 0.0
                Index = J

                For i = 0 To BlockEnd - 1

                    K = Index + BlockEnd
                    ' Butterfly: T = W·X(K), then X(K) = X(Index) - T and X(Index) = X(Index) + T.
                    ' X(K) is written first so both results use the old X(Index).
                    TR = WR * RealOut(K) - WI * ImagOut(K)
                    TI = WI * RealOut(K) + WR * ImagOut(K)

                    RealOut(K) = RealOut(Index) - TR
                    ImagOut(K) = ImagOut(Index) - TI
                    RealOut(Index) = RealOut(Index) + TR
                    ImagOut(Index) = ImagOut(Index) + TI

                    ' Rotates W by δ without trigonometric calls: WR becomes WR·cos δ - WI·sin δ
                    ' and WI becomes WI·cos δ + WR·sin δ, with cos δ = 1 - factor. WTemp holds the
                    ' change to WR so that WI is updated from the old WR.
                    WTemp = TrigonometricRecurrenceFactor * WR + WPI * WI
                    WI -= TrigonometricRecurrenceFactor * WI - WPI * WR
                    WR -= WTemp
                    Index = Index + 1

                Next i

                J = J + BlockSize

            End While

            BlockEnd = BlockSize
            BlockSize = BlockSize * 2

        End While

        ' Only the inverse is divided by NumSamples, so a forward pass followed by an inverse pass
        ' returns the original input.
        If intInverseFFT Then
            'normalize by the number of samples when doing the inverse FFT
            For i = 0 To NumSamples - 1
                RealOut(i) = RealOut(i) / NumSamples
                ImagOut(i) = ImagOut(i) / NumSamples
            Next i
        End If

    End Sub

    ''' <summary>
    ''' Same algorithm as the Double-array overload, reading and writing the Real and Imaginary
    ''' members of each element. fOut must already hold NumSamples elements.
    ''' </summary>
    Public Shared Sub FourierTransform(ByVal NumSamples As Long, ByVal fIn() As ComplexUndefinied, ByVal fOut() As ComplexUndefinied, ByVal intInverseFFT As Boolean)

        Dim AngularNumerator As Double
        Dim TrigonometricRecurrenceFactor As Double
        Dim AngleIncrement As Double
        Dim WR As Double
        Dim WI As Double
        Dim WPI As Double
        Dim WTemp As Double
        Dim TR As Double
        Dim TI As Double
        Dim i As Long
        Dim Index As Long
        Dim K As Long
        Dim BlockEnd As Long
        Dim BlockSize As Long
        Dim J As Long
        Dim NumBits As Byte

        If intInverseFFT Then
            AngularNumerator = -Pi2
        Else
            AngularNumerator = Pi2
        End If

        If Not IsPowerOfTwo(NumSamples) Or (NumSamples < 2) Then
            MsgBox("Error in procedure Fourier:" + vbNewLine + " NumSamples is " _
                   + CStr(NumSamples) + ", which is not a positive integer power of two.", , _
                "Error!")
            Exit Sub
        End If

        NumBits = NumberOfBitsNeeded(NumSamples)

        'do the bit reversal
        For i = 0 To NumSamples - 1
            Index = ReverseBits(i, NumBits)
            fOut(Index).Real = fIn(i).Real
            fOut(Index).Imaginary = fIn(i).Imaginary
        Next i

        BlockEnd = 1
        BlockSize = 2

        While BlockSize <= NumSamples

            AngleIncrement = AngularNumerator / BlockSize

            TrigonometricRecurrenceFactor = Math.Sin(0.5 * AngleIncrement)
            TrigonometricRecurrenceFactor = 2.0 * TrigonometricRecurrenceFactor * TrigonometricRecurrenceFactor

            WPI = Math.Sin(AngleIncrement)

            J = 0

            While J < NumSamples    'Case Odd Multiple of Half

                WR = 1.0
                WI = 0.0
                Index = J

                For i = 0 To BlockEnd - 1

                    K = Index + BlockEnd
                    TR = WR * fOut(K).Real - WI * fOut(K).Imaginary
                    TI = WI * fOut(K).Real + WR * fOut(K).Imaginary

                    fOut(K).Real = fOut(Index).Real - TR
                    fOut(K).Imaginary = fOut(Index).Imaginary - TI
                    fOut(Index).Real = fOut(Index).Real + TR
                    fOut(Index).Imaginary = fOut(Index).Imaginary + TI

                    WTemp = TrigonometricRecurrenceFactor * WR + WPI * WI
                    WI -= TrigonometricRecurrenceFactor * WI - WPI * WR
                    WR -= WTemp
                    Index = Index + 1

                Next i

                J = J + BlockSize

            End While

            BlockEnd = BlockSize
            BlockSize = BlockSize * 2

        End While

        If intInverseFFT Then
            'normalize by the number of samples when doing the inverse FFT
            For i = 0 To NumSamples - 1
                fOut(i).Real = fOut(i).Real / NumSamples
                fOut(i).Imaginary = fOut(i).Imaginary / NumSamples
            Next i
        End If

    End Sub

    ''' <summary>
    ''' This overload is the one every FFT method calls. Butterflies are computed in Double, but
    ''' each result is rounded back to Single, so rounding accumulates over the log2(NumSamples)
    ''' stages.
    ''' </summary>
    Public Shared Sub FourierTransform(ByVal NumSamples As Long, ByVal RealIn() As Single, ByVal ImageIn() As Single, ByVal RealOut() As Single, ByVal ImagOut() As Single, ByVal intInverseFFT As Boolean)

        Dim AngularNumerator As Double
        Dim TrigonometricRecurrenceFactor As Double
        Dim AngleIncrement As Double
        Dim WR As Double
        Dim WI As Double
        Dim WPI As Double
        Dim WTemp As Double
        Dim TR As Double
        Dim TI As Double
        Dim i As Long
        Dim Index As Long
        Dim K As Long
        Dim BlockEnd As Long
        Dim BlockSize As Long
        Dim J As Long
        Dim NumBits As Long

        If intInverseFFT Then
            AngularNumerator = -Pi2
        Else
            AngularNumerator = Pi2
        End If

        If Not IsPowerOfTwo(NumSamples) Or (NumSamples < 2) Then
            MsgBox("Error in procedure Fourier:" + vbNewLine + " NumSamples is " _
                   + CStr(NumSamples) + ", which is not a positive integer power of two.", , _
                "Error!")
            Exit Sub
        End If

        ' The bit count is at most 62, so the CByte below cannot overflow.
        NumBits = NumberOfBitsNeeded(NumSamples)

        'do the bit reversal
        For i = 0 To NumSamples - 1
            Index = ReverseBits(i, CByte(NumBits))
            RealOut(Index) = RealIn(i)
            ImagOut(Index) = ImageIn(i)
        Next i

        BlockEnd = 1
        BlockSize = 2

        While BlockSize <= NumSamples

            AngleIncrement = AngularNumerator / BlockSize

            TrigonometricRecurrenceFactor = Math.Sin(0.5 * AngleIncrement)
            TrigonometricRecurrenceFactor = 2.0 * TrigonometricRecurrenceFactor * TrigonometricRecurrenceFactor

            WPI = Math.Sin(AngleIncrement)

            J = 0

            While J < NumSamples    'Case Odd Multiple of Half

                WR = 1.0
                WI = 0.0
                Index = J

                For i = 0 To BlockEnd - 1

                    K = Index + BlockEnd
                    TR = WR * RealOut(K) - WI * ImagOut(K)
                    TI = WI * RealOut(K) + WR * ImagOut(K)

                    RealOut(K) = CSng(RealOut(Index) - TR)
                    ImagOut(K) = CSng(ImagOut(Index) - TI)
                    RealOut(Index) = CSng(RealOut(Index) + TR)
                    ImagOut(Index) = CSng(ImagOut(Index) + TI)

                    WTemp = TrigonometricRecurrenceFactor * WR + WPI * WI
                    WI -= TrigonometricRecurrenceFactor * WI - WPI * WR
                    WR -= WTemp
                    Index = Index + 1

                Next i

                J = J + BlockSize

            End While

            BlockEnd = BlockSize
            BlockSize = BlockSize * 2

        End While

        If intInverseFFT Then
            'normalize by the number of samples when doing the inverse FFT
            For i = 0 To NumSamples - 1
                RealOut(i) = CSng(RealOut(i) / NumSamples)
                ImagOut(i) = CSng(ImagOut(i) / NumSamples)
            Next i
        End If

    End Sub

#Region "GetPointC"

    ''' <summary>
    ''' Exponential gives N - 1 points, 7 for 8 samples, holding harmonics -(N/2 - 1) to N/2 - 1.
    ''' Every other format gives N/2 points for harmonics 0 to N/2 - 1, so N is expected to be the
    ''' sample count.
    ''' </summary>
    Public Function GetPointCArray(ByVal N As Integer) As PointC()
        If intFFTOutputFormat = EFFTOutputFormat.Exponential Then       'Single side
            Return New PointC((N - 2)) {}
        Else
            Return New PointC(CInt(N / 2 - 1)) {}        'Midrange side
        End If
    End Function

#End Region

#Region "Data Generating Algorithm"

    ''' <summary>
    ''' Transforms real samples. A length that is not a power of two is cut with ReDim Preserve,
    ''' which builds a new array bound only to the local parameter, so the caller's array keeps its
    ''' length.
    ''' </summary>
    Public Function FFT(ByVal s() As Single) As Array

        Dim Imag() As Single
        Dim NewI() As Single
        Dim NewS() As Single
        Dim ntot As Integer = s.GetUpperBound(0)

        intSamples = ntot + 1

        If Not IsPowerOfTwo(intSamples) Then
            intSamples = PreviousPowerOfTwo(intSamples)
            ntot = CInt(intSamples - 1)
            ReDim Preserve s(ntot)
        End If

        If intAutoRange Then
            IRange.Min = 0
            IRange.Max = intSamples
        End If

        ' Imag is all zeros from ReDim, so the input is purely real.
        ReDim NewS(ntot), Imag(ntot), NewI(ntot)
        If intFFTOutputFormat = EFFTOutputFormat.Exponential Then       'Single side
            ReDim pcdata(ntot - 1)
        Else
            ' Half the samples: 4 elements for 8 samples.
            pcdata = GetPointCArray(CInt(intSamples))            'Midrange side
        End If

        FourierTransform(intSamples, s, Imag, NewS, NewI, intInverseFFT)

        ' NoReOrder returns the raw real and imaginary Single arrays as a two-element Object
        ' array. Every other format returns pcdata, which is freshly allocated on each call, so an
        ' earlier result is not overwritten by the next call.
        If intFFTOutputFormat = EFFTOutputFormat.NoReOrder Then
            Return New Object() {NewS, NewI}
        Else
            Me.OrderToCustom(pcdata, NewS, NewI, intFFTOutputFormat)
            Return pcdata
        End If

    End Function

    ''' <summary>
    ''' Only each point's Y becomes the real part; X is ignored and the imaginary part is zero.
    ''' After that copy it follows the same path as the Single overload.
    ''' </summary>
    Public Function FFT(ByVal p() As PointF) As Array
        Dim Real() As Single
        Dim Imag() As Single
        Dim NewS() As Single
        Dim NewI() As Single
        Dim i As Integer
        Dim ntot As Integer = p.GetUpperBound(0)

        intSamples = ntot + 1
        If Not IsPowerOfTwo(intSamples) Then
            intSamples = PreviousPowerOfTwo(intSamples)
            ntot = CInt(intSamples - 1)
            ReDim Preserve p(ntot)
        End If

        If intAutoRange Then
            IRange.Min = 0
            IRange.Max = intSamples
        End If

        ReDim Real(ntot), Imag(ntot)
        For i = 0 To ntot
            Real(i) = p(i).Y
            Imag(i) = 0
        Next i

        ReDim NewS(ntot), NewI(ntot)
        If intFFTOutputFormat = EFFTOutputFormat.Exponential Then       'Single side
            ReDim pcdata(ntot - 1)
        Else    'Midrange side
            pcdata = GetPointCArray(CInt(intSamples))
        End If

        FourierTransform(intSamples, Real, Imag, NewS, NewI, intInverseFFT)

        If intFFTOutputFormat = EFFTOutputFormat.NoReOrder Then
            Return New Object() {NewS, NewI}
        Else
            Me.OrderToCustom(pcdata, NewS, NewI, intFFTOutputFormat)
            Return pcdata
        End If

    End Function

    ''' <summary>
    ''' Result array of the latest FFT call, shared by the three overloads. Each call assigns a new
    ''' array before filling it.
    ''' </summary>
    Dim pcdata As PointC()

    ''' <summary>
    ''' Transforms complex samples using both parts. Unlike the other overloads the input is not
    ''' resized: the copy loop reads only the first intSamples points, so any points beyond that
    ''' count are dropped.
    ''' </summary>
    Public Function FFT(ByVal PC() As PointC) As Array
        Dim Real() As Single
        Dim Imag() As Single
        Dim NewS() As Single
        Dim NewI() As Single
        Dim k As Integer
        Dim ntot As Integer = PC.GetUpperBound(0)
        intSamples = ntot + 1

        If Not IsPowerOfTwo(intSamples) Then
            intSamples = PreviousPowerOfTwo(intSamples)
            ntot = CInt(intSamples - 1)
        End If

        If intAutoRange Then
            IRange.Min = 0
            IRange.Max = intSamples
        End If

        ReDim Real(ntot), Imag(ntot)
        For k = 0 To ntot
            Real(k) = CSng(PC(k).Real)
            Imag(k) = CSng(PC(k).Imaginary)
        Next k
        ReDim NewS(ntot), NewI(ntot)
        If intFFTOutputFormat = EFFTOutputFormat.Exponential Then       'Single side
            ReDim pcdata(ntot - 1)
        Else    'Midrange side
            pcdata = GetPointCArray(CInt(intSamples))
        End If

        FourierTransform(intSamples, Real, Imag, NewS, NewI, intInverseFFT)

        If intFFTOutputFormat = EFFTOutputFormat.NoReOrder Then
            Return New Object() {NewS, NewI}
        Else
            Me.OrderToCustom(pcdata, NewS, NewI, intFFTOutputFormat)
            Return pcdata
        End If
    End Function
#End Region

#End Region

End Class
