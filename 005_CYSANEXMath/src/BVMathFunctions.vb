' Provides real and complex numeric helpers. It covers finite-difference derivatives, trapezoid
' and Simpson integrals over ICalcS or ICalcU callbacks, complex elementary functions built on
' ComplexUndefinied and its Real/Imaginary and Module/Angle/Polar views, angle reduction, decibel
' and 1-2-5 scale rounding, Gauss-Jordan elimination and power-of-two bounds. Singular points are
' reported by returning intOverflow or its negative instead of throwing, and often also by setting
' the shared PointResult or BlnError. Nothing here resets those two fields, so read them straight
' after the call you care about. intDX and intDY are shared step sizes that ComplexIntegral and
' ComplexDerivade overwrite, which changes the default step of later Derivade calls. Combinatory,
' GammaLn, vbFactLn, Factorial, Power(Z) and gaussj are instance methods and need an object.
Imports System.Drawing
Imports garviTor
Imports garviTor.MessageManager
Public NotInheritable Class BVMathFunctions
	Public Const PiSobre2 As Double = 0.5 * System.Math.PI
	Public Const Pi2 As Double = 2 * System.Math.PI
	Public Const Pi1 As Double = System.Math.PI / 180
	Public Const Pi10 As Double = 0.17453292519943295
	Public Const Neper As Double = System.Math.E
	Public Const cteLn10 As Double = 2.302585092994046
	Public Const cteLn2 As Double = 0.6931471805599453
	Public Const cteInvLn2 As Double = 1.4426950408889634
	Public Const cte2Pow63 As Double = 9.223372036854776E+18
	''' <summary>
	''' Sentinel used instead of infinity by Tan, Inverse, Exp, Ln and the other guarded functions,
	''' so callers compare results against this value.
	''' </summary>
	Public Const intOverflow As Double = 1.0E+30
	''' <summary>
	''' Threshold below which Ln treats a part of its argument as zero.
	''' </summary>
	Public Const intInfinitecimal As Double = 1.0E-30

#Region " Inc and MOD utilities "
	''' <summary>
	''' Default step for Derivade, shared by every caller; the complex integral and derivative
	''' overwrite it on each call.
	''' </summary>
	Protected Shared intDX As Double = 0.00000001
	Protected Shared intDY As Double = 0.00000001
	''' <summary>
	''' Fraction of |z| used as the step by ComplexIntegral and ComplexDerivade, and the absolute
	''' step when |z| is exactly zero.
	''' </summary>
	Protected Shared intModPercent As Single = 0.0001
#End Region

	''' <summary>
	''' Last error category recorded by Angle, DeciBell and the power-of-two functions; it is only
	''' ever set, so reset it to ENone before a call whose outcome you want to test.
	''' </summary>
	Public Shared BlnError As TypeOfError = TypeOfError.ENone
	''' <summary>
	''' Last special-point marker (overflow, 0^0, angle of zero) set by the complex functions; like
	''' BlnError it is never cleared here.
	''' </summary>
	Public Shared PointResult As PointDescriptor = PointDescriptor.pNormal

	''' <summary>
	''' Shares intDX with IncrementX, so setting either changes the Derivade default step; zero or
	''' negative values throw and leave the step unchanged.
	''' </summary>
	Public Shared Property DefaultIncrement() As Double
		Get
			Return intDX
		End Get
		Set(ByVal Value As Double)
			If Value > 0 Then
				intDX = Value
			Else
				Throw New Exception("Invalid Value for a increment")
			End If
		End Set
	End Property
	Public Shared Property IncrementX() As Double
		Get
			Return intDX
		End Get
		Set(ByVal Value As Double)
			If Value > 0 Then
				intDX = Value
			Else
				Throw New Exception("Invalid Value for a increment")
			End If
		End Set
	End Property
	''' <summary>
	''' Within this class intDY is read only by ComplexDerivade, which recomputes it from intDX
	''' before use.
	''' </summary>
	Public Shared Property IncrementY() As Double
		Get
			Return intDY
		End Get
		Set(ByVal Value As Double)
			If Value > 0 Then
				intDY = Value
			Else
				Throw New Exception("Invalid Value for a increment")
			End If
		End Set
	End Property

	''' <summary>
	''' Result depends on the current shared intDX, including any value left by the last
	''' ComplexIntegral or ComplexDerivade call.
	''' </summary>
	Public Overloads Shared Function Derivade(ByVal X1 As Double, ByVal c As ICalcS) As Double
		Return Derivade(X1, intDX, c)
	End Function

	''' <summary>
	''' Central difference (f(x+dx) - f(x-dx)) / 2dx, costing two Calc calls. Example: f(x)=x^2,
	''' X1=3, dx=0.1 gives (9.61 - 8.41)/0.2 = 6. dx must be nonzero.
	''' </summary>
	Public Overloads Shared Function Derivade(ByVal X1 As Double, ByVal dx As Double, ByVal c As ICalcS) As Double
		Dim Y0 As Double = c.Calc(X1 - dx)
		Dim Y2 As Double = c.Calc(X1 + dx)
		Return 0.5 * (Y2 - Y0) / dx
	End Function

	''' <summary>
	''' Composite trapezoid rule over n equal strips, laid out from B up to A, so only A &gt; B
	''' produces a value; A &lt;= B returns 0. Interior points are i = 1 to n-1 with an Integer
	''' counter, so a fractional n is rounded by VB. Example: f(x)=x, A=2, B=0, n=2 gives delta 1
	''' and sumY = f(1) = 1, so the result is 0.5*1*(2+0+2) = 2.
	''' </summary>
	Public Shared Function Integral(ByVal A As Double, ByVal B As Double, ByVal n As Double, ByVal c As ICalcS) As Double
		Dim sumY As Double = 0
		Dim intDeltaX As Double
		Dim i As Integer

		If A > B Then
			intDeltaX = (A - B) / n

			For i = 1 To (n - 1)
				sumY = sumY + c.Calc(B + i * intDeltaX)
			Next

			Return 0.5 * intDeltaX * (c.Calc(A) + c.Calc(B) + 2 * sumY)
		Else
			Return 0
		End If

	End Function

	''' <summary>
	''' Composite Simpson rule: the endpoints weigh 1, odd interior points 4 and even interior
	''' points 2, all times h/3; the weights pair up only for even N. Example: f(x)=x^2 on [0,2]
	''' with N=2 gives h=1, ends 0+4, odd f(1)=1, so (4 + 0 + 4)/3 = 8/3. b &lt; a yields a negated
	''' result through a negative h.
	''' </summary>
	Public Shared Function IntSimpson(ByVal a As Double, ByVal b As Double, ByVal N As Integer, ByVal c As ICalcS) As Double
		Dim h As Double = (b - a) / N
		Dim k As Integer
		Dim xk As Double

		Dim primero As Double = c.Calc(a) + c.Calc(b)

		Dim par As Double = 0
		Dim inpar As Double = 0

		For k = 1 To N - 1
			xk = a + k * h
			If (k Mod 2) = 0 Then
				par += c.Calc(xk)
			Else
				inpar += c.Calc(xk)
			End If
		Next

		Return h * (primero + 2 * par + 4 * inpar) / 3

	End Function

	''' <summary>
	''' Trapezoid term for one straight step of a complex contour: the mean of f at both ends times
	''' (z2 - z1).
	''' </summary>
	Public Shared Function ComplexDifferencialArea(ByVal z1 As ComplexUndefinied, ByVal z2 As ComplexUndefinied, ByVal calcObj As ICalcU) As ComplexUndefinied
		Dim sub1, sub2, toSub As ComplexUndefinied

		sub1 = calcObj.Calc(z1)
		sub2 = calcObj.Calc(z2)

		' Halving each part of the sum gives (f(z1) + f(z2)) / 2.
		toSub = sub2 + sub1
		toSub.Real *= 0.5
		toSub.Imaginary *= 0.5

		Return Product(toSub, [Sub](z2, z1))
	End Function

	''' <summary>
	''' Sets the step dx to intModPercent of |z1| and returns the trapezoid area over the horizontal
	''' segment z1-dx to z1+dx, which approximates f(z1)*2dx. Example: z1 = 3+4i gives |z1| = 5 and
	''' dx = 0.0005, so the segment is 0.001 wide. The shared intDX and intDY keep the new step
	''' after the call.
	''' </summary>
	Public Shared Function ComplexIntegral(ByVal z1 As ComplexUndefinied, ByVal calcObj As ICalcU) As ComplexUndefinied
		Dim sub1, sub2, toSub As ComplexUndefinied


		' A nonzero Double module converts to True; only a module of exactly 0 takes the fixed
		' fallback step.
		If z1.Module Then
			intDX = z1.Module * intModPercent
		Else
			intDX = intModPercent
		End If
		intDY = intDX

		With calcObj
			sub1 = .Calc(New ComplexUndefinied(z1.Real - intDX, z1.Imaginary))
			sub2 = .Calc(New ComplexUndefinied(z1.Real + intDX, z1.Imaginary))
		End With
		toSub = [Sub](sub2, sub1)

		Return ComplexDifferencialArea(New ComplexUndefinied(z1.Real - intDX, z1.Imaginary), New ComplexUndefinied(z1.Real + intDX, z1.Imaginary), calcObj)
	End Function

	''' <summary>
	''' Central difference along the diagonal h = dx + i*dx: (f(z1+h) - f(z1-h)) / 2h, which equals
	''' the complex derivative for analytic functions. The step rule and the overwriting of the
	''' shared steps are the same as in ComplexIntegral.
	''' </summary>
	Public Shared Function ComplexDerivade(ByVal z1 As ComplexUndefinied, ByVal calcObj As OperDelegateUU) As ComplexUndefinied
		Dim sub1, sub2, toSub As ComplexUndefinied


		If z1.Module Then
			intDX = z1.Module * intModPercent
		Else
			intDX = intModPercent
		End If
		intDY = intDX

		With calcObj
			sub1 = .Invoke(New ComplexUndefinied(z1.Real - intDX, z1.Imaginary - intDY))
			sub2 = .Invoke(New ComplexUndefinied(z1.Real + intDX, z1.Imaginary + intDY))
		End With
		toSub = 0.5 * (sub2 - sub1)

		Return toSub / New ComplexUndefinied(intDX, intDY)
	End Function

	''' <summary>
	''' True when x1 lies in the closed interval [x - Dx, x + Dx]; otherwise no Return runs and the
	''' Boolean default False comes back. Example: x1 = 1.05, x = 1, Dx = 0.1 is True.
	''' </summary>
	Public Shared Function CompareRange(ByVal x1 As Double, ByVal x As Double, ByVal Dx As Double) As Boolean
		If (x1 <= x + Dx) Then
			If (x1 >= x - Dx) Then
				Return True
			End If
		End If
	End Function

	''' <summary>
	''' Tests each coordinate separately against r, so the neighbourhood is a square, not a circle:
	''' a diagonal offset up to r*sqrt(2) still matches.
	''' </summary>
	Public Shared Function CompareRange(ByVal p1 As PointF, ByVal p As PointF, ByVal r As Double) As Boolean
		If BVMathFunctions.CompareRange(p1.X, p.X, r) Then
			If BVMathFunctions.CompareRange(p1.Y, p.Y, r) Then
				Return True
			End If
		End If
	End Function

	''' <summary>
	''' Same square-neighbourhood test applied to the real and imaginary parts.
	''' </summary>
	Public Shared Function CompareRange(ByVal z1 As ComplexUndefinied, ByVal z As ComplexUndefinied, ByVal r As Double) As Boolean
		If BVMathFunctions.CompareRange(z1.Real, z.Real, r) Then
			If BVMathFunctions.CompareRange(z1.Imaginary, z.Imaginary, r) Then
				Return True
			End If
		End If
	End Function

	''' <summary>
	''' Exact comparison with no tolerance; polar forms of one point whose angles differ by 2*pi
	''' compare unequal.
	''' </summary>
	Public Shared Function IsEqual(ByVal z1 As ComplexPolar, ByVal z2 As ComplexPolar) As Boolean
		If (z1.Modulo = z2.Modulo) Then
			If (z1.Angulo = z2.Angulo) Then
				Return True
			Else
				Return False
			End If
		Else
			Return False
		End If
	End Function

	''' <summary>
	''' Exact component equality; use CompareRange when rounding noise must be tolerated.
	''' </summary>
	Public Shared Function IsEqual(ByVal z1 As ComplexBinomical, ByVal z2 As ComplexBinomical) As Boolean
		If (z1.Real = z2.Real) Then
			If (z1.Imaginario = z2.Imaginario) Then
				Return True
			Else
				Return False
			End If
		Else
			Return False
		End If
	End Function

	Public Shared Function IsEqual(ByVal z1 As ComplexUndefinied, ByVal z2 As ComplexUndefinied) As Boolean
		Return (z1 = z2)
	End Function

	Public Shared Function IsNotEqual(ByVal z1 As ComplexUndefinied, ByVal z2 As ComplexUndefinied) As Boolean
		Return (z1 <> z2)
	End Function

	''' <summary>
	''' These four orderings compare modules only, so two different points of equal module are
	''' neither greater nor smaller.
	''' </summary>
	Public Shared Function IsModuleMajor(ByVal z1 As ComplexPolar, ByVal z2 As ComplexPolar) As Boolean
		Return (z1.Modulo > z2.Modulo)
	End Function

	Public Shared Function IsModuleMinus(ByVal z1 As ComplexPolar, ByVal z2 As ComplexPolar) As Boolean
		Return (z1.Modulo < z2.Modulo)
	End Function

	Public Shared Function IsModuleMinusOrEqual(ByVal z1 As ComplexPolar, ByVal z2 As ComplexPolar) As Boolean
		Return (z1.Modulo <= z2.Modulo)
	End Function

	Public Shared Function IsModuleMajorOrEqual(ByVal z1 As ComplexPolar, ByVal z2 As ComplexPolar) As Boolean
		Return (z1.Modulo >= z2.Modulo)
	End Function

#Region " Matematic Functions "

	''' <summary>
	''' n choose m through logs: exp(ln n! - ln m! - ln (n-m)!), with +0.5 and Int rounding away the
	''' approximation error. Example: n=5, m=2 gives exp(ln 120 - ln 2 - ln 6) = about 10, which
	''' gives 10. m &gt; n makes vbFactLn see a negative argument.
	''' </summary>
	Public Function Combinatory(ByVal n As Integer, ByVal m As Integer) As Double
		Dim result As Double
		result = 0.5 + Exp(vbFactLn(n) - vbFactLn(m) - vbFactLn(n - m))
		result = Int(result)
		Return result
	End Function
	''' <summary>
	''' Series approximation of the log of the gamma function: a log term in n+5.5 plus the log of a
	''' six-term series over n+1 to n+6. vbFactLn uses GammaLn(n + 1) as ln(n!). n must be positive,
	''' because the last step divides by n inside a log.
	''' </summary>
	Public Function GammaLn(ByVal n As Integer) As Double
		' The Static array keeps its allocation between calls; all six entries are rewritten on
		' every call anyway.
		Static cof(5) As Double
		Dim res, y, tmp, ser As Double
		Dim i As Integer

		cof(0) = 76.18009172947150000000
		cof(1) = -86.50532032941680000000
		cof(2) = 24.01409824083090000000
		cof(3) = -1.23173957245015000000
		cof(4) = 0.00120865097386618000
		cof(5) = -0.00000539523938495300

		res = n
		y = n
		tmp = y + 5.5
		tmp = tmp - (y + 0.5) * System.Math.Log(tmp)

		ser = 1.00000000019001

		' res steps through n+1 to n+6, so each coefficient is divided by a successively larger
		' argument.
		For i = 0 To 5
			res = res + 1
			ser = ser + cof(i) / res
		Next i
		Return -tmp + System.Math.Log(2.506628274631 * ser / y)
	End Function

	''' <summary>
	''' ln(n!): 0 for n of 0 or 1, GammaLn(n+1) cached per instance for 2 to 100, and recomputed
	''' every time above 100. Negative n shows a modal message box that blocks until dismissed and
	''' returns 0.
	''' </summary>
	Public Function vbFactLn(ByVal n As Integer) As Double
		Static callen(101) As Double
		Dim result As Double

		If (n < 0) Then
			MsgBox("Negative Factorial in Routine vbFactLn", MsgBoxStyle.Critical, "Error")
		Else
			If (n <= 1) Then
				result = 0
			Else
				If (n <= 100) Then
					' A stored 0 marks an empty slot; this works because ln(n!) is positive for
					' every n of 2 or more.
					If (callen(n) <> 0) Then
						result = callen(n)
					Else
						callen(n) = GammaLn(n + 1)
						result = callen(n)
					End If
				Else
					result = GammaLn(n + 1)
				End If
			End If
		End If
		Return result
	End Function

	''' <summary>
	''' Exact factorial from a Static table that grows on demand: icount is the highest filled
	''' index, and each call extends the table only up to n, so later smaller requests are plain
	''' lookups. Example: a first call with n=6 fills entries 1 to 6 and returns 720. n above 32
	''' returns 1, and negative n shows a message box and returns 0.
	''' </summary>
	Public Function Factorial(ByVal n As Integer) As Double
		Static icount As Integer
		Dim m As Integer
		Static callen() As Double = {1, 1, 2, 6, 24}
		Dim result As Double

		If (n < 0) Then
			MsgBox("Error", MsgBoxStyle.Critical)
		Else
			If (n > 32) Then
				result = 1
			Else
				' ReDim Preserve keeps the five seeded values while widening the table to 33
				' entries; once it has 33 entries this test stays false for every n up to 32.
				If callen.Length <= n Then ReDim Preserve callen(32)
				While (icount < n)
					m = icount
					icount = icount + 1
					callen(icount) = callen(m) * icount
				End While
				result = callen(n)
			End If
		End If
		Return result
	End Function

	''' <summary>
	''' Unit step on the real part: 1 for Real &gt;= 0, else 0. The input's imaginary part is
	''' ignored and the result's imaginary part is not assigned.
	''' </summary>
	Public Shared Function ComplexEsc(ByVal Z1 As ComplexUndefinied) As ComplexUndefinied
		Dim Z2 As ComplexUndefinied
		If (Z1.Real >= 0) Then
			Z2.Real = 1
		Else
			Z2.Real = 0
		End If
		Return Z2
	End Function

	''' <summary>
	''' Step on the angle: module 1 for angles in [-pi/2, pi/2], module 0 elsewhere in [-pi, pi].
	''' Other angles are reduced by ShrinkAngle into [-pi, pi] and tested again, so the recursion is
	''' one level deep. Example: angle 7 becomes about 0.717 and gives 1.
	''' </summary>
	Public Shared Function ComplexEsc(ByVal Z1 As ComplexPolar) As ComplexPolar
		Dim Z2, ZR As ComplexPolar
		If ((Z1.Angulo <= BVMathFunctions.PiSobre2) And (Z1.Angulo >= -BVMathFunctions.PiSobre2)) Then
			Z2.Modulo = 1
		Else
			If ((Z1.Angulo <= System.Math.PI) And (Z1.Angulo >= -System.Math.PI)) Then
				Z2.Modulo = 0
			Else
				ZR.Angulo = BVMathFunctions.ShrinkAngle(Z1.Angulo, False)
				ZR.Modulo = Z1.Modulo
				Z2 = BVMathFunctions.ComplexEsc(ZR)
			End If
		End If
		Return Z2
	End Function

	''' <summary>
	''' Ramp: max(Real, 0) in the real part; the imaginary input is ignored.
	''' </summary>
	Public Shared Function ComplexRamp(ByVal Z1 As ComplexUndefinied) As ComplexUndefinied
		Dim Z2 As ComplexUndefinied
		If (Z1.Real >= 0) Then
			Z2.Real = Z1.Real
		Else
			Z2.Real = 0
		End If
		Return Z2
	End Function

	''' <summary>
	''' Pulse: 1 on the half-open interval 0 &lt;= Real &lt; 1, else 0.
	''' </summary>
	Public Shared Function ComplexPulse(ByVal Z1 As ComplexUndefinied) As ComplexUndefinied
		Dim Z2 As ComplexUndefinied
		If ((Z1.Real >= 0) And (Z1.Real < 1)) Then
			Z2.Real = 1
		Else
			Z2.Real = 0
		End If
		Return Z2
	End Function

	''' <summary>
	''' Unnormalised sin(x)/x, with its limit 1 used at x = 0.
	''' </summary>
	Public Shared Function Sinc(ByVal x As Double) As Double
		If ((x = 0)) Then
			Return 1
		Else
			Return (System.Math.Sin(x) / x)
		End If
	End Function

	''' <summary>
	''' sin(a+ib) = sin a cosh b + i cos a sinh b; the real-axis branch skips the hyperbolic calls.
	''' </summary>
	Public Shared Function Sin(ByVal Z1 As ComplexUndefinied) As ComplexUndefinied
		Dim Z2 As ComplexUndefinied

		If (Z1.Imaginary = 0) Then
			Z2.Real = System.Math.Sin(Z1.Real)
			Z2.Imaginary = 0
		Else
			Z2.Real = System.Math.Sin(Z1.Real) * System.Math.Cosh(Z1.Imaginary)
			Z2.Imaginary = System.Math.Cos(Z1.Real) * System.Math.Sinh(Z1.Imaginary)
		End If

		Return Z2
	End Function

	''' <summary>
	''' cos(a+ib) = cos a cosh b - i sin a sinh b.
	''' </summary>
	Public Shared Function Cos(ByVal Z1 As ComplexUndefinied) As ComplexUndefinied
		Dim Z2 As ComplexUndefinied

		If (Z1.Imaginary = 0) Then
			Z2.Real = System.Math.Cos(Z1.Real)
			Z2.Imaginary = 0
		Else
			Z2.Real = System.Math.Cos(Z1.Real) * System.Math.Cosh(Z1.Imaginary)
			Z2.Imaginary = -System.Math.Sin(Z1.Real) * System.Math.Sinh(Z1.Imaginary)
		End If
		Return Z2
	End Function

	''' <summary>
	''' A real input returns intOverflow only when the Double cosine is exactly 0; near pi/2 it
	''' usually gives a large finite quotient instead. Complex input divides Sin by Cos. Unlike
	''' ComplexSec and ComplexCosec, this does not set PointResult.
	''' </summary>
	Public Shared Function Tan(ByVal Z1 As ComplexUndefinied) As ComplexUndefinied
		Dim Z2, Z3, Z4 As ComplexUndefinied

		If (Z1.Imaginary = 0) Then
			Z2.Real = System.Math.Cos(Z1.Real)
			If Z2.Real = 0 Then
				Z4.Real = intOverflow
				Z4.Imaginary = 0
			Else
				Z3.Real = System.Math.Sin(Z1.Real)
				Z4.Real = Z3.Real / Z2.Real
			End If
			Z4.Imaginary = 0
		Else
			Z2 = Cos(Z1)

			If ((Z2.Real = 0) And (Z2.Imaginary = 0)) Then
				Z4.Real = intOverflow
				Z4.Imaginary = intOverflow
			Else
				Z3 = Sin(Z1)
				Z4 = Division(Z3, Z2)
			End If
		End If
		Return Z4
	End Function

	''' <summary>
	''' 1/sin. An exact zero of sin returns intOverflow in the real part (in both parts for complex
	''' input) and flags pOverflow. The complex branch uses Inverse, which computes conj(z)/|z|^2.
	''' </summary>
	Public Shared Function ComplexCosec(ByVal Z1 As ComplexUndefinied) As ComplexUndefinied
		Dim Z2, Z3 As ComplexUndefinied
		If (Z1.Imaginary = 0) Then
			Z3.Real = System.Math.Sin(Z1.Real)
			If (Z3.Real = 0) Then
				Z2.Real = BVMathFunctions.intOverflow
				Z2.Imaginary = 0
				BVMathFunctions.PointResult = PointDescriptor.pOverflow
			Else
				Z2.Real = 1 / Z3.Real
			End If
			Z2.Imaginary = 0
		Else
			Z3 = BVMathFunctions.Sin(Z1)
			If ((Z3.Real = 0) And (Z3.Imaginary = 0)) Then
				Z2.Real = intOverflow
				Z2.Imaginary = intOverflow
				BVMathFunctions.PointResult = PointDescriptor.pOverflow
			Else
				Z2 = BVMathFunctions.Inverse(Z3)
			End If
		End If
		Return Z2
	End Function

	''' <summary>
	''' 1/cos, with the same zero handling and flagging as ComplexCosec.
	''' </summary>
	Public Shared Function ComplexSec(ByVal Z1 As ComplexUndefinied) As ComplexUndefinied
		Dim Z2, Z3 As ComplexUndefinied
		If (Z1.Imaginary = 0) Then
			Z3.Real = System.Math.Cos(Z1.Real)
			If (Z3.Real = 0) Then
				Z2.Real = BVMathFunctions.intOverflow
				Z2.Imaginary = 0
				BVMathFunctions.PointResult = PointDescriptor.pOverflow
			Else
				Z2.Real = 1 / Z3.Real
			End If
			Z2.Imaginary = 0
		Else
			Z3 = BVMathFunctions.Cos(Z1)
			If ((Z3.Real = 0) And (Z3.Imaginary = 0)) Then
				Z2.Real = intOverflow
				Z2.Imaginary = intOverflow
				BVMathFunctions.PointResult = PointDescriptor.pOverflow
			Else
				Z2 = BVMathFunctions.Inverse(Z3)
			End If
		End If
		Return Z2
	End Function

	''' <summary>
	''' cos/sin. A zero sine returns intOverflow and flags pOverflow; otherwise the complex case
	''' goes through Division.
	''' </summary>
	Public Shared Function ComplexCoTan(ByVal Z1 As ComplexUndefinied) As ComplexUndefinied
		Dim Z2, Z3, Z4 As ComplexUndefinied
		If (Z1.Imaginary = 0) Then
			Z4.Real = System.Math.Sin(Z1.Real)
			If (Z4.Real = 0) Then
				Z2.Real = BVMathFunctions.intOverflow
				Z2.Imaginary = 0
				BVMathFunctions.PointResult = PointDescriptor.pOverflow
			Else
				Z3.Real = System.Math.Cos(Z1.Real)
				Z2.Real = Z3.Real / Z4.Real
			End If
			Z2.Imaginary = 0
		Else
			Z4 = BVMathFunctions.Sin(Z1)
			If ((Z4.Real = 0) And (Z4.Imaginary = 0)) Then
				Z2.Real = BVMathFunctions.intOverflow
				Z2.Imaginary = BVMathFunctions.intOverflow
				BVMathFunctions.PointResult = PointDescriptor.pOverflow
			Else
				Z3 = BVMathFunctions.Cos(Z1)
				Z2 = BVMathFunctions.Division(Z3, Z4)
			End If
		End If
		Return Z2
	End Function

	''' <summary>
	''' The real branch assigns only the real part. The complex branch goes through Division, which
	''' returns overflow values if Cosh(Z1) is zero.
	''' </summary>
	Public Shared Function Tanh(ByVal Z1 As ComplexUndefinied) As ComplexUndefinied
		Dim Z2 As ComplexUndefinied
		If (Z1.Imaginary = 0) Then
			Z2.Real = System.Math.Sinh(Z1.Real) / System.Math.Cosh(Z1.Real)
		Else
			Z2 = BVMathFunctions.Division(BVMathFunctions.Sinh(Z1), BVMathFunctions.Cosh(Z1))
		End If
		Return Z2
	End Function

	''' <summary>
	''' sinh(a+ib) = cos b sinh a + i sin b cosh a; -Sin(-b) equals Sin(b).
	''' </summary>
	Public Shared Function Sinh(ByVal Z1 As ComplexUndefinied) As ComplexUndefinied
		Dim Z2 As ComplexUndefinied

		If (Z1.Imaginary = 0) Then
			Z2.Real = System.Math.Sinh(Z1.Real)
			Z2.Imaginary = 0
		Else
			Z2.Real = (System.Math.Cos(Z1.Imaginary) * System.Math.Sinh(Z1.Real))
			Z2.Imaginary = (-System.Math.Sin(-Z1.Imaginary) * System.Math.Cosh(Z1.Real))
		End If
		Return Z2
	End Function

	''' <summary>
	''' Divides sin z by z by hand: b and a are the real and imaginary parts of sin z, and
	''' multiplying by conj(z)/c with c = |z|^2 gives the parts. On the axes it reduces to sin(x)/x
	''' or, for purely imaginary z, sinh(y)/y, and it returns 1 at 0.
	''' </summary>
	Public Shared Function Sinc(ByVal Z1 As ComplexUndefinied) As ComplexUndefinied
		Dim a, b, c As Double
		Dim Z2 As ComplexUndefinied

		If (Z1.Real <> 0) Then
			If (Z1.Imaginary <> 0) Then
				a = System.Math.Sinh(Z1.Imaginary) * System.Math.Cos(Z1.Real)
				b = System.Math.Sin(Z1.Real) * System.Math.Cosh(Z1.Imaginary)
				c = (Z1.Real ^ 2 + Z1.Imaginary ^ 2)
				Z2.Real = (Z1.Real * b + Z1.Imaginary * a) / c
				Z2.Imaginary = (Z1.Real * a - Z1.Imaginary * b) / c
			Else
				Z2.Real = ((System.Math.Sin(Z1.Real) / Z1.Real))
				Z2.Imaginary = 0
			End If
		Else
			If (Z1.Imaginary <> 0) Then
				Z2.Real = ((System.Math.Sinh(Z1.Imaginary) / Z1.Imaginary))
				Z2.Imaginary = 0
			Else
				Z2.Real = 1
				Z2.Imaginary = 0
			End If
		End If
		Return Z2
	End Function

	''' <summary>
	''' cosh(a+ib) = cos b cosh a + i sin b sinh a.
	''' </summary>
	Public Shared Function Cosh(ByVal Z1 As ComplexUndefinied) As ComplexUndefinied
		Dim Z2 As ComplexUndefinied
		If (Z1.Imaginary = 0) Then
			Z2.Real = System.Math.Cosh(Z1.Real)
			Z2.Imaginary = 0
		Else
			Z2.Real = System.Math.Cos(Z1.Imaginary) * System.Math.Cosh(Z1.Real)
			Z2.Imaginary = System.Math.Sin(Z1.Imaginary) * System.Math.Sinh(Z1.Real)
		End If
		Return Z2
	End Function

	''' <summary>
	''' z1^z2 as exp(z2 * ln z1). With L = ln|z1| and t = the angle of z1 in [0, 2*pi), the module
	''' is exp(Re z2 * L - Im z2 * t) and the angle is Im z2 * L + Re z2 * t, stored through Polar.
	''' Example: z1 = i, z2 = 2 gives L = 0 and t = pi/2, so module 1 and angle pi, which is -1. 0^0
	''' returns 1 and flags pZeroExpZero, and 0 to any other power returns 0.
	''' </summary>
	Public Shared Function Power(ByVal Z1 As ComplexUndefinied, ByVal Z2 As ComplexUndefinied) As ComplexUndefinied
		Dim Angulo, Modulo, Angulo2 As Double
		Dim Z3 As ComplexPolar
		Dim Z4 As ComplexUndefinied


		If (Z1.Imaginary = 0) Then
			If (Z1.Real = 0) Then
				If (Z2.Imaginary = 0) Then
					If (Z2.Real = 0) Then
						Z4.Real = 1
						Z4.Imaginary = 0
						BVMathFunctions.PointResult = PointDescriptor.pZeroExpZero
					Else
						Z4.Real = 0
						Z4.Imaginary = 0
					End If
				Else

					Z4.Real = 0
					Z4.Imaginary = 0
				End If
			Else
				If (Z2.Imaginary = 0) Then
					If (Z2.Real = 0) Then
						Z4.Real = 1
						Z4.Imaginary = 0
					Else
						' Real base with a real exponent uses VB's ^, which returns NaN for a
						' negative base with a non-integer exponent, for example (-8)^(1/3).
						Z4.Real = (Z1.Real ^ Z2.Real)
						Z4.Imaginary = 0
					End If
				Else
					If ((Z2.Imaginary = 0) And (Z2.Real = 0)) Then
						Z4.Real = 1
						Z4.Imaginary = 1
					Else
						Modulo = 0.5 * System.Math.Log(Z1.Real ^ 2 + Z1.Imaginary ^ 2)
						Angulo = BVMathFunctions.Angle(Z1, True)
						Angulo2 = Z2.Real * Modulo - Z2.Imaginary * Angulo
						' A log-module above 80 returns intOverflow in both parts with pOverflow,
						' the same cut-off as the shared Exp.
						If Angulo2 > 80 Then
							Z4.Real = intOverflow
							Z4.Imaginary = intOverflow
							BVMathFunctions.PointResult = PointDescriptor.pOverflow
						Else
							Z3.Modulo = System.Math.Exp(Angulo2)
							Z3.Angulo = Z2.Imaginary * Modulo + Z2.Real * Angulo
							Z4.Polar = Z3
						End If
					End If
				End If
			End If
		Else
			If ((Z2.Imaginary = 0) And (Z2.Real = 0)) Then
				Z4.Real = 1
				Z4.Imaginary = 0
			Else
				Modulo = 0.5 * System.Math.Log(Z1.Real ^ 2 + Z1.Imaginary ^ 2)
				Angulo = BVMathFunctions.Angle(Z1, True)
				Angulo2 = Z2.Real * Modulo - Z2.Imaginary * Angulo
				If Angulo2 > 80 Then
					Z4.Real = intOverflow
					Z4.Imaginary = intOverflow
					BVMathFunctions.PointResult = PointDescriptor.pOverflow
				Else
					Z3.Modulo = System.Math.Exp(Angulo2)
					Z3.Angulo = Z2.Imaginary * Modulo + Z2.Real * Angulo
					Z4.Polar = Z3
				End If
			End If
		End If
		Return Z4
	End Function

	''' <summary>
	''' Raises Z to the real power e by running the shared Power logic with the exponent fixed at
	''' (Neper, 0). Example: Z = 2 takes the real-real branch and gives 2^e = about 6.58.
	''' </summary>
	Public Function Power(ByVal Z As ComplexUndefinied) As ComplexUndefinied
		Dim Angulo, Modulo, Angulo2 As Double
		Dim Z3 As ComplexPolar
		Dim Z4 As ComplexUndefinied
		Dim Z2 As New ComplexUndefinied(Neper, 0)

		If (Z.Imaginary = 0) Then
			If (Z.Real = 0) Then
				If (Z2.Imaginary = 0) Then
					If (Z2.Real = 0) Then
						Z4.Real = 1
						Z4.Imaginary = 1
						BVMathFunctions.PointResult = PointDescriptor.pZeroExpZero
					Else

						Z4.Real = 0
						Z4.Imaginary = 0
					End If
				Else
					Z4.Real = 0
					Z4.Imaginary = 0
				End If
			Else
				If (Z2.Imaginary = 0) Then
					If (Z2.Real = 0) Then
						Z4.Real = 1
						Z4.Imaginary = 1
					Else
						Z4.Real = (Z.Real ^ Z2.Real)
						Z4.Imaginary = 0
					End If
				Else
					If ((Z2.Imaginary = 0) And (Z2.Real = 0)) Then
						Z4.Real = 1
						Z4.Imaginary = 1
					Else
						Modulo = 0.5 * System.Math.Log(Z.Real ^ 2 + Z.Imaginary ^ 2)
						Angulo = BVMathFunctions.Angle(Z, True)
						Angulo2 = Z2.Real * Modulo - Z2.Imaginary * Angulo
						If Angulo2 > 80 Then
							Z4.Real = intOverflow
							Z4.Imaginary = intOverflow
							BVMathFunctions.PointResult = PointDescriptor.pOverflow
						Else
							Z3.Modulo = System.Math.Exp(Angulo2)
							Z3.Angulo = Z2.Imaginary * Modulo + Z2.Real * Angulo
							Z4.Polar = Z3
						End If
					End If
				End If
			End If
		Else

			If ((Z2.Imaginary = 0) And (Z2.Real = 0)) Then
				Z4.Real = 1
				Z4.Imaginary = 1
			Else
				Modulo = 0.5 * System.Math.Log(Z.Real ^ 2 + Z.Imaginary ^ 2)
				Angulo = BVMathFunctions.Angle(Z, True)
				Angulo2 = Z2.Real * Modulo - Z2.Imaginary * Angulo
				If (Angulo2 > 80) Then
					Z4.Real = intOverflow
					Z4.Imaginary = intOverflow
					BVMathFunctions.PointResult = PointDescriptor.pOverflow
				Else
					Z3.Modulo = System.Math.Exp(Angulo2)
					Z3.Angulo = Z2.Imaginary * Modulo + Z2.Real * Angulo
					Z4.Polar = Z3
				End If
			End If
		End If
		Return Z4
	End Function

	''' <summary>
	''' Natural log: the real part is ln|z| computed as half the log of |z|^2, and the imaginary
	''' part is the angle in [0, 2*pi). When both parts are within intInfinitecimal of zero, the
	''' real part becomes -intOverflow, pOverflow is flagged and the imaginary part is not assigned.
	''' </summary>
	Public Shared Function Ln(ByVal Z1 As ComplexUndefinied) As ComplexUndefinied
		Dim Z2 As ComplexUndefinied
		If ((System.Math.Abs(Z1.Real) > intInfinitecimal) Or (System.Math.Abs(Z1.Imaginary) > intInfinitecimal)) Then
			Z2.Real = (0.5 * System.Math.Log(Z1.Real ^ 2 + Z1.Imaginary ^ 2))
			Z2.Imaginary = BVMathFunctions.Angle(Z1, True)
		Else
			Z2.Real = -intOverflow

			BVMathFunctions.PointResult = PointDescriptor.pOverflow
		End If
		Return Z2
	End Function

	''' <summary>
	''' The angle is copied unchanged, so the imaginary part keeps whatever range the polar value
	''' had.
	''' </summary>
	Public Shared Function Ln(ByVal Z1 As ComplexPolar) As ComplexUndefinied
		Dim Z2 As ComplexUndefinied
		If Z1.Modulo > 0 Then
			Z2.Real = (System.Math.Log(Z1.Modulo))
		Else
			Z2.Real = -intOverflow
			BVMathFunctions.PointResult = PointDescriptor.pOverflow
		End If
		Z2.Imaginary = Z1.Angulo
		Return Z2
	End Function

	''' <summary>
	''' Base-10 log: both parts of the natural log are divided by cteLn10. The imaginary part is
	''' computed even for a zero input.
	''' </summary>
	Public Shared Function Log(ByVal Z1 As ComplexUndefinied) As ComplexUndefinied
		Dim Z2 As ComplexUndefinied
		If (Z1.Real <> 0) Or (Z1.Imaginary <> 0) Then
			Z2.Real = (0.5 * System.Math.Log(Z1.Real ^ 2 + Z1.Imaginary ^ 2) / cteLn10)
		Else
			Z2.Real = -intOverflow
			BVMathFunctions.PointResult = PointDescriptor.pOverflow
		End If
		Z2.Imaginary = BVMathFunctions.Angle(Z1, True) / cteLn10
		Return Z2
	End Function

	Public Shared Function Log(ByVal Z1 As ComplexPolar) As ComplexUndefinied
		Dim Z2 As ComplexUndefinied
		If Z1.Modulo > 0 Then
			Z2.Real = ((System.Math.Log(Z1.Modulo) / cteLn10))
		Else
			Z2.Real = -intOverflow
			BVMathFunctions.PointResult = PointDescriptor.pOverflow
		End If
		Z2.Imaginary = Z1.Angulo / cteLn10
		Return Z2
	End Function

	''' <summary>
	''' arctan z = (-i/2) * ln((1 + iz)/(1 - iz)); Z2 and Z3 are 1 + iz and 1 - iz written out in
	''' parts. Example: z = 1 gives Z4 = i, Ln gives i*pi/2, and multiplying by -i/2 gives pi/4.
	''' </summary>
	Public Shared Function ArcTan(ByVal Z1 As ComplexUndefinied) As ComplexUndefinied
		Dim Z2, Z3, Z4, Pure As ComplexUndefinied
		Z2.Real = 1 - Z1.Imaginary
		Z2.Imaginary = Z1.Real
		Z3.Real = 1 + Z1.Imaginary
		Z3.Imaginary = -Z1.Real
		Z4 = BVMathFunctions.Division(Z2, Z3)
		Z3 = BVMathFunctions.Ln(Z4)
		' Ln's angle lies in [0, 2pi); the principal arctan needs it in (-pi, pi].
		If Z3.Imaginary > System.Math.PI Then Z3.Imaginary -= Pi2
		Pure.Real = 0
		Pure.Imaginary = -0.5
		Return BVMathFunctions.Product(Z3, Pure)
	End Function

	''' <summary>
	''' artanh z = (1/2) * ln((1+z)/(1-z)) with no branch adjustment, so the imaginary part follows
	''' Ln's [0, 2*pi) angle. Example: z = 0.5 gives ln 3 / 2 = about 0.549.
	''' </summary>
	Public Shared Function ArcTanh(ByVal Z1 As ComplexUndefinied) As ComplexUndefinied
		Dim Z2, Z3, Z4, Pure As ComplexUndefinied
		Z2.Real = 1 + Z1.Real
		Z2.Imaginary = Z1.Imaginary
		Z3.Real = 1 - Z1.Real
		Z3.Imaginary = -Z1.Imaginary
		Z4 = BVMathFunctions.Division(Z2, Z3)
		Z3 = BVMathFunctions.Ln(Z4)
		Pure.Real = 0.5
		Pure.Imaginary = 0
		Return BVMathFunctions.Product(Z3, Pure)
	End Function

	Public Shared Function Add(ByVal Z1 As ComplexUndefinied, ByVal Z2 As ComplexUndefinied) As ComplexUndefinied
		Dim Z3 As ComplexUndefinied

		Z3.Real = Z1.Real + Z2.Real
		Z3.Imaginary = Z1.Imaginary + Z2.Imaginary

		Return Z3
	End Function

	Public Shared Function [Sub](ByVal Z1 As ComplexUndefinied, ByVal Z2 As ComplexUndefinied) As ComplexUndefinied
		Dim Z3 As ComplexUndefinied
		Z3.Real = Z1.Real - Z2.Real
		Z3.Imaginary = Z1.Imaginary - Z2.Imaginary
		Return Z3
	End Function

	''' <summary>
	''' (a+ib)(c+id) = (ac - bd) + i(bc + ad).
	''' </summary>
	Public Shared Function Product(ByVal Z1 As ComplexUndefinied, ByVal Z2 As ComplexUndefinied) As ComplexUndefinied
		Dim Z3 As ComplexUndefinied
		Z3.Real = (Z1.Real * Z2.Real - Z1.Imaginary * Z2.Imaginary)
		Z3.Imaginary = (Z1.Imaginary * Z2.Real + Z1.Real * Z2.Imaginary)
		Return Z3
	End Function

	''' <summary>
	''' Divides in polar form: modules divide, angles subtract, and the Polar setter converts back.
	''' A zero divisor assigns intOverflow through the Module and Angle setters and leaves
	''' PointResult untouched.
	''' </summary>
	Public Shared Function Division(ByVal Z1 As ComplexUndefinied, ByVal Z2 As ComplexUndefinied) As ComplexUndefinied
		Dim Z3 As ComplexUndefinied

		If (Z2.Module <> 0) Then
			Dim Z4 As New ComplexPolar(Z1.Module / Z2.Module, Z1.Angle - Z2.Angle)
			Z3.Polar = Z4
		Else
			Z3.Module = intOverflow
			Z3.Angle = intOverflow
		End If
		Return Z3
	End Function

	''' <summary>
	''' Square root in polar form: the square root of the module and half the angle. The range of
	''' the Angle property decides which of the two roots is returned.
	''' </summary>
	Public Shared Function Sqr(ByVal Z1 As ComplexUndefinied) As ComplexUndefinied
		Dim Z4 As ComplexUndefinied
		Z4.Module = System.Math.Sqrt(Z1.Module)
		Z4.Angle = (Z1.Angle / 2)
		Return Z4
	End Function

	''' <summary>
	''' Angle in [0, 2*pi), returned in the real part of a complex value for callers that map
	''' complex to complex. Real = 0 gives pi/2 or 3*pi/2 by the sign of Imaginary, and 0 + 0i gives
	''' pi/2.
	''' </summary>
	Public Shared Function Angle(ByVal SValue As ComplexUndefinied) As ComplexUndefinied
		Dim Angulo As Double
		Dim Z1 As ComplexUndefinied
		If (SValue.Real <> 0) Then
			Angulo = System.Math.Atan(System.Math.Abs(SValue.Imaginary / SValue.Real))
		Else
			Angulo = BVMathFunctions.PiSobre2
		End If
		If ((SValue.Real >= 0) And (SValue.Imaginary >= 0)) Then
			Z1.Real = Angulo
		ElseIf ((SValue.Real < 0) And (SValue.Imaginary >= 0)) Then
			Z1.Real = System.Math.PI - Angulo
		ElseIf ((SValue.Real >= 0) And (SValue.Imaginary < 0)) Then
			Z1.Real = Pi2 - Angulo
		ElseIf ((SValue.Real < 0) And (SValue.Imaginary < 0)) Then
			Z1.Real = Angulo + System.Math.PI
		End If
		Return Z1
	End Function

	Public Shared Function Conjugate(ByVal Z1 As ComplexUndefinied) As ComplexUndefinied
		Z1.Imaginary = -Z1.Imaginary
		Return Z1
	End Function

	''' <summary>
	''' Returns -z, negating both parts.
	''' </summary>
	Public Shared Function [Not](ByVal Z1 As ComplexUndefinied) As ComplexUndefinied
		Z1.Real = -Z1.Real
		Z1.Imaginary = -Z1.Imaginary
		Return Z1
	End Function

	''' <summary>
	''' 1/z as conj(z)/|z|^2. Example: 3+4i gives (3 - 4i)/25 = 0.12 - 0.16i. A zero input returns
	''' intOverflow in both parts and flags pOverflow.
	''' </summary>
	Public Shared Function Inverse(ByVal Z1 As ComplexUndefinied) As ComplexUndefinied
		Dim Z2 As ComplexUndefinied
		Dim Modulo As Double = Z1.Real ^ 2 + Z1.Imaginary ^ 2
		If (Modulo <> 0) Then

			Z2.Real = (Z1.Real / Modulo)
			Z2.Imaginary = (-Z1.Imaginary / Modulo)
		Else
			Z2.Real = intOverflow
			Z2.Imaginary = intOverflow
			BVMathFunctions.PointResult = PointDescriptor.pOverflow
		End If
		Return Z2
	End Function

	''' <summary>
	''' The real part is recomputed from the polar view as Module*cos(Angle) and returned with a
	''' zero imaginary part.
	''' </summary>
	Public Shared Function Real(ByVal Z1 As ComplexUndefinied) As ComplexUndefinied
		Dim Z2 As ComplexUndefinied
		Z2.Real = (Z1.Module * System.Math.Cos(Z1.Angle))
		Z2.Imaginary = 0
		Return Z2
	End Function

	Public Shared Function Real(ByVal Modulo As Double, ByVal Angulo As Double) As Double
		Return (Modulo * System.Math.Cos(Angulo))
	End Function

	Public Shared Function Imaginary(ByVal Modulo As Double, ByVal Angulo As Double) As Double
		Return (Modulo * System.Math.Sin(Angulo))
	End Function

	''' <summary>
	''' Keeps only the imaginary part, in the Imaginary slot; the real part is not assigned.
	''' </summary>
	Public Shared Function Imaginary(ByVal Z As ComplexUndefinied) As ComplexUndefinied
		Dim Z2 As ComplexUndefinied
		Z2.Imaginary = Z.Imaginary
		Return Z2
	End Function

	''' <summary>
	''' Factors one part out before squaring so large parts do not overflow a sum of squares. The
	''' branch compares signed values; for example real = -10, imaginario = 1 takes the last branch
	''' and gives 1*sqrt(1+100) = about 10.05.
	''' </summary>
	Public Shared Function ComplexModule(ByVal real As Double, ByVal imaginario As Double) As Double
		If (real = 0) Then
			Return System.Math.Abs(imaginario)
		ElseIf imaginario = 0 Then
			Return System.Math.Abs(real)
		ElseIf real > imaginario Then
			Return (System.Math.Abs(real) * System.Math.Sqrt(1 + (imaginario / real) ^ 2))
		Else
			Return (System.Math.Abs(imaginario) * System.Math.Sqrt(1 + (real / imaginario) ^ 2))
		End If
	End Function

	''' <summary>
	''' Module placed in the real part, for complex-to-complex callers.
	''' </summary>
	Public Shared Function ComplexModule(ByVal Z1 As ComplexUndefinied) As ComplexUndefinied
		Dim Z2 As ComplexUndefinied
		Z2.Real = (BVMathFunctions.Module(Z1))
		Return Z2
	End Function

	''' <summary>
	''' The angle comes from the (Real, Imag, True) overload, so it lies in [0, 2*pi), and a zero
	''' input records EUnknownError and pAngleRZeroIZero.
	''' </summary>
	Public Shared Function BinomicToPolar(ByVal Z1 As ComplexBinomical) As ComplexPolar
		Dim Z2 As ComplexPolar
		Z2.Modulo = (BVMathFunctions.Module(Z1))
		Z2.Angulo = BVMathFunctions.Angle(Z1.Real, Z1.Imaginario, True)
		Return Z2
	End Function

	Public Shared Function BinomicToPolar(ByVal real As Double, ByVal imaginario As Double) As ComplexPolar
		Dim Z2 As ComplexPolar
		Z2.Modulo = BVMathFunctions.ComplexModule(real, imaginario)
		Z2.Angulo = BVMathFunctions.Angle(real, imaginario, True)
		Return Z2
	End Function

	''' <summary>
	''' Computes m*cos(a) and m*sin(a); any angle range is accepted.
	''' </summary>
	Public Shared Function PolarToBinomic(ByVal Z1 As ComplexPolar) As ComplexBinomical
		Dim Z2 As ComplexBinomical
		Z2.Real = (Z1.Modulo * System.Math.Cos(Z1.Angulo))
		Z2.Imaginario = (Z1.Modulo * System.Math.Sin(Z1.Angulo))
		Return Z2
	End Function

	Public Shared Function PolarToBinomic(ByVal Modulo As Double, ByVal Angulo As Double) As ComplexBinomical
		Dim Z2 As ComplexBinomical
		Z2.Real = (Modulo * System.Math.Cos(Angulo))
		Z2.Imaginario = (Modulo * System.Math.Sin(Angulo))
		Return Z2
	End Function

	''' <summary>
	''' Plain sqrt of the sum of squares without the scaling of the other overloads, so parts beyond
	''' about 1.3e154 overflow to infinity.
	''' </summary>
	Public Shared Function [Module](ByVal Real As Double, ByVal Imag As Double) As Double
		Return (System.Math.Sqrt(Real ^ 2 + Imag ^ 2))
	End Function

	Public Shared Function [Module](ByVal Z1 As ComplexUndefinied) As Double
		If (Z1.Real = 0) Then
			Return System.Math.Abs(Z1.Imaginary)
		ElseIf Z1.Imaginary = 0 Then
			Return System.Math.Abs(Z1.Real)
		ElseIf Z1.Real > Z1.Imaginary Then
			Return (System.Math.Abs(Z1.Real) * System.Math.Sqrt(1 + (Z1.Imaginary / Z1.Real) ^ 2))
		Else
			Return (System.Math.Abs(Z1.Imaginary) * System.Math.Sqrt(1 + (Z1.Real / Z1.Imaginary) ^ 2))
		End If
	End Function

	Public Shared Function [Module](ByVal Z1 As ComplexBinomical) As Double
		If (Z1.Real = 0) Then
			Return System.Math.Abs(Z1.Imaginario)
		ElseIf Z1.Imaginario = 0 Then
			Return System.Math.Abs(Z1.Real)
		ElseIf Z1.Real > Z1.Imaginario Then
			Return (System.Math.Abs(Z1.Real) * System.Math.Sqrt(1 + (Z1.Imaginario / Z1.Real) ^ 2))
		Else
			Return (System.Math.Abs(Z1.Imaginario) * System.Math.Sqrt(1 + (Z1.Real / Z1.Imaginario) ^ 2))
		End If
	End Function

	''' <summary>
	''' Quadrant-corrected arctangent: the base angle atan(|Im/Re|) in [0, pi/2] is placed by the
	''' signs of the parts. Bln360 True gives [0, 2*pi), False gives (-pi, pi]. Example: (-1, -1)
	''' has base pi/4, giving 5*pi/4 with True and -3*pi/4 with False.
	''' </summary>
	Public Shared Function Angle(ByVal Real As Double, ByVal Imag As Double, ByVal Bln360 As Boolean) As Double
		Dim Angulo, Angulo2 As Double
		If (Real <> 0) Then
			Angulo = System.Math.Atan(System.Math.Abs(Imag / Real))
		Else
			If (Imag <> 0) Then
				Angulo = BVMathFunctions.PiSobre2
			Else
				Angulo = 0
				BVMathFunctions.BlnError = TypeOfError.EUnknownError
				BVMathFunctions.PointResult = PointDescriptor.pAngleRZeroIZero
				' 0 + 0i leaves through Exit Function, so the function returns 0 after recording
				' both error markers.
				Exit Function
			End If
		End If
		If Bln360 Then
			If ((Real >= 0) And (Imag >= 0)) Then
				Angulo2 = Angulo
			ElseIf ((Real < 0) And (Imag >= 0)) Then
				Angulo2 = System.Math.PI - Angulo
			ElseIf ((Real >= 0) And (Imag < 0)) Then
				Angulo2 = Pi2 - Angulo
			ElseIf ((Real < 0) And (Imag < 0)) Then
				Angulo2 = Angulo + System.Math.PI
			End If
		Else
			If ((Real >= 0) And (Imag >= 0)) Then
				Angulo2 = Angulo
			ElseIf ((Real < 0) And (Imag >= 0)) Then
				Angulo2 = System.Math.PI - Angulo
			ElseIf ((Real >= 0) And (Imag < 0)) Then
				Angulo2 = -Angulo
			ElseIf ((Real < 0) And (Imag < 0)) Then
				Angulo2 = Angulo - System.Math.PI
			End If
		End If
		Return Angulo2
	End Function

	''' <summary>
	''' Goes through the Binomical view to the ComplexBinomical overload, which records no error for
	''' 0 + 0i.
	''' </summary>
	Public Shared Function Angle(ByVal SValue As ComplexUndefinied, ByVal Bln360 As Boolean) As Double
		Return BVMathFunctions.Angle(SValue.Binomical, Bln360)
	End Function


	''' <summary>
	''' Same sign mapping as the (Real, Imag) overload, except that a zero Real always uses pi/2 as
	''' the base angle and nothing is recorded, so 0 + 0i yields pi/2.
	''' </summary>
	Public Shared Function Angle(ByVal SValue As ComplexBinomical, ByVal Bln360 As Boolean) As Double
		Dim Angulo, Angulo2 As Double
		If SValue.Real Then
			Angulo = System.Math.Atan(System.Math.Abs(SValue.Imaginario / SValue.Real))
		Else
			Angulo = BVMathFunctions.PiSobre2
		End If
		If Bln360 Then
			If ((SValue.Real >= 0) And (SValue.Imaginario >= 0)) Then
				Angulo2 = Angulo
			ElseIf ((SValue.Real < 0) And (SValue.Imaginario >= 0)) Then
				Angulo2 = System.Math.PI - Angulo
			ElseIf ((SValue.Real >= 0) And (SValue.Imaginario < 0)) Then
				Angulo2 = Pi2 - Angulo
			ElseIf ((SValue.Real < 0) And (SValue.Imaginario < 0)) Then
				Angulo2 = Angulo + System.Math.PI
			End If
		Else
			If ((SValue.Real >= 0) And (SValue.Imaginario >= 0)) Then
				Angulo2 = Angulo
			ElseIf ((SValue.Real < 0) And (SValue.Imaginario >= 0)) Then
				Angulo2 = System.Math.PI - Angulo
			ElseIf ((SValue.Real >= 0) And (SValue.Imaginario < 0)) Then
				Angulo2 = -Angulo
			ElseIf ((SValue.Real < 0) And (SValue.Imaginario < 0)) Then
				Angulo2 = Angulo - System.Math.PI
			End If
		End If
		Return Angulo2
	End Function


	''' <summary>
	''' Reduction happens only when BlnBetween360 is True; with False the degrees are converted as
	''' given, without the +/-180 folding.
	''' </summary>
	Public Shared Function Degree2Rad(ByVal DegreeAngle As Double, Optional ByVal BlnBetween360 As Boolean = False) As Double
		If BlnBetween360 Then
			DegreeAngle = ShrinkAngleDegree(DegreeAngle, BlnBetween360)
		End If
		Return (DegreeAngle * System.Math.PI / 180)
	End Function

	''' <summary>
	''' Same rule as Degree2Rad: the angle is reduced by ShrinkAngle only when BlnBetween360 is
	''' True.
	''' </summary>
	Public Shared Function Rad2Degree(ByVal RadAngle As Double, Optional ByVal BlnBetween360 As Boolean = False) As Double
		If BlnBetween360 Then
			RadAngle = BVMathFunctions.ShrinkAngle(RadAngle, BlnBetween360)
		End If
		Return (RadAngle * 180 / System.Math.PI)
	End Function

	''' <summary>
	''' Removes whole turns with truncation toward zero, so the sign survives: 725 becomes 5 and
	''' -725 becomes -5. Magnitudes up to 360 are not reduced, so 360 stays 360 with BlnBetween360
	''' True. With False the result is folded into [-180, 180]: 540 becomes 180 and -300 becomes 60.
	''' </summary>
	Public Shared Function ShrinkAngleDegree(ByVal DegreeAngle As Double, ByVal BlnBetween360 As Boolean) As Double
		Dim n As Integer
		Dim Angulo As Double
		If (System.Math.Abs(DegreeAngle) > 360) Then
			n = CInt(Fix(DegreeAngle / 360))
			Angulo = DegreeAngle - (n * 360)
		Else
			Angulo = DegreeAngle
		End If
		If Not BlnBetween360 Then
			If (Angulo > 180) Then
				Angulo = Angulo - 360
			ElseIf Angulo < -180 Then
				Angulo = Angulo + 360
			End If
		End If
		Return Angulo
	End Function

	''' <summary>
	''' Radian version of ShrinkAngleDegree. For example, 7 becomes about 0.717, and with False -4
	''' becomes -4 + 2*pi, about 2.283. Angles beyond about 1.3e10 radians make CInt throw
	''' OverflowException.
	''' </summary>
	Public Shared Function ShrinkAngle(ByVal RadAngle As Double, ByVal BlnBetween360 As Boolean) As Double
		Dim n As Integer
		Dim Angulo As Double
		If System.Math.Abs(RadAngle) > Pi2 Then
			n = CInt(Fix(RadAngle / Pi2))
			Angulo = RadAngle - (n * Pi2)
		Else
			Angulo = RadAngle
		End If
		If Not BlnBetween360 Then
			If (Angulo > System.Math.PI) Then
				Angulo = Angulo - Pi2
			ElseIf Angulo < -System.Math.PI Then
				Angulo = Angulo + Pi2
			End If
		End If
		Return Angulo
	End Function

	''' <summary>
	''' Returns a vector with CB's module pointing at the absolute angle given; CB's own direction
	''' is discarded rather than added to.
	''' </summary>
	Public Shared Function RotateVector(ByVal CB As ComplexUndefinied, ByVal angle As Double) As ComplexUndefinied
		Dim mod1 As Double
		mod1 = CB.Module
		Return (New ComplexUndefinied(mod1 * System.Math.Cos(angle), mod1 * System.Math.Sin(angle)))

	End Function

	''' <summary>
	''' 10^s for s below 34, otherwise intOverflow (1e30). Values just under the cut-off, such as
	''' 10^33.9 (about 7.9e33), are larger than the sentinel.
	''' </summary>
	Public Shared Function Exp10(ByVal s As Double) As Double
		If (s < 34) Then
			Return (10 ^ s)
		Else
			Return intOverflow
		End If
	End Function

	''' <summary>
	''' e^s below 80, otherwise intOverflow; e^80 is about 5.5e34.
	''' </summary>
	Public Shared Function Exp(ByVal s As Double) As Double
		If (s < 80) Then
			Return (Neper ^ s)
		Else
			Return intOverflow
		End If
	End Function

	''' <summary>
	''' 2^s below 110, otherwise intOverflow; 2^110 is about 1.3e33.
	''' </summary>
	Public Shared Function Exp2(ByVal s As Double) As Double
		If (s < 110) Then
			Return (2 ^ s)
		Else
			Return intOverflow
		End If
	End Function

	''' <summary>
	''' Inverse of DeciBell, 10^(s/20): 20 dB gives 10 and -6 dB gives about 0.501. s of 680 or more
	''' hits the Exp10 cut-off.
	''' </summary>
	Public Shared Function InvDeciBell(ByVal s As Double) As Double
		Return BVMathFunctions.Exp10(s / 20)
	End Function


	''' <summary>
	''' 20*log10 for amplitude ratios; zero as well as negative values return -intOverflow and
	''' record ECantBeNegative.
	''' </summary>
	Public Shared Function DeciBell(ByVal Value As Double) As Double
		If (Value > 0) Then
			Return (20 * System.Math.Log10(Value))
		Else
			BVMathFunctions.BlnError = TypeOfError.ECantBeNegative
			Return -intOverflow
		End If
	End Function

	''' <summary>
	''' Truncates |Valor| rather than rounding it, and restores the sign afterwards. Values of 1 or
	''' more keep NroDec+1 leading digits: 1234.567 with 2 becomes 1230. Smaller values scale by the
	''' decade first: 0.012345 with 2 becomes 0.012, and 0.5678 with 2 becomes 0.56.
	''' </summary>
	Public Shared Function RoundNumber(ByVal Valor As Double, ByVal NroDec As Integer) As Double
		Dim ScaleValue, ScaleLog, Value1, ValAbs As Double
		If Valor = 0 Then
			Value1 = 0
		Else
			ValAbs = System.Math.Abs(Valor)
			ScaleValue = 10 ^ NroDec
			ScaleLog = System.Math.Log10(ValAbs)
			If (ScaleLog < 0) Then
				ScaleLog = -Microsoft.VisualBasic.Fix(ScaleLog)
				ScaleLog = 10 ^ ScaleLog
				Value1 = Int(ValAbs * ScaleLog * ScaleValue) / ScaleLog / ScaleValue
			Else
				ScaleLog = Int(ScaleLog)
				ScaleLog = 10 ^ ScaleLog
				Value1 = (Int((ValAbs * ScaleValue) / ScaleLog) * ScaleLog) / ScaleValue
			End If
			If Valor < 0 Then
				Value1 = -Value1
			End If
		End If
		Return Value1
	End Function


	''' <summary>
	''' Fractional part of log10|v|, the position of v between its decade bounds in [0, 1). Example:
	''' 200 gives 2.301 minus 2, which is 0.301. Negative v uses its magnitude.
	''' </summary>
	Public Shared Function BetweenDecadePercent(ByVal v As Double) As Double
		Dim Aus As Double
		Dim Abs As Double
		If v > 0 Then
			Aus = System.Math.Log10(v)
			Abs = System.Math.Floor(Aus)
			Return Aus - Abs
		Else
			Return BetweenDecadePercent(-v)
		End If
	End Function

	''' <summary>
	''' Int floors, so negative values move away from zero: -1.234 with 2 decimals gives -1.24,
	''' while 1.234 gives 1.23.
	''' </summary>
	Public Shared Function Decimales(ByVal Valor As Double, ByVal NroDec As Integer) As Double
		Dim Scale As Double = 10 ^ NroDec
		Decimales = Int(Valor * Scale) / Scale
	End Function

	''' <summary>
	''' Decade exponent floor(log10|v|): 250 gives 2 and 0.05 gives -2. Zero returns 1.
	''' </summary>
	Public Shared Function Order(ByVal Valor As Double) As Double
		Dim Aux As Double
		If Valor <> 0 Then
			Aux = System.Math.Abs(Valor)
			Aux = System.Math.Log10(Aux)
			Return Int(Aux)
		Else
			Return 1
		End If
	End Function


	''' <summary>
	''' Moves a value one 1-2-5 scale step up or down by module. If RoundLog already changes the
	''' value, that snapped value is the answer. Otherwise the magnitude is doubled or halved and
	''' snapped again, so repeated calls keep moving. Example: up from 2, RoundLog gives 2 again, so
	''' 4 is snapped to 5; down from 5, 2.5 is snapped to 2.
	''' </summary>
	Public Shared Function ChangeValueLog(ByVal Valor As Double, ByVal ChangeModuleUp As Boolean) As Double
		Dim Aux As Double
		Aux = RoundLog(Valor, ChangeModuleUp)
		If Valor <> Aux Then
			ChangeValueLog = Aux
		Else
			Aux = System.Math.Abs(Aux)
			If ChangeModuleUp Then
				Aux = 2 * Aux
			Else
				Aux = 0.5 * Aux
			End If
			ChangeValueLog = RoundLog(Aux, ChangeModuleUp)
			If Valor < 0 Then
				ChangeValueLog = -ChangeValueLog
			Else
			End If
		End If
	End Function

	''' <summary>
	''' Truncates to NumberDigits significant digits. Example: 98765 with 2 digits has Order 4, so
	''' it is divided by 10^3 to get 98 and multiplied back to 98000.
	''' </summary>
	Public Shared Function RoundMoreClose(ByVal Value As Double, ByVal NumberDigits As Integer) As Double
		Dim valAbs As Double
		Dim val1, NewNumber As Double
		valAbs = System.Math.Abs(Value)
		val1 = Order(valAbs)
		valAbs = Int(valAbs / 10 ^ (val1 - NumberDigits + 1))
		NewNumber = valAbs * 10 ^ (val1 - NumberDigits + 1)
		If Value < 0 Then
			NewNumber = -NewNumber
		End If
		Return NewNumber
	End Function

	''' <summary>
	''' Snaps |Value| to the 1-2-5 series of its decade, with val2 being |Value| scaled into [1, 10)
	''' by Order. Rounding up picks the first tick at or above, rounding down the tick below: 3.2
	''' gives 5 up and 2 down, and 0.034 gives 0.05 up and 0.02 down. Zero has Order 1 and val2 0,
	''' giving 5 up and 2 down. The sign is restored at the end.
	''' </summary>
	Public Shared Function RoundLog(ByVal Value As Double, ByVal RoundModuleUp As Boolean) As Double
		Dim valAbs As Double
		Dim val1, val2 As Double
		val2 = Value
		val1 = Order(val2)
		val2 = System.Math.Abs(val2) / (10 ^ val1)
		If (RoundModuleUp) Then
			If (val2 <= 0.5) Then
				valAbs = 0.5 * (10 ^ val1)
			ElseIf (val2 <= 1) Then
				valAbs = 1 * (10 ^ val1)
			ElseIf (val2 <= 2) Then
				valAbs = 2 * (10 ^ val1)
			ElseIf (val2 <= 5) Then
				valAbs = 5 * (10 ^ val1)
			ElseIf (val2 <= 10) Then
				valAbs = 10 * (10 ^ val1)
			Else
				Debugger.Break()
				valAbs = 1000
			End If
		Else
			If (val2 < 0.5) Then
				valAbs = 0.2 * (10 ^ val1)
			ElseIf (val2 < 1) Then
				valAbs = 0.5 * (10 ^ val1)
			ElseIf (val2 < 2) Then
				valAbs = 1 * (10 ^ val1)
			ElseIf (val2 < 5) Then
				valAbs = 2 * (10 ^ val1)
			ElseIf (val2 < 10) Then
				valAbs = 5 * (10 ^ val1)
			Else
				Debugger.Break()
				valAbs = 1000
			End If
		End If
		If (Value < 0) Then
			valAbs = -valAbs
		Else
		End If
		Return valAbs
	End Function

	''' <summary>
	''' Gauss-Jordan elimination with full pivoting, in place: afterwards a holds the inverse of the
	''' n-by-n matrix and b(row)(col) holds the solutions for m right-hand sides. The arrays are
	''' reference types, so the caller sees these changes despite ByVal. Each pass takes the largest
	''' |a(j,k)| among unpivoted rows and columns, swaps it onto the diagonal, scales that row by
	''' 1/pivot and clears the column in every other row.
	''' </summary>
	Public Sub gaussj(ByVal a(,) As Double, ByVal n As Integer, ByVal b As Double()(), ByVal m As Integer)
		Dim big, dum As Double
		Dim i, icol, irow, j, k, l, ll As Integer
		Dim pivinv As Double
		Dim temp As Double

		Dim indxc() As Integer = New Integer(n) {}
		Dim indxr() As Integer = New Integer(n) {}
		Dim ipiv() As Integer = New Integer(n) {}

		icol = 0
		irow = 0

		For j = 0 To n - 1
			ipiv(j) = 0
		Next j
		For i = 0 To n - 1
			big = 0
			For j = 0 To n - 1
				If ipiv(j) <> 1 Then
					For k = 0 To n - 1
						If ipiv(k) = 0 Then
							If (System.Math.Abs(a(j, k)) >= big) Then
								big = System.Math.Abs(a(j, k))
								irow = j
								icol = k
							End If
						End If
					Next k
				End If
			Next j
			' ipiv counts the uses of each column, so a column already at 1 is skipped in later
			' pivot searches.
			ipiv(icol) = ipiv(icol) + 1
			If Not (irow = icol) Then
				For l = 0 To n - 1
					temp = a(irow, l)
					a(irow, l) = a(icol, l)
					a(icol, l) = temp
				Next l
				For l = 0 To m - 1
					temp = b(irow)(l)
					b(irow)(l) = b(icol)(l)
					b(icol)(l) = temp
				Next l
			End If
			indxr(i) = irow
			indxc(i) = icol
			' A zero pivot only sends a Singular Matrix message and execution continues; the
			' Double division that follows then gives infinity, so the output contains infinities
			' or NaN.
			If (a(icol, icol) = 0) Then
				garviTor.MessageManager.Send(Me, New MessageEventArgs("Singular Matrix", MessageEventArgs.EMessageType.Error))
			End If
			pivinv = 1 / a(icol, icol)
			' Setting the pivot to 1 before scaling leaves pivinv in its place, which is how the
			' inverse is built in the same storage as a.
			a(icol, icol) = 1
			For l = 0 To n - 1
				a(icol, l) = a(icol, l) * pivinv
			Next l
			For l = 0 To m - 1
				b(icol)(l) = b(icol)(l) * pivinv
			Next l
			For ll = 0 To n - 1
				If (ll <> icol) Then
					dum = a(ll, icol)
					a(ll, icol) = 0
					For l = 0 To n - 1
						a(ll, l) = a(ll, l) - a(icol, l) * dum
					Next l
					For l = 0 To m - 1
						b(ll)(l) = b(ll)(l) - b(icol)(l) * dum
					Next l
				End If
			Next ll
		Next i
		' Undoes the recorded row interchanges as column swaps in reverse order, so a ends as the
		' inverse of the original matrix rather than of a permuted one.
		For l = n - 1 To 0 Step -1
			If (indxr(l) <> indxc(l)) Then
				For k = 0 To n - 1
					temp = a(k, indxr(l))
					a(k, indxr(l)) = a(k, indxc(l))
					a(k, indxc(l)) = temp
				Next k
			End If
		Next l
	End Sub

	Public Shared Sub SWAP(ByRef a As Object, ByRef b As Object)
		Dim temp As Object
		temp = a
		a = b
		b = temp
	End Sub

#End Region

	''' <summary>
	''' Smallest power of two strictly above Value, 2^(floor(log2 Value) + 1); for example 5 gives
	''' 8. An exponent of 62 or more gives Long.MaxValue and EOverFlow, Value &lt;= 0 returns 2 with
	''' ECantBeNegative, and any exception returns -1.
	''' </summary>
	Public Shared Function NextPowerOfTwo(ByVal Value As Double) As Long
		Dim outValue, intValue As Long
		Try
			If Value > 0 Then
				intValue = System.Math.Floor(System.Math.Log(Value, 2))
				If intValue < 62 Then
					outValue = 2 ^ (intValue + 1)
				Else
					outValue = Long.MaxValue
					BVMathFunctions.BlnError = TypeOfError.EOverFlow
				End If

			Else
				BVMathFunctions.BlnError = TypeOfError.ECantBeNegative
				Return 2
			End If
		Catch ex As Exception
			Return -1
		End Try
		Return outValue
	End Function

	''' <summary>
	''' Computes 2^(ceil(log2 Value) - 1): 5 gives 4 and 100 gives 64. Values in (1, 2] return 2;
	''' values in (0, 1] return 2 with ECantBeNegative; Value &lt;= 0 records ECantBeNegative and
	''' returns 0. Any exception returns -1.
	''' </summary>
	Public Shared Function PreviousPowerOfTwo(ByVal Value As Double) As Long
		Dim outValue, intValue As Long
		Try
			If Value > 0 Then
				If Value > 1 Then
					intValue = System.Math.Ceiling(System.Math.Log(Value, 2))
					If intValue > 1 Then
						If intValue < 64 Then
							outValue = CType(2 ^ (intValue - 1), Long)
						Else
							outValue = Long.MaxValue
							BVMathFunctions.BlnError = TypeOfError.EOverFlow
						End If
					Else
						Return 2
					End If
				Else
					outValue = 2
					BVMathFunctions.BlnError = TypeOfError.ECantBeNegative
				End If
			Else
				BVMathFunctions.BlnError = TypeOfError.ECantBeNegative
			End If
		Catch ex As Exception
			Return -1
		End Try
		Return outValue
	End Function

End Class
