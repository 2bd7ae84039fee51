''' <summary>
''' Holds one complex number as a pair of doubles whose meaning follows intETypeOfComplex: real and
''' imaginary parts in binomial mode, modulus and angle in polar mode. The value accessors check the
''' mode and either return the stored field or convert through BVMathFunctions, and setters write
''' back in the current mode, so only the constructors and ConvertTo change the representation.
''' AngleType only chooses whether Angle reads and writes degrees or radians, while intY is treated
''' as radians. Addition, subtraction and multiplication work on Real and Imaginary and return
''' binomial values; division by a complex number builds a polar result.
''' </summary>
<System.ComponentModel.TypeConverter(GetType(CYSANEX.Math.ComplexUTypeConverter))> _
<System.Serializable()> _
Public Structure ComplexUndefinied
    Implements System.ICloneable
    ''' <summary>
    ''' Their meaning depends on intETypeOfComplex, so the accessors check the mode before using
    ''' them.
    ''' </summary>
    Private intX, intY As Double
    ''' <summary>
    ''' Set only by the constructors and ConvertTo; the property setters keep it and convert
    ''' incoming values into it.
    ''' </summary>
    Private intETypeOfComplex As CYSANEX.Math.ETypeOfComplex
    ''' <summary>
    ''' Affects only the units that Angle and the polar ToString use; changing it never rescales
    ''' intY.
    ''' </summary>
    Private intAngleType As CYSANEX.Math.EAngleType

    Shared Sub New()
        Dim intInit As ComplexUndefinied
        intInit.intAngleType = EAngleType.Radians
        intInit.intX = 0
        intInit.intY = 0
        intInit.intETypeOfComplex = CYSANEX.Math.ETypeOfComplex.Binomical
    End Sub
    ''' <summary>
    ''' Me.New() zeroes every field first; the number is then stored in binomial mode as (initReal,
    ''' 0) with AngleType Radians.
    ''' </summary>
    Public Sub New(ByVal initReal As Double)
        Me.New()
        intAngleType = EAngleType.Radians
        Me.intX = initReal
        Me.intY = 0
        Me.intETypeOfComplex = CYSANEX.Math.ETypeOfComplex.Binomical
    End Sub
    Public Sub New(ByVal initReal As Double, ByVal initImaginary As Double)
        Me.New()
        intAngleType = EAngleType.Radians
        Me.intX = initReal
        Me.intY = initImaginary
        Me.intETypeOfComplex = CYSANEX.Math.ETypeOfComplex.Binomical
    End Sub
    Public Sub New(ByVal initBinomic As CYSANEX.Math.ComplexBinomical)
        Me.New()
        Me.intX = initBinomic.Real
        intAngleType = EAngleType.Radians
        Me.intY = initBinomic.Imaginario
        Me.intETypeOfComplex = CYSANEX.Math.ETypeOfComplex.Binomical
    End Sub
    ''' <summary>
    ''' The modulus and angle are stored as given and the value is in polar mode, so later Real and
    ''' Imaginary reads convert through PolarToBinomic.
    ''' </summary>
    Public Sub New(ByVal initPolar As ComplexPolar)
        Me.New()
        Me.intX = initPolar.Modulo
        intAngleType = EAngleType.Radians
        Me.intY = initPolar.Angulo
        Me.intETypeOfComplex = CYSANEX.Math.ETypeOfComplex.Polar
    End Sub
    Public Property AngleType() As CYSANEX.Math.EAngleType
        Get
            Return intAngleType
        End Get
        Set(ByVal NewAngleType As CYSANEX.Math.EAngleType)
            intAngleType = NewAngleType
        End Set
    End Property
    Public ReadOnly Property TypeOfComplex() As CYSANEX.Math.ETypeOfComplex
        Get
            Return intETypeOfComplex
        End Get
    End Property
    Public Property Real() As Double
        Get
            If intETypeOfComplex = CYSANEX.Math.ETypeOfComplex.Binomical Then Return Me.intX
            ' In polar mode the real part is computed again on each read.
            Return CYSANEX.Math.BVMathFunctions.PolarToBinomic(Me.intX, Me.intY).Real
        End Get
        Set(ByVal Value As Double)
            If intETypeOfComplex = CYSANEX.Math.ETypeOfComplex.Binomical Then
                Me.intX = Value
            Else
                ' The conversion, which reads the current Imaginary, is evaluated before either
                ' field is overwritten, so the imaginary part survives and the new pair is stored
                ' back as modulus and angle.
                With CYSANEX.Math.BVMathFunctions.BinomicToPolar(Value, Me.Imaginary)
                    Me.intX = .Modulo
                    Me.intY = .Angulo
                End With
            End If
        End Set
    End Property
    Public Property Imaginary() As Double
        Get
            If intETypeOfComplex = CYSANEX.Math.ETypeOfComplex.Binomical Then Return Me.intY
            Return CYSANEX.Math.BVMathFunctions.PolarToBinomic(Me.intX, Me.intY).Imaginario
        End Get
        Set(ByVal Value As Double)
            If intETypeOfComplex = CYSANEX.Math.ETypeOfComplex.Binomical Then
                Me.intY = Value
            Else
                ' Mirror of the Real setter: Me.Real is read before the fields change, keeping the
                ' real part while the imaginary part is replaced.
                With CYSANEX.Math.BVMathFunctions.BinomicToPolar(Me.Real, Value)
                    Me.intX = .Modulo
                    Me.intY = .Angulo
                End With
            End If
        End Set
    End Property
    Public Property [Module]() As Double
        Get
            If intETypeOfComplex = CYSANEX.Math.ETypeOfComplex.Polar Then Return Me.intX
            Return CYSANEX.Math.BVMathFunctions.BinomicToPolar(Me.intX, Me.intY).Modulo
        End Get
        Set(ByVal Value As Double)
            If intETypeOfComplex = CYSANEX.Math.ETypeOfComplex.Polar Then
                Me.intX = Value
            Else
                ' In binomial mode only intX is replaced, with the value BVMathFunctions.Real
                ' gives for the new modulus and the stored imaginary part; intY is left unchanged.
                Me.intX = CYSANEX.Math.BVMathFunctions.Real(Value, Me.intY)
            End If
        End Set
    End Property
    Public Property Angle() As Double
        Get
            ' In polar mode the stored angle is returned directly; in binomial mode it comes from
            ' BinomicToPolar, and Degrees mode converts either result with Rad2Degree.
            If intAngleType = EAngleType.Radians Then
                If intETypeOfComplex = CYSANEX.Math.ETypeOfComplex.Polar Then Return Me.intY
                Return CYSANEX.Math.BVMathFunctions.BinomicToPolar(Me.intX, Me.intY).Angulo
            Else
                If intETypeOfComplex = CYSANEX.Math.ETypeOfComplex.Polar Then Return CYSANEX.Math.BVMathFunctions.Rad2Degree(Me.intY, False)
                Return CYSANEX.Math.BVMathFunctions.Rad2Degree(CYSANEX.Math.BVMathFunctions.BinomicToPolar(Me.intX, Me.intY).Angulo, False)
            End If
        End Get
        Set(ByVal Value As Double)
            If intAngleType = EAngleType.Radians Then
                If intETypeOfComplex = CYSANEX.Math.ETypeOfComplex.Polar Then
                    Me.intY = Value
                Else
                    ' In binomial mode the new angle is applied by storing the binomial form of
                    ' RotateVector(Me, Value), so the structure stays binomial.
                    Me.Binomical = CYSANEX.Math.BVMathFunctions.RotateVector(Me, Value).Binomical
                End If
            Else
                If intETypeOfComplex = CYSANEX.Math.ETypeOfComplex.Polar Then
                    ' In Degrees mode the value is converted to radians first, because intY holds
                    ' radians.
                    Me.intY = CYSANEX.Math.BVMathFunctions.Degree2Rad(Value, False)
                Else
                    Me.Binomical = CYSANEX.Math.BVMathFunctions.RotateVector(Me, CYSANEX.Math.BVMathFunctions.Degree2Rad(Value, False)).Binomical
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Hidden from property grids; Real and Imaginary are the browsable view of the same data.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Public Property Binomical() As CYSANEX.Math.ComplexBinomical
        Get
            If intETypeOfComplex = CYSANEX.Math.ETypeOfComplex.Binomical Then Return New CYSANEX.Math.ComplexBinomical(intX, intY)
            Return CYSANEX.Math.BVMathFunctions.PolarToBinomic(Me.intX, Me.intY)
        End Get
        Set(ByVal Value As CYSANEX.Math.ComplexBinomical)
            ' The setter never changes the mode: a polar value converts the incoming pair with
            ' BinomicToPolar before storing it.
            If intETypeOfComplex = CYSANEX.Math.ETypeOfComplex.Binomical Then
                intX = Value.Real
                intY = Value.Imaginario
            Else
                With CYSANEX.Math.BVMathFunctions.BinomicToPolar(Value)
                    intX = .Modulo
                    intY = .Angulo
                End With
            End If
        End Set
    End Property
    <System.ComponentModel.Browsable(False)> _
    Public Property Polar() As CYSANEX.Math.ComplexPolar
        Get
            If intETypeOfComplex = CYSANEX.Math.ETypeOfComplex.Polar Then Return New ComplexPolar(intX, intY)
            Return CYSANEX.Math.BVMathFunctions.BinomicToPolar(Me.intX, Me.intY)
        End Get
        Set(ByVal Value As CYSANEX.Math.ComplexPolar)
            ' Mirror of Binomical: in binomial mode the incoming modulus and angle are converted
            ' with PolarToBinomic and stored as real and imaginary parts.
            If intETypeOfComplex = CYSANEX.Math.ETypeOfComplex.Polar Then
                intX = Value.Modulo
                intY = Value.Angulo
            Else
                With CYSANEX.Math.BVMathFunctions.PolarToBinomic(Value)
                    intX = .Real
                    intY = .Imaginario
                End With
            End If
        End Set
    End Property
    Public ReadOnly Property IsInfinity() As Boolean
        Get
            ' Checks the raw fields, so in polar mode an infinite modulus or angle counts; the
            ' division and power operators signal overflow by setting both parts to positive
            ' infinity.
            Return If(Not Double.IsInfinity(Me.intX) AndAlso Not Double.IsInfinity(Me.intY), False, True)
        End Get
    End Property
    Public ReadOnly Property IsZero() As Boolean
        Get
            ' Uses Real and Imaginary rather than the raw fields, so the test works the same in
            ' both modes.
            Return If(Me.Real <> 0 OrElse Me.Imaginary <> 0, False, True)
        End Get
    End Property

    ' /// <summary>
    ' /// Función que obtiene la expresión binomica del número complejo
    ' /// </summary>
    ' /// <returns>String</returns>
    Public Overrides Function ToString() As String
        Return Me.ToString(CYSANEX.Math.ETypeOfComplex.Binomical)
    End Function
    ' /// <summary>
    ' /// Función que obtiene la expresión del número complejo del tipo especificado
    ' /// </summary>
    ' /// <param name="TypeOfComplex">CYSANEX.Math.ETypeOfComplex</param>
    ' /// <returns>String</returns>
    Public Overloads Function ToString(ByVal TypeOfComplex As CYSANEX.Math.ETypeOfComplex) As String
        ' Binomial text puts the sign before j and the absolute value after it, e.g. Real 3 and
        ' Imaginary -4 give "3 -j*4", which Parse reads back.
        If TypeOfComplex = ETypeOfComplex.Binomical Then
            If Me.Imaginary >= 0 Then
                Return Me.Real.ToString + " +j*" + Me.Imaginary.ToString
            Else
                Return Me.Real.ToString + " -j*" + System.Math.Abs(Me.Imaginary).ToString
            End If
        Else
            ' Polar text shows Angle in the current AngleType units, e.g. modulus 2 and Angle 90
            ' give "2 e^(+j*90)"; Parse returns False for this form because the text before "+j*"
            ' is not a number.
            If Me.Angle >= 0 Then
                Return Me.Module.ToString + " e^(+j*" + Me.Angle.ToString + ")"
            Else
                Return Me.Module.ToString + " e^(-j*" + System.Math.Abs(Me.Angle).ToString + ")"
            End If
        End If
    End Function
    ' /// <summary>
    ' /// Procedimiento que convierte el número complejo a del tipo especificado (Binomico o polar)
    ' /// </summary>
    ' /// <param name="TypeOfComplex">CYSANEX.Math.ETypeOfComplex</param>
    Public Sub ConvertTo(ByVal TypeOfComplex As CYSANEX.Math.ETypeOfComplex, ByVal Convert As Boolean)
        ' With Convert True the stored pair is converted so the number stays the same; with False
        ' only the mode flag changes and the same two doubles are reinterpreted, e.g. binomial (0,
        ' 1) becomes modulus 0 and angle 1.
        If Convert Then
            ' Asking for the mode already in use leaves the fields untouched.
            If intETypeOfComplex <> TypeOfComplex Then
                If TypeOfComplex = ETypeOfComplex.Binomical Then
                    With CYSANEX.Math.BVMathFunctions.PolarToBinomic(intX, intY)
                        intX = .Real
                        intY = .Imaginario
                    End With
                Else
                    With CYSANEX.Math.BVMathFunctions.BinomicToPolar(intX, intY)
                        intX = .Modulo
                        intY = .Angulo
                    End With
                End If
                intETypeOfComplex = TypeOfComplex
            End If
        Else
            intETypeOfComplex = TypeOfComplex
        End If
    End Sub
    ' /// <summary>
    ' /// Función que clona el número complejo
    ' /// </summary>
    ' /// <returns>Object</returns>
    Public Function Clone() As Object Implements ICloneable.Clone
        ' Rebuilds through the Binomical or Polar constructor, so the copy keeps the mode but its
        ' AngleType resets to Radians.
        If TypeOfComplex = ETypeOfComplex.Binomical Then
            Return New ComplexUndefinied(Binomical)
        Else
            Return New ComplexUndefinied(Polar)
        End If
    End Function
    ' /// <summary>
    ' /// Función que asigna un valor al número complejo
    ' /// </summary>
    ' /// <param name="str">String</param>
    ' /// <returns>Boolean</returns>
    Public Function Parse(ByVal str As String) As Boolean
        Try
            Dim IPos As Integer
            ' Tokens are tried in this order and the first one found splits the text, with starred
            ' markers ahead of bare ones and the bare "j" last, so "3 -j*4" splits on "-j*" and
            ' not on "j"; CompareMethod.Text also matches "J".
            Dim strPosReal() As String = {"+j*", "-j*", "j*", "+j", "-j", "+ j", "- j", "j"}

            str = Trim(str)

            ' Each pass also accepts a plain number: on the first token that is absent, an
            ' IsNumeric string sets Real and clears Imaginary, e.g. "2.5" or "-3".
            For y As Integer = 0 To strPosReal.GetUpperBound(0)
                IPos = InStr(str, strPosReal(y), CompareMethod.Text)
                If IPos > 0 Then
                    If IPos = 1 Then
                        ' Token at the start means no real part; Right takes the Len(str) -
                        ' Len(token) - IPos + 1 characters after the token, e.g. "-j*2" gives "2",
                        ' then Real 0 and the sign flip below make -2.
                        Me.Imaginary = CDbl(Trim(Microsoft.VisualBasic.Right(str, Len(str) - Len(strPosReal(y)) - IPos + 1)))
                        Me.Real = 0
                    Else
                        ' Example "3 -j*4": "-j*" is at position 3, so Left takes "3 " for the
                        ' real part and Right takes 6 - 3 - 3 + 1 = 1 character, "4".
                        Me.Real = CDbl(Trim(Microsoft.VisualBasic.Left(str, IPos - 1)))
                        Me.Imaginary = CDbl(Trim(Microsoft.VisualBasic.Right(str, Len(str) - Len(strPosReal(y)) - IPos + 1)))
                    End If
                    ' The sign is carried by the token, so the number after it is read unsigned
                    ' and negated here for "-j*", "-j" and "- j".
                    If strPosReal(y).StartsWith("-") Then Me.Imaginary = -Me.Imaginary
                    Return True
                ElseIf IsNumeric(str) Then
                    Me.Real = CDbl(str)
                    Me.Imaginary = 0
                    Return True
                End If
            Next
            ' Reached when no token is found and the text is not numeric, which includes an empty
            ' string.
            Return False
        Catch oex As Exception
            Return False
        End Try
    End Function
    ' /// <summary>
    ' /// Función que obtiene el número complejo conjugado
    ' /// </summary>
    ' /// <returns>ComplexUndefinied</returns>
    Public Function GetConjugated() As ComplexUndefinied
        ' The result is binomial whatever mode this value is in.
        Return New ComplexUndefinied(Me.Real, -Me.Imaginary)
    End Function
    ' /// <summary>
    ' /// Procedimiento que evalua si un numero complejo es igual a uno pasado por parámetro
    ' /// </summary>
    ' /// <param name="A">CYSANEX.Math.ComplexUndefinied</param>
    ' /// <returns>Boolean</returns>
    Public Function IsEqual(ByVal A As CYSANEX.Math.ComplexUndefinied) As Boolean
        ' Compares the stored pairs field by field without looking at either mode; = and <>
        ' compare Real and Imaginary instead.
        If A.intX = Me.intX And A.intY = Me.intY Then Return True
        Return False
    End Function
    ' /// <summary>
    ' /// Procedimiento que evalua si un numero complejo es conjugado con uno pasado por parámetro
    ' /// </summary>
    ' /// <param name="A">CYSANEX.Math.ComplexUndefinied</param>
    ' /// <returns>Boolean</returns>
    Public Function IsConjugate(ByVal A As CYSANEX.Math.ComplexUndefinied) As Boolean
        ' Needs equal intX and negated intY: in binomial mode equal real and opposite imaginary
        ' parts, in polar mode equal modulus and opposite angle.
        If A.intX = Me.intX And A.intY = -Me.intY Then Return True
        Return False
    End Function

#Region "Operators"
    Public Shared Operator <>(ByVal Z1 As CYSANEX.Math.ComplexUndefinied, ByVal Z2 As CYSANEX.Math.ComplexUndefinied) As Boolean
        ' Equality operators go through Real and Imaginary, so operands in different modes compare
        ' as the same kind of number; the comparison is exact, with no tolerance.
        If Z1.Real <> Z2.Real OrElse Z1.Imaginary <> Z2.Imaginary Then Return True
        Return False
    End Operator
    Public Shared Operator <>(ByVal R As Double, ByVal Z As CYSANEX.Math.ComplexUndefinied) As Boolean
        ' A real number differs from Z whenever Z has a nonzero imaginary part.
        If R <> Z.Real OrElse Z.Imaginary <> 0 Then Return True
        Return False
    End Operator
    Public Shared Operator <>(ByVal Z As CYSANEX.Math.ComplexUndefinied, ByVal R As Double) As Boolean
        If Z.Real <> R OrElse Z.Imaginary <> 0 Then Return True
        Return False
    End Operator
    Public Shared Operator =(ByVal Z1 As CYSANEX.Math.ComplexUndefinied, ByVal Z2 As CYSANEX.Math.ComplexUndefinied) As Boolean
        If Z1.Real = Z2.Real AndAlso Z1.Imaginary = Z2.Imaginary Then Return True
        Return False
    End Operator
    Public Shared Operator =(ByVal R As Double, ByVal Z As CYSANEX.Math.ComplexUndefinied) As Boolean
        If R = Z.Real AndAlso 0 = Z.Imaginary Then Return True
        Return False
    End Operator
    Public Shared Operator =(ByVal Z As CYSANEX.Math.ComplexUndefinied, ByVal R As Double) As Boolean
        If Z.Real = R AndAlso 0 = Z.Imaginary Then Return True
        Return False
    End Operator
    '  '/// <summary>
    '  '/// Función que suma dos complejos
    '  '/// </summary>
    '  '/// <param name="Z1">ComplexUndefinied</param>
    '  '/// <param name="Z2">ComplexUndefinied</param>
    '  '/// <returns>ComplexUndefinied</returns>
    Public Shared Operator +(ByVal Z As CYSANEX.Math.ComplexUndefinied, ByVal R As Double) As CYSANEX.Math.ComplexUndefinied
        ' Results of +, - and * are built with the two-double constructor, so they are binomial
        ' with AngleType Radians.
        Return New CYSANEX.Math.ComplexUndefinied(R + Z.Real, Z.Imaginary)
    End Operator
    ' /// <summary>
    ' /// Función que suma dos complejos
    ' /// </summary>
    ' /// <param name="Z1">ComplexUndefinied</param>
    ' /// <param name="Z2">ComplexUndefinied</param>
    ' /// <returns>ComplexUndefinied</returns>
    Public Shared Operator +(ByVal R As Double, ByVal Z As CYSANEX.Math.ComplexUndefinied) As CYSANEX.Math.ComplexUndefinied
        Return New CYSANEX.Math.ComplexUndefinied(R + Z.Real, Z.Imaginary)
    End Operator
    ' /// <summary>
    ' /// Función que suma dos complejos
    ' /// </summary>
    ' /// <param name="Z1">ComplexUndefinied</param>
    ' /// <param name="Z2">ComplexUndefinied</param>
    ' /// <returns>ComplexUndefinied</returns>
    Public Shared Operator +(ByVal Z1 As CYSANEX.Math.ComplexUndefinied, ByVal Z2 As CYSANEX.Math.ComplexUndefinied) As CYSANEX.Math.ComplexUndefinied
        Return New CYSANEX.Math.ComplexUndefinied(Z1.Real + Z2.Real, Z1.Imaginary + Z2.Imaginary)
    End Operator
    ' /// <summary>
    ' /// Función que resta dos complejos
    ' /// </summary>
    ' /// <param name="Z1">ComplexUndefinied</param>
    ' /// <param name="Z2">ComplexUndefinied</param>
    ' /// <returns>ComplexUndefinied</returns>
    Public Shared Operator -(ByVal Z As CYSANEX.Math.ComplexUndefinied, ByVal R As Double) As CYSANEX.Math.ComplexUndefinied
        ' Built from the other operators: R - Z gives (R - Re, -Im) and negating it gives (Re - R,
        ' Im), e.g. (5 + 2j) - 3 becomes -(-2 - 2j) = 2 + 2j.
        Return -(R - Z)
    End Operator
    ' /// <summary>
    ' /// Función que resta dos complejos
    ' /// </summary>
    ' /// <param name="Z1">ComplexUndefinied</param>
    ' /// <param name="Z2">ComplexUndefinied</param>
    ' /// <returns>ComplexUndefinied</returns>
    Public Shared Operator -(ByVal R As Double, ByVal Z As CYSANEX.Math.ComplexUndefinied) As CYSANEX.Math.ComplexUndefinied
        Return New CYSANEX.Math.ComplexUndefinied(R - Z.Real, -Z.Imaginary)
    End Operator
    ' /// <summary>
    ' /// Función que resta dos complejos
    ' /// </summary>
    ' /// <param name="Z1">ComplexUndefinied</param>
    ' /// <param name="Z2">ComplexUndefinied</param>
    ' /// <returns>ComplexUndefinied</returns>
    Public Shared Operator -(ByVal Z1 As CYSANEX.Math.ComplexUndefinied, ByVal Z2 As CYSANEX.Math.ComplexUndefinied) As CYSANEX.Math.ComplexUndefinied
        Return New CYSANEX.Math.ComplexUndefinied(Z1.Real - Z2.Real, Z1.Imaginary - Z2.Imaginary)
    End Operator
    ' /// <summary>
    ' /// Función que resta dos complejos
    ' /// </summary>
    ' /// <param name="Z1">ComplexUndefinied</param>
    ' /// <param name="Z2">ComplexUndefinied</param>
    ' /// <returns>ComplexUndefinied</returns>
    Public Shared Operator -(ByVal Z As CYSANEX.Math.ComplexUndefinied) As CYSANEX.Math.ComplexUndefinied
        Return New CYSANEX.Math.ComplexUndefinied(-Z.Real, -Z.Imaginary)
    End Operator
    ' /// <summary>
    ' /// Función que multiplica dos complejos
    ' /// </summary>
    ' /// <param name="Z1">ComplexUndefinied</param>
    ' /// <param name="Z2">ComplexUndefinied</param>
    ' /// <returns>ComplexUndefinied</returns>
    Public Shared Operator *(ByVal R As Double, ByVal Z As CYSANEX.Math.ComplexUndefinied) As CYSANEX.Math.ComplexUndefinied
        Return New CYSANEX.Math.ComplexUndefinied(R * Z.Real, R * Z.Imaginary)
    End Operator
    ' /// <summary>
    ' /// Función que multiplica dos complejos
    ' /// </summary>
    ' /// <param name="Z1">ComplexUndefinied</param>
    ' /// <param name="Z2">ComplexUndefinied</param>
    ' /// <returns>ComplexUndefinied</returns>
    Public Shared Operator *(ByVal Z As CYSANEX.Math.ComplexUndefinied, ByVal R As Double) As CYSANEX.Math.ComplexUndefinied
        Return New CYSANEX.Math.ComplexUndefinied(R * Z.Real, R * Z.Imaginary)
    End Operator
    ' /// <summary>
    ' /// Función que multiplica dos complejos
    ' /// </summary>
    ' /// <param name="Z1">ComplexUndefinied</param>
    ' /// <param name="Z2">ComplexUndefinied</param>
    ' /// <returns>ComplexUndefinied</returns>
    Public Shared Operator *(ByVal Z1 As CYSANEX.Math.ComplexUndefinied, ByVal Z2 As CYSANEX.Math.ComplexUndefinied) As CYSANEX.Math.ComplexUndefinied
        ' (a + bj)(c + dj) = (ac - bd) + (bc + ad)j, e.g. (1 + 2j)(3 + 4j) gives -5 + 10j.
        Return New CYSANEX.Math.ComplexUndefinied(Z1.Real * Z2.Real - Z1.Imaginary * Z2.Imaginary, Z1.Imaginary * Z2.Real + Z1.Real * Z2.Imaginary)
    End Operator
    ' /// <summary>
    ' /// Función que divide el numerador complejo por el denominador también complejo
    ' /// </summary>
    ' /// <param name="Z1">ComplexUndefinied</param>
    ' /// <param name="Z2">ComplexUndefinied</param>
    ' /// <returns>ComplexUndefinied</returns>
    Public Shared Operator /(ByVal Z1 As CYSANEX.Math.ComplexUndefinied, ByVal Z2 As CYSANEX.Math.ComplexUndefinied) As CYSANEX.Math.ComplexUndefinied
        ' Divides in polar form, modulus ratio and angle difference, giving a polar-mode result;
        ' e.g. (1 + j)/(2j) has modulus √2/2 and angle π/4 - π/2 = -π/4, which is 0.5 - 0.5j.
        If Z2.Module <> 0 Then
            Return New CYSANEX.Math.ComplexUndefinied(New CYSANEX.Math.ComplexPolar(Z1.Module / Z2.Module, Z1.Polar.Angulo - Z2.Polar.Angulo))
        Else
            ' A zero-modulus divisor yields both parts positive infinity instead of throwing,
            ' which IsInfinity detects.
            Return New CYSANEX.Math.ComplexUndefinied(Double.PositiveInfinity, Double.PositiveInfinity)
        End If
    End Operator
    ' /// <summary>
    ' /// Función que divide el numerador real por el denominador complejo
    ' /// </summary>
    ' /// <param name="R">Double</param>
    ' /// <param name="Z">ComplexUndefinied</param>
    ' /// <returns>ComplexUndefinied</returns>
    Public Shared Operator /(ByVal R As Double, ByVal Z As CYSANEX.Math.ComplexUndefinied) As CYSANEX.Math.ComplexUndefinied
        If Z.Module <> 0 Then
            ' The reciprocal of Z has the inverse modulus and negated angle, here scaled by R.
            Return New CYSANEX.Math.ComplexUndefinied(New CYSANEX.Math.ComplexPolar(R / Z.Module, -Z.Polar.Angulo))
        Else
            Return New CYSANEX.Math.ComplexUndefinied(Double.PositiveInfinity, Double.PositiveInfinity)
        End If
    End Operator
    ' /// <summary>
    ' /// Función que divide el numerador complejo por el denominador real
    ' /// </summary>
    ' /// <param name="Z">ComplexUndefinied</param>
    ' /// <param name="R">Double</param>
    ' /// <returns>ComplexUndefinied</returns>
    Public Shared Operator /(ByVal Z As CYSANEX.Math.ComplexUndefinied, ByVal R As Double) As CYSANEX.Math.ComplexUndefinied
        ' A real divisor divides each part and gives a binomial result; zero is handled like a
        ' zero complex divisor.
        If R <> 0 Then
            Return New CYSANEX.Math.ComplexUndefinied(Z.Real / R, Z.Imaginary / R)
        Else
            Return New CYSANEX.Math.ComplexUndefinied(Double.PositiveInfinity, Double.PositiveInfinity)
        End If
    End Operator
    ' /// <summary>
    ' /// Función que calcula la expresión para Z1 elevado a Z2
    ' /// </summary>
    ' /// <param name="Z1">ComplexUndefinied</param>
    ' /// <param name="Z2">ComplexUndefinied</param>
    ' /// <returns>ComplexUndefinied</returns>
    Public Shared Operator ^(ByVal Z As CYSANEX.Math.ComplexUndefinied, ByVal R As Double) As CYSANEX.Math.ComplexUndefinied
        ' Both mixed powers wrap the real number as a binomial value with zero imaginary part and
        ' defer to the complex ^.
        Return Z ^ New CYSANEX.Math.ComplexUndefinied(R)
    End Operator
    ' /// <summary>
    ' /// Función que calcula la expresión para R elevado a Z2
    ' /// </summary>
    ' /// <param name="Z1">ComplexUndefinied</para>
    ' /// <param name="Z2">ComplexUndefinied</para>
    ' /// <returns>ComplexUndefinied</para>
    Public Shared Operator ^(ByVal R As Double, ByVal Z As CYSANEX.Math.ComplexUndefinied) As CYSANEX.Math.ComplexUndefinied
        Return New CYSANEX.Math.ComplexUndefinied(R) ^ Z
    End Operator
    ' /// <summary>
    ' /// Función que calcula la expresión para Z1 elevado a Z2
    ' /// </summary>
    ' /// <param name="Z1">ComplexUndefinied</para>
    ' /// <param name="Z2">ComplexUndefinied</para>
    ' /// <returns>ComplexUndefinied</para>
    Public Shared Operator ^(ByVal Z1 As CYSANEX.Math.ComplexUndefinied, ByVal Z2 As CYSANEX.Math.ComplexUndefinied) As CYSANEX.Math.ComplexUndefinied
        ' r starts as the default value, so its mode is the enumeration's zero value; results are
        ' written through the Real, Imaginary and Polar setters in that mode.
        Dim r As New CYSANEX.Math.ComplexUndefinied
        ' Zero base gives 1 for a zero exponent and 0 otherwise; a real base with a real exponent
        ' uses Math.Pow; every other case goes through exp(Z2·log Z1).
        If Z1.Imaginary = 0 Then
            If Z1.Real = 0 Then
                If Z2.Imaginary = 0 Then
                    If Z2.Real = 0 Then
                        r.Real = 1
                        r.Imaginary = 0
                    Else
                        r.Real = 0
                        r.Imaginary = 0
                    End If
                Else
                    r.Real = 0
                    r.Imaginary = 0
                End If
            Else
                If Z2.Imaginary = 0 Then
                    If Z2.Real = 0 Then
                        r.Real = 1
                        r.Imaginary = 0
                    Else
                        ' Math.Pow returns NaN for a negative base with a fractional exponent,
                        ' e.g. (-8)^(1/3); the imaginary part stays 0.
                        r.Real = System.Math.Pow(Z1.Real, Z2.Real)
                        r.Imaginary = 0
                    End If
                Else
                    If Z2.Imaginary = 0 And Z2.Real = 0 Then
                        r.Real = 1
                        r.Imaginary = 0
                    Else
                        Dim w As Double
                        Dim w1 As Double
                        Dim w2 As Double
                        Dim p As CYSANEX.Math.ComplexPolar
                        ' w2 is ln|Z1|, half the log of re² + im², and w1 is the angle
                        ' BVMathFunctions.Angle gives for Z1; with Z2 = c + dj, exp((c + dj)(w2 +
                        ' j·w1)) has modulus exp(c·w2 - d·w1) and angle d·w2 + c·w1.
                        w2 = 0.5D * System.Math.Log(System.Math.Pow(Z1.Real, 2) + System.Math.Pow(Z1.Imaginary, 2))
                        w1 = CYSANEX.Math.BVMathFunctions.Angle(Z1, True)
                        w = Z2.Real * w2 - Z2.Imaginary * w1
                        ' An exponent above 80 returns both parts as positive infinity instead of
                        ' computing a modulus larger than e^80.
                        If w > 80.0# Then
                            r.Real = Double.PositiveInfinity
                            r.Imaginary = Double.PositiveInfinity
                            Return r
                        End If
                        p.Modulo = System.Math.Exp(w)
                        p.Angulo = Z2.Imaginary * w2 + Z2.Real * w1
                        r.Polar = p
                    End If
                End If
            End If
        Else
            If Z2.Imaginary = 0 And Z2.Real = 0 Then
                r.Real = 1
                r.Imaginary = 0
            Else
                Dim w As Double
                Dim w1 As Double
                Dim w2 As Double
                Dim p As CYSANEX.Math.ComplexPolar
                ' Same computation as the real-base branch; e.g. j^2 with w1 = π/2 gives w2 = 0
                ' and w = 0, so modulus 1 and angle π, which is -1.
                w2 = 0.5D * System.Math.Log(System.Math.Pow(Z1.Real, 2) + System.Math.Pow(Z1.Imaginary, 2))
                w1 = CYSANEX.Math.BVMathFunctions.Angle(Z1, True)
                w = Z2.Real * w2 - Z2.Imaginary * w1
                If w > 80.0# Then
                    r.Real = Double.PositiveInfinity
                    r.Imaginary = Double.PositiveInfinity
                    Return r
                End If
                p.Modulo = System.Math.Exp(w)
                p.Angulo = Z2.Imaginary * w2 + Z2.Real * w1
                r.Polar = p
            End If
        End If
        Return r
    End Operator
#End Region
End Structure
