''' <summary>
''' Clase que define una valor abstracto para cualquier cosa
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class Parameter
    Inherits CYSANEX.Math.ParameterBase


#Region " Constructores "
    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal Name As String)
        MyBase.New(Name)
    End Sub
    Public Sub New(ByVal [NameSpace] As String, ByVal Name As String)
        MyBase.New([NameSpace], Name)
    End Sub
#End Region

#Region " Protected Variables "
    ''' <summary>
    ''' The parameter's complex value; because it is a structure field, the Real, Imaginary, Module
    ''' and Angle setters below change it in place and not a copy.
    ''' </summary>
    Protected intValue As CYSANEX.Math.ComplexUndefinied
#End Region

#Region " Propiedades "
    <System.ComponentModel.Category("Values"), System.ComponentModel.Description("Valor del Parámetro")> _
    Public Overridable Property Value() As CYSANEX.Math.ComplexUndefinied
        Get
            Return Me.intValue
        End Get
        Set(ByVal NewValue As CYSANEX.Math.ComplexUndefinied)
            ' The <> operator compares Real and Imaginary, so assigning the same number, even in
            ' another mode, keeps the old value and raises no DataChanged.
            If Me.intValue <> NewValue Then
                Me.intValue = NewValue
                RaiseDataChanged(New EventArgs)
            End If
        End Set
    End Property
    <System.ComponentModel.Description("Valor de la parte real del Parámetro"), System.ComponentModel.Category("Values")> _
    Public Overridable Property Real() As Double
        Get
            Return Me.intValue.Real
        End Get
        Set(ByVal NewReal As Double)
            If Me.intValue.Real <> NewReal Then
                ' Each part setter writes through the ComplexUndefinied property, which keeps the
                ' value's current mode, and raises DataChanged only when the old part differed.
                Me.intValue.Real = NewReal
                RaiseDataChanged(New EventArgs)
            End If
        End Set
    End Property
    <System.ComponentModel.Description("Valor de la parte imaginario del Parámetro"), System.ComponentModel.Category("Values")> _
    Public Overridable Property Imaginary() As Double
        Get
            Return Me.intValue.Imaginary
        End Get
        Set(ByVal NewImaginary As Double)
            If Me.intValue.Imaginary <> NewImaginary Then
                Me.intValue.Imaginary = NewImaginary
                RaiseDataChanged(New EventArgs)
            End If
        End Set
    End Property
    <System.ComponentModel.Description("Modelo del valor del Parámetro"), System.ComponentModel.Category("Values")> _
    Public Overridable Property [Module]() As Double
        Get
            Return Me.intValue.Module
        End Get
        Set(ByVal NewModule As Double)
            If Me.intValue.Module <> NewModule Then
                Me.intValue.Module = NewModule
                RaiseDataChanged(New EventArgs)
            End If
        End Set
    End Property
    <System.ComponentModel.Description("Argumento del Valor del Parámetro"), System.ComponentModel.Category("Values")> _
    Public Overridable Property Angle() As Double
        Get
            Return Me.intValue.Angle
        End Get
        Set(ByVal NewAngle As Double)
            ' Both the comparison and the write use Angle in the value's own AngleType units, so
            ' NewAngle must be given in those units.
            If Me.intValue.Angle <> NewAngle Then
                Me.intValue.Angle = NewAngle
                RaiseDataChanged(New EventArgs)
            End If
        End Set
    End Property
#End Region

    Public Overridable Function GetConjugatedValue() As CYSANEX.Math.ComplexUndefinied
        ' Returns a new binomial conjugate; intValue is not changed and no event is raised.
        Return Me.intValue.GetConjugated
    End Function

End Class
