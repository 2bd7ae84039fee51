''' <summary>
''' Pairs a ComplexUndefinied value with a separate double exposed as Abscissa. The complex
''' properties forward to that value, so mode handling and conversions are those of
''' ComplexUndefinied, and ConvertTo changes its representation in place. The abscissa is stored and
''' returned unchanged.
''' </summary>
Public Structure PointC

#Region "Definicion de Variables"
    Private Z As ComplexUndefinied
    Private intX As Double
#End Region

#Region "Metodos Constructores"
    Public Sub New(ByVal initReal As Double, ByVal initImaginary As Double, ByVal initX As Double)
        ' Me.New() zeroes Z, so the parts are written through its setters in the structure's
        ' default mode.
        Me.New()
        Z.Real = initReal
        Z.Imaginary = initImaginary
        intX = initX
    End Sub
    Public Sub New(ByVal initBinomic As CYSANEX.Math.ComplexBinomical, ByVal initX As Double)
        Me.New()
        Z.Real = initBinomic.Real
        Z.Imaginary = initBinomic.Imaginario
        intX = initX
    End Sub
    Public Sub New(ByVal initPolar As CYSANEX.Math.ComplexPolar, ByVal initX As Double)
        Me.New()
        Z.Polar = initPolar
        intX = initX
    End Sub
    Public Sub New(ByVal initComplexU As CYSANEX.Math.ComplexUndefinied, ByVal initX As Double)
        Me.New()
        ' Z has just been zeroed, so this checks Z's default mode and not initComplexU's; the
        ' value is copied into Z's mode, and initComplexU's AngleType is not carried over.
        If Z.TypeOfComplex = ETypeOfComplex.Binomical Then
            Z.Binomical = initComplexU.Binomical
        Else
            Z.Polar = initComplexU.Polar
        End If
        intX = initX
    End Sub
#End Region

#Region "Properties"
    Public Property Value() As CYSANEX.Math.ComplexUndefinied
        Get
            ' Returns a copy of the structure, so changing the returned value leaves this point
            ' unchanged; use the forwarding setters or assign Value.
            Return Z
        End Get
        Set(ByVal Value As CYSANEX.Math.ComplexUndefinied)
            Z = Value
        End Set
    End Property
    Public ReadOnly Property TypeOfComplex() As CYSANEX.Math.ETypeOfComplex
        Get
            Return Z.TypeOfComplex
        End Get
    End Property
    Public Property Real() As Double
        Get
            Return Z.Real
        End Get
        Set(ByVal Value As Double)
            ' Z is a field, so its setter updates the stored value in place.
            Z.Real = Value
        End Set
    End Property
    Public Property Imaginary() As Double
        Get
            Return Z.Imaginary
        End Get
        Set(ByVal Value As Double)
            Z.Imaginary = Value
        End Set
    End Property
    Public Property [Module]() As Double
        Get
            Return Z.Module
        End Get
        Set(ByVal Value As Double)
            Z.Module = Value
        End Set
    End Property
    Public Property Angle() As Double
        Get
            Return Z.Angle
        End Get
        Set(ByVal Value As Double)
            Z.Angle = Value
        End Set
    End Property
    Public Property Abscissa() As Double
        Get
            Return intX
        End Get
        Set(ByVal Value As Double)
            intX = Value
        End Set
    End Property
    Public Property Binomical() As CYSANEX.Math.ComplexBinomical
        Get
            Return Z.Binomical
        End Get
        Set(ByVal Value As CYSANEX.Math.ComplexBinomical)
            Z.Binomical = Value
        End Set
    End Property
    Public Property Polar() As CYSANEX.Math.ComplexPolar
        Get
            Return Z.Polar
        End Get
        Set(ByVal Value As CYSANEX.Math.ComplexPolar)
            Z.Polar = Value
        End Set
    End Property
#End Region

#Region "Public Methods"
    Public Sub ConvertTo(ByVal TypeOfComplex As ETypeOfComplex, ByVal Convert As Boolean)
        Z.ConvertTo(TypeOfComplex, Convert)
    End Sub
#End Region
End Structure
