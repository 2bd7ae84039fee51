''' <summary>
''' Holds two ComplexUndefinied values, Z and W, with plain get and set access. The constructors
''' either write real and imaginary parts through the values' setters or copy whole values, in which
''' case each keeps its own mode and AngleType.
''' </summary>
Public Structure PointC3D

#Region " Definicion de Variables "
    Private intZ As ComplexUndefinied
    Private intW As ComplexUndefinied
#End Region

#Region "Metodos Constructores"
    Shared Sub New()
        Dim intInit As PointC3D
        intInit.intZ.Real = 0
        intInit.intZ.Imaginary = 0
    End Sub
    Public Sub New(ByVal zReal As Double, ByVal zImaginary As Double, ByVal wReal As Double, ByVal wImaginary As Double)
        ' Me.New() zeroes both values, so the parts are stored in their default mode.
        Me.New()
        Me.intZ.Real = zReal
        Me.intZ.Imaginary = zImaginary
        Me.intW.Real = wReal
        Me.intW.Imaginary = wImaginary
    End Sub
    Public Sub New(ByVal zBinomic As CYSANEX.Math.ComplexBinomical, ByVal wBinomic As CYSANEX.Math.ComplexBinomical)
        Me.New()
        Me.intZ.Binomical = zBinomic
        Me.intW.Binomical = wBinomic
    End Sub
    Public Sub New(ByVal z As CYSANEX.Math.ComplexUndefinied, ByVal w As CYSANEX.Math.ComplexUndefinied)
        Me.New()
        ' Whole values are copied, so no mode conversion happens here.
        Me.intZ = z
        Me.intW = w
    End Sub
#End Region

#Region "Properties"
    Public Property Z() As CYSANEX.Math.ComplexUndefinied
        Get
            Return Me.intZ
        End Get
        Set(ByVal Value As CYSANEX.Math.ComplexUndefinied)
            Me.intZ = Value
        End Set
    End Property
    Public Property W() As CYSANEX.Math.ComplexUndefinied
        Get
            Return Me.intW
        End Get
        Set(ByVal Value As CYSANEX.Math.ComplexUndefinied)
            Me.intW = Value
        End Set
    End Property
#End Region

#Region "Public Methods"
#End Region
End Structure
