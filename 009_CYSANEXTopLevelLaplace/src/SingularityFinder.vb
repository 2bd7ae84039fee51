' Samples intFunction over a square grid spanning Area, with (Divisions+1)² points. It replaces
' each sample with its complex logarithm and then sorts grid indices into high-modulus and
' low-modulus bands. Area, Function and a positive Divisions must be set before
' DetermiteSingulatities is called. intPlane must already be allocated to at least (Divisions,
' Divisions), because the method writes into it without resizing.
Imports CYSANEX.Math
<CLSCompliant(True)> _
Public Class SingularityFinder
    Protected intFunction As CYSANEX.TopLevel.Parsing.FunctionBase
    Protected intArea As Areaf
    Protected intDivisions As Integer
    Protected intPlane(,) As ComplexUndefinied
    Public Overridable Property Area() As Areaf
        Get
            Return Me.intArea
        End Get
        Set(ByVal Value As Areaf)
            intArea = Value
        End Set
    End Property

    Public Overridable Property [Function]() As Parsing.FunctionBase
        Get
            Return Me.intFunction
        End Get
        Set(ByVal Value As Parsing.FunctionBase)
            intFunction = Value
        End Set
    End Property

    Public Property Divisions() As Integer
        Get
            Return intDivisions
        End Get
        Set(ByVal Value As Integer)
            ' Values below 10 are ignored silently, and the previous count is kept.
            If Value < 10 Then Exit Property
            Me.intDivisions = Value
        End Set
    End Property

    Public Sub DetermiteSingulatities()
        ' intMax starts at Single.MaxValue and tracks the smallest log-modulus seen. dblMax tracks
        ' the largest.
        Dim intI As Integer, intJ As Integer, intMax As Double = Single.MaxValue
        Dim dblMax As Double = Single.MinValue, dblMin As Double
        Dim sngMayoria As Double
        For intI = 0 To intDivisions
            Dim x As Double = intArea.XMin + intI * intArea.XRange.dx / intDivisions
            For intJ = 0 To intDivisions
                Dim y As Double = intArea.YMin + intJ * intArea.YRange.dx / intDivisions
                intPlane(intI, intJ) = intFunction.Calc(New ComplexUndefinied(x, y))
                ' Pasamos a la función a vectores polares.
                Try
                    intPlane(intI, intJ) = BVMathFunctions.Ln(intPlane(intI, intJ))
                    If intPlane(intI, intJ).Module > dblMax Then _
                        dblMax = intPlane(intI, intJ).Module
                    If intPlane(intI, intJ).Module < intMax Then _
                        intMax = intPlane(intI, intJ).Module
                    sngMayoria += intPlane(intI, intJ).Module
                Catch ex As Exception
                End Try
            Next
        Next
        ' The sum is divided by Divisions², even though each axis has Divisions+1 samples.
        sngMayoria /= intDivisions ^ 2
        Dim intCantidad As New List(Of KeyValuePair(Of Integer, Integer))
        Dim intResta As New List(Of KeyValuePair(Of Integer, Integer))
        ' The thresholds sit at 70% and 30% of the observed range. For example, a minimum of 0 and
        ' a maximum of 10 give 7 and 3: points at or above 7 go into intCantidad, and points at or
        ' below 3 go into intResta.
        dblMin = intMax + 0.7 * (dblMax - intMax)
        dblMax = intMax + 0.3 * (dblMax - intMax)
        For intI = 0 To intDivisions
            For intJ = 0 To intDivisions
                If intPlane(intI, intJ).Module >= dblMin Then _
                    intCantidad.Add(New KeyValuePair(Of Integer, Integer)(intI, intJ))
                If intPlane(intI, intJ).Module <= dblMax Then _
                intResta.Add(New KeyValuePair(Of Integer, Integer)(intI, intJ))
            Next
        Next

    End Sub


End Class
