''' <summary>
''' F(s) = K·Π(1 - s/zᵢ)^n / Π(1 - s/pᵢ)^n, a plain s factor for a singularity at the origin. K is
''' the function's Value (the gain set through Real), so F(0) = K. Any singularity that is not a
''' Polo counts as a zero.
''' </summary>
<CLSCompliant(True)> _
<System.Xml.Serialization.XmlInclude(GetType(GraphicsSingularity))> _
Public Class LaplaceFunction
    Inherits CYSANEX.TopLevel.Parsing.FunctionBase

    Protected intSings As New List(Of Singularity)

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Takes BaseName, or BaseName followed by 1, 2, ... when "Functions" already holds it.
    ''' </summary>
    Public Sub New(ByVal BaseName As String)
        MyBase.New("Functions", FreeName(BaseName))
    End Sub

    Private Shared Function FreeName(ByVal BaseName As String) As String
        Dim strName As String = BaseName
        Dim intIndex As Integer
        If garviTor.NameSpaceManager.Contains("Functions") Then
            Do While garviTor.NameSpaceManager.Item("Functions").Contains(strName)
                intIndex += 1
                strName = BaseName & intIndex
            Loop
        End If
        Return strName
    End Function

    ''' <summary>
    ''' A new array on each call, so callers may remove while looping over it.
    ''' </summary>
    Public Property Singularities() As Singularity()
        Get
            Return intSings.ToArray
        End Get
        Set(ByVal value As Singularity())
            ' Read back from a file: each singularity is added, and a conjugated pair (saved as
            ' two) is linked again.
            For Each sng As Singularity In value
                For Each prev As Singularity In intSings
                    If sng.IsComplex AndAlso Not prev.IsConjugated AndAlso prev.IsConjugate(sng) Then sng.Conjugate = prev : Exit For
                Next
                Add(sng)
            Next
        End Set
    End Property

    Public ReadOnly Property SingCount() As Integer
        Get
            Return intSings.Count
        End Get
    End Property

    Public ReadOnly Property PoleCount() As Integer
        Get
            Dim intCount As Integer
            For Each sng As Singularity In intSings
                If sng.SingularitieType = SingType.Polo Then intCount += 1
            Next
            Return intCount
        End Get
    End Property

    Public ReadOnly Property ZeroCount() As Integer
        Get
            Return intSings.Count - PoleCount
        End Get
    End Property

    Public Overrides ReadOnly Property IsConstant() As Boolean
        Get
            Return intSings.Count = 0
        End Get
    End Property

    Public Sub Add(ByVal Sing As Singularity)
        intSings.Add(Sing)
        AddHandler Sing.DataChange, AddressOf OnParamChange
        ' A conjugated pair is held whole: F gains both factors, and the partner's Add tells of
        ' the change once for the two.
        If Sing.IsConjugated AndAlso Not intSings.Contains(Sing.Conjugate) Then Add(Sing.Conjugate) : Return
        RaiseDataChanged(New EventArgs)
    End Sub

    Public Sub Remove(ByVal Sing As Singularity)
        If intSings.Remove(Sing) Then
            RemoveHandler Sing.DataChange, AddressOf OnParamChange
            If Sing.IsConjugated AndAlso intSings.Contains(Sing.Conjugate) Then Remove(Sing.Conjugate) : Return
            RaiseDataChanged(New EventArgs)
        End If
    End Sub

    Public Function Contains(ByVal Sing As Singularity) As Boolean
        Return intSings.Contains(Sing)
    End Function

    Public Overrides Function Calc(ByVal z As ComplexUndefinied) As ComplexUndefinied
        Dim Num As ComplexUndefinied = intValue
        Dim Den As New ComplexUndefinied(1, 0)
        Dim fct As ComplexUndefinied
        For Each sng As Singularity In intSings
            If sng.IsAtOrigin Then
                fct = z
            Else
                fct = 1.0 - z / sng.Value
            End If
            If sng.Order > 1 Then fct = BVMathFunctions.Power(fct, New ComplexUndefinied(sng.Order, 0))
            If sng.SingularitieType = SingType.Polo Then
                Den *= fct
            Else
                Num *= fct
            End If
        Next
        Return Num / Den
    End Function

    Public Overrides Function Calc(ByVal s As Double) As ComplexUndefinied
        Return Calc(New ComplexUndefinied(s, 0))
    End Function

    ''' <summary>
    ''' A new function (with a generated name) holding the same gain, Description and a clone of
    ''' each singularity.
    ''' </summary>
    Public Function DeepClone() As LaplaceFunction
        Dim Clon As New LaplaceFunction
        Clon.Value = intValue
        Clon.Description = Description
        For Each sng As Singularity In intSings
            Clon.Add(CType(sng.Clone, Singularity))
        Next
        Return Clon
    End Function

End Class
