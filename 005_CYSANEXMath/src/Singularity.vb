' Models a pole or zero of a Laplace expression: a complex position, an order of at least 1 and a
' pole/zero type. Two instances can be linked as conjugate partners through Conjugate. From then
' on, each setter for order, type or position also writes the matching field on the partner: the
' same real part, module and order, and a negated imaginary part and angle. Those writes go
' straight to the partner's fields, so DataChanged is raised only on the instance whose property
' was set.
Imports garviTor

<Serializable()> _
<System.ComponentModel.TypeConverter(GetType(SingularityConverter))> _
Partial Public Class Singularity
    Inherits Parameter
    Implements ICloneable


#Region "Variables/Propiedades"

    Protected intOrder As Integer
    Protected intSingularitieType As SingType
    ''' <summary>
    ''' Partner link. Setting it through Conjugate makes both instances point at each other.
    ''' </summary>
    Protected intConjugate As Singularity


#End Region

#Region "Constructores"

    Public Sub New()
        ' The base receives the category "Singularities" and a name made of "S" and the value of
        ' intCounter.Increment. Every constructor goes through this, so clones get new names too.
        MyBase.New("Singularities", "S" & intCounter.Increment)

        intValue = New ComplexUndefinied

        intOrder = 1
        ' New instances default to a first-order pole.
        SingularitieType = SingType.Polo
    End Sub

    Public Sub New(ByVal Value As ComplexUndefinied)
        MyBase.New("Singularities", "S" & intCounter.Increment)

        intValue = Value

        intOrder = 1
        SingularitieType = SingType.Polo
    End Sub

    Public Sub New(ByVal Value As ComplexUndefinied, ByVal order As Integer, ByVal IsPole As Boolean)
        MyBase.New("Singularities", "S" & intCounter.Increment)

        intValue = Value

        ' Going through the Order property means an order of zero or less is refused with a
        ' warning, and intOrder keeps its field default.
        Me.Order = order

        If IsPole Then
            SingularitieType = SingType.Polo
        Else
            SingularitieType = SingType.Zero
        End If
    End Sub

    Public Sub New(ByVal Real As Single, ByVal Imaginary As Single)
        Me.New(New ComplexUndefinied(Real, Imaginary))
    End Sub

    Public Sub New(ByVal Real As Single, ByVal Imaginary As Single, ByVal order As Integer, ByVal IsPole As Boolean)
        Me.New(New ComplexUndefinied(Real, Imaginary), order, IsPole)
    End Sub

#End Region

#Region "Propiedades"

    <System.ComponentModel.Browsable(False), System.Xml.Serialization.XmlIgnore()> _
    Public Property Conjugate() As Singularity
        Get
            Return intConjugate
        End Get
        Set(ByVal Value As Singularity)
            ' The old partner's back link is cleared only when a different, non-null partner
            ' replaces it and that old partner still points here. Setting Nothing leaves the old
            ' partner's link as it is.
            If Value IsNot Nothing AndAlso intConjugate IsNot Nothing AndAlso intConjugate IsNot Value AndAlso intConjugate.intConjugate Is Me Then intConjugate.intConjugate = Nothing
            intConjugate = Value

            If Not (intConjugate Is Nothing) Then
                ' This instance takes on the partner's mirror, order and type, while the partner
                ' keeps its own values. For example, linking to a partner at 2+3i moves this one
                ' to 2-3i.
                intValue = intConjugate.ConjugateValue
                intOrder = intConjugate.intOrder
                intSingularitieType = intConjugate.SingularitieType

                intConjugate.intConjugate = Me
            End If
            ' Raised even when the link is only cleared.
            RaiseDataChanged(New EventArgs)
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Values")> _
    <System.ComponentModel.Description("Orden de la singularidad")> _
    Public Property Order() As Integer
        Get
            Return intOrder
        End Get
        Set(ByVal Value As Integer)
            ' Zero or negative orders send a warning and change nothing. The partner's order is
            ' written straight to its field.
            If Value > 0 Then
                If Value <> intOrder Then
                    intOrder = Value
                    If intConjugate IsNot Nothing Then intConjugate.intOrder = Value

                    RaiseDataChanged(New EventArgs)
                End If
            Else
                MessageManager.Send(Me, New MessageEventArgs("Order must be greater than zero", MessageEventArgs.EMessageType.MsgWarning))
            End If
        End Set
    End Property
    <System.ComponentModel.Category("Values")> _
    <System.ComponentModel.Description("Tipo de Singurlaridad")> _
    Public Property SingularitieType() As SingType
        Get
            Return intSingularitieType
        End Get
        Set(ByVal Value As SingType)
            ' Only SingType values below 5 are accepted. Others are ignored without any message.
            If Value < 5 Then
                If intSingularitieType <> Value Then
                    intSingularitieType = Value
                    If intConjugate IsNot Nothing Then intConjugate.intSingularitieType = Value

                    RaiseDataChanged(New EventArgs)
                End If
            End If
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public Overridable ReadOnly Property ConjugateValue() As ComplexUndefinied
        Get
            Dim conj As ComplexUndefinied
            conj = intValue

            ' Mirrors the value across the real axis, so 2+3i gives 2-3i.
            conj.Imaginary = -conj.Imaginary
            Return conj
        End Get
    End Property


    ''' <summary>
    ''' Reports only whether a partner link exists, not whether the two values actually mirror each
    ''' other.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property IsConjugated() As Boolean
        Get
            If intConjugate Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property IsComplex() As Boolean
        Get
            ' The comparison with zero is exact, so any non-zero imaginary part, however small,
            ' makes the value complex. IsReal is its exact opposite.
            If intValue.Imaginary = 0 Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property IsReal() As Boolean
        Get
            If intValue.Imaginary = 0 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property IsAtOrigin() As Boolean
        Get
            Return (intValue.Real = 0 And intValue.Imaginary = 0)
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property IsImaginary() As Boolean
        Get
            ' Purely imaginary means a non-zero imaginary part and a real part of exactly zero, so
            ' the origin is excluded.
            If intValue.Imaginary <> 0 AndAlso intValue.Real = 0 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    <System.ComponentModel.Category("Values")> _
    <System.ComponentModel.Description("Parte Real del valor complejo donde se halla de singularidad")> _
    Public Overrides Property Real() As Double
        Get
            Return intValue.Real
        End Get
        Set(ByVal Value As Double)
            If intValue.Real <> Value Then
                intValue.Real = Value
                ' A conjugate pair shares its real part.
                If Not (intConjugate Is Nothing) Then intConjugate.intValue.Real = intValue.Real

                RaiseDataChanged(New EventArgs)
            End If
        End Set
    End Property

    <System.ComponentModel.Category("Values")> _
    <System.ComponentModel.Description("Parte Imaginaria del valor complejo donde se halla de singularidad")> _
    Public Overrides Property Imaginary() As Double
        Get
            Return intValue.Imaginary
        End Get
        Set(ByVal Value As Double)
            If intValue.Imaginary <> Value Then
                intValue.Imaginary = Value
                ' The partner keeps the opposite imaginary part.
                If Not (intConjugate Is Nothing) Then intConjugate.intValue.Imaginary = -Value

                RaiseDataChanged(New EventArgs)
            End If
        End Set
    End Property

    <System.ComponentModel.Description("Modulo del valor complejo donde se halla de singularidad")> _
    <System.ComponentModel.Category("Values")> _
    Public Overrides Property [Module]() As Double
        Get
            Return intValue.Module
        End Get
        Set(ByVal Value As Double)
            If intValue.Module <> Value Then
                intValue.Module = Value
                ' Conjugates share the same module.
                If Not (intConjugate Is Nothing) Then intConjugate.intValue.Module = Value

                RaiseDataChanged(New EventArgs)
            End If
        End Set
    End Property

    <System.ComponentModel.Category("Values")> _
    <System.ComponentModel.Description("Argumento o Angulo del valor complejo donde se halla de singularidad")> _
    Public Overrides Property Angle() As Double
        Get
            Return intValue.Angle
        End Get
        Set(ByVal Value As Double)
            If intValue.Angle <> Value Then
                intValue.Angle = Value

                ' Conjugates have opposite angles.
                If Not (intConjugate Is Nothing) Then intConjugate.intValue.Angle = -Value

                RaiseDataChanged(New EventArgs)
            End If
        End Set
    End Property

    <System.ComponentModel.Category("Values")> _
    <System.ComponentModel.Description("Valor complejo donde se halla de singularidad")> _
    Public Overrides Property Value() As ComplexUndefinied
        Get
            Return intValue
        End Get
        Set(ByVal Value As ComplexUndefinied)
            If intValue <> Value Then
                intValue = Value
                ' The partner's value is set from GetConjugatedValue, not from ConjugateValue.
                If Not (intConjugate Is Nothing) Then intConjugate.intValue = GetConjugatedValue()

                RaiseDataChanged(New EventArgs)
            End If
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property BinomicToString() As String
        Get
            Return intValue.ToString
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property PolarToString() As String
        Get
            Return intValue.ToString(ETypeOfComplex.Polar)
        End Get
    End Property


    <System.ComponentModel.Category("Description Breve")> _
    <System.ComponentModel.Browsable(False)> _
    Public Overrides Property BriefDescription() As String
        Get
            ' An explicit description takes priority. Otherwise the label is built from the type,
            ' and any type other than Polo is labelled "Zero".
            If MyBase.BriefDescription <> "" Then
                Return MyBase.BriefDescription
            Else
                If intSingularitieType = SingType.Polo Then
                    Return "Pole: " & Me.BinomicToString
                Else
                    Return "Zero: " & Me.BinomicToString
                End If
            End If
        End Get
        Set(ByVal Value As String)
            MyBase.BriefDescription = Value
        End Set
    End Property

#End Region

#Region "Funciones"

    Public Sub IncrementOrder()
        ' Writes the field directly, so unlike the Order setter the partner's order is not
        ' updated. There is no upper limit.
        intOrder += 1
        RaiseDataChanged(New EventArgs)
    End Sub

    Public Sub DecrementOrder()
        ' Order never drops below 1 here. Trying to go lower sends an error message instead.
        If intOrder > 1 Then
            intOrder -= 1
            RaiseDataChanged(New EventArgs)
        Else
            MessageManager.Send(Me, New MessageEventArgs("Order must be greater than Zero", MessageEventArgs.EMessageType.MsgError))
        End If
    End Sub

    ''' <summary>
    ''' The copy gets the value, order and pole/zero type, plus a new name. It has no partner link
    ''' and no brief description.
    ''' </summary>
    Public Overridable Function Clone() As Object Implements System.ICloneable.Clone
        If SingularitieType = SingType.Polo Then
            Return New Singularity(intValue, intOrder, True)
        Else
            Return New Singularity(intValue, intOrder, False)
        End If
    End Function

    ''' <summary>
    ''' The clone is unlinked, so negating its imaginary part leaves every other singularity
    ''' untouched. For example, a zero at 1+2i gives a zero at 1-2i.
    ''' </summary>
    Public Overridable Function GetConjugate() As Singularity
        Dim tmpOut As Singularity
        tmpOut = CType(Clone(), Singularity)

        tmpOut.Imaginary = -tmpOut.Imaginary

        Return tmpOut
    End Function

#Region "Funciones MATEMATICAS de LAPLACE"

    Public Function IsEqual(ByVal A As Singularity) As Boolean
        ' Equal position alone is not enough; the pole/zero type must match as well.
        If intValue.IsEqual(A.Value) Then
            If A.SingularitieType = SingularitieType Then
                Return True
            End If
        End If

        Return False
    End Function

    Public Function IsConjugate(ByVal A As Singularity) As Boolean
        If intValue.IsConjugate(A.Value) Then
            If A.SingularitieType = intSingularitieType Then
                Return True
            End If
        End If

        Return False
    End Function

#End Region

#End Region

End Class
