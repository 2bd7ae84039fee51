' Extends Singularity with four icons, loaded as resources that sit beside this type when
' Initialize runs. The Icon property chooses one of them from two facts: whether the singularity
' is a pole or a zero, and whether a conjugate partner is linked. The same two facts decide which
' stored icon the setter replaces. Clone and GetConjugate are overridden so copies stay
' GraphicsSingularity instances and keep those icons.
Imports garviTor

Public Class GraphicsSingularity
    Inherits Singularity
    Implements IIconnable

#Region "Variables/Propiedades"

    Protected intZeroIco As System.Drawing.Icon
    Protected intPoleIco As System.Drawing.Icon
    Protected intPoleConjIco As System.Drawing.Icon
    Protected intZeroConjIco As System.Drawing.Icon

#End Region

#Region "Constructores"

    Public Sub New()
    End Sub

    Public Sub New(ByVal Real As Single, ByVal Imaginary As Single)
        MyBase.New(Real, Imaginary)
    End Sub

    Public Sub New(ByVal Value As ComplexUndefinied)
        MyBase.New(Value)
    End Sub

    Public Sub New(ByVal Value As ComplexUndefinied, ByVal order As Integer, ByVal IsPole As Boolean)
        MyBase.New(Value, order, IsPole)
    End Sub

    Public Sub New(ByVal Real As Single, ByVal Imaginary As Single, ByVal order As Integer, ByVal IsPole As Boolean)
        MyBase.New(Real, Imaginary, order, IsPole)
    End Sub

    Protected Overrides Sub Initialize()
        MyBase.Initialize()

        ' The Icon(Type, String) constructor finds the named resource in the type's assembly,
        ' relative to the type's namespace, so each resource file name must match exactly.
        intZeroIco = New System.Drawing.Icon(Me.GetType(), "Cero3D.ico")
        intPoleIco = New System.Drawing.Icon(Me.GetType(), "Pole3D.ico")
        intZeroConjIco = New System.Drawing.Icon(Me.GetType(), "CerosConj.ico")
        intPoleConjIco = New System.Drawing.Icon(Me.GetType(), "PolosConj.ico")
    End Sub

#End Region

#Region "Propiedades"

    <System.Xml.Serialization.XmlIgnore()> _
    Public Property Icon() As System.Drawing.Icon Implements IIconnable.Icon
        Get
            ' Any type other than Polo is treated as a zero here. A linked partner selects the
            ' paired icon, so unlinking a singularity through Conjugate changes the icon it shows.
            If intSingularitieType = SingType.Polo Then
                If intConjugate Is Nothing Then
                    Return intPoleIco
                Else
                    Return intPoleConjIco
                End If
            Else
                If intConjugate Is Nothing Then
                    Return intZeroIco
                Else
                    Return intZeroConjIco
                End If
            End If
        End Get
        Set(ByVal Value As System.Drawing.Icon)
            ' Assigning Nothing is ignored, so the icon in the current slot stays as it was.
            If Value IsNot Nothing Then
                If intSingularitieType = SingType.Polo Then
                    If intConjugate Is Nothing Then
                        intPoleIco = Value
                    Else
                        intPoleConjIco = Value
                    End If
                Else
                    If intConjugate Is Nothing Then
                        intZeroIco = Value
                    Else
                        intZeroConjIco = Value
                    End If
                End If
            End If
        End Set
    End Property

#End Region

#Region "Funciones"

    ''' <summary>
    ''' Copies only the value, the order and whether the type is Polo. The copy has no partner link,
    ''' gets a new counter-based name and loads its own default icons.
    ''' </summary>
    Public Overrides Function Clone() As Object
        If SingularitieType = SingType.Polo Then
            Return New GraphicsSingularity(intValue, intOrder, True)
        Else
            Return New GraphicsSingularity(intValue, intOrder, False)
        End If
    End Function

    ''' <summary>
    ''' The clone has no partner, so negating its Imaginary changes only the copy. For example, a
    ''' pole at 1+2i gives a new pole at 1-2i.
    ''' </summary>
    Public Overrides Function GetConjugate() As Singularity
        Dim tmpOut As Singularity
        tmpOut = CType(Clone(), Singularity)

        tmpOut.Imaginary = -tmpOut.Imaginary

        Return tmpOut
    End Function

#End Region

End Class
