' Drives one component of a Parameter from a scanner position. SetValue passes the position
' through a ScaleTranslator whose input range is ControlerRange and output range is Range, both
' starting at 0 to 100. It writes the result into the real, imaginary, module or angle part chosen
' by TargetType. Nothing is written unless Enable is set, and it starts False.
Imports CYSANEX.Math
Imports System.Math

Public Class ScanResponseModifier
    Protected intParam As Parameter
    Protected intTargetType As ComplexTarget
    Protected intScale As ScaleTranslator
    Protected intEnable As Boolean

    Public Enum Alinearities
        Logarithmic = 2
    End Enum

    ''' <summary>
    ''' Both scale ranges are set here, so ControlerRange and Range have values before any setter
    ''' runs.
    ''' </summary>
    Sub New(ByVal T As Parameter)
        intParam = T
        intScale = New ScaleTranslator()
        intScale.InputRange = New RangeF(0, 100)
        intScale.OutputRange = New RangeF(0, 100)
    End Sub

    <System.ComponentModel.Description("Objeto utilizado como parametro"), _
    System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
    Property Target() As Parameter
        Get
            Return intParam
        End Get
        Set(ByVal t As Parameter)
            intParam = t
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> Property ControlerRange() As RangeF
        Get
            Return intScale.InputRange
        End Get
        Set(ByVal rang As RangeF)
            intScale.InputRange = rang
        End Set
    End Property

    <System.ComponentModel.Description("Habilitar o no el Scanner")> Property Enable() As Boolean
        Get
            Return intEnable
        End Get
        Set(ByVal Value As Boolean)
            intEnable = Value
        End Set
    End Property

    <System.ComponentModel.Description("Rango de valores que toma el parametro durante el Scanneo")> Property Range() As RangeF
        Get
            Return intScale.OutputRange
        End Get
        Set(ByVal Rang As RangeF)
            intScale.OutputRange = Rang
        End Set
    End Property

    <System.ComponentModel.Description("Permite variar la parte real o la imaginaria del parametro")> Property TargetType() As ComplexTarget
        Get
            Return intTargetType
        End Get
        Set(ByVal Value As ComplexTarget)
            intTargetType = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes the Parameter directly, bypassing Enable and the scale.
    ''' </summary>
    <System.ComponentModel.Description("Valor que toma el parametro")> Property Value() As ComplexUndefinied
        Get
            Return intParam.Value
        End Get
        Set(ByVal v As ComplexUndefinied)
            intParam.Value = v
        End Set
    End Property


    <System.ComponentModel.Description("Permite controlar la linealidad del barrido del Scanner" & ChrW(13) & _
    ChrW(10) & "Lineal: Alinearity = 0" & _
    ChrW(13) & ChrW(10) & "Paso Chico para al principio: Alinearity > 0" & _
    ChrW(13) & ChrW(10) & "Paso Grande al principio: Alinearity < 0")> _
    Property Alinearity() As Int32
        Get
            Return intScale.Gamma
        End Get
        Set(ByVal Valor As Int32)
            intScale.Gamma = Valor
        End Set
    End Property

    Overridable Sub SetValue(ByVal S As Single)
        ' Does nothing while disabled. Real, Module and Imaginary each write their own part; any
        ' other TargetType value falls through to Angle.
        If intEnable Then
            If intTargetType = ComplexTarget.Real Then
                intParam.Real = intScale.Calc(S)
            ElseIf intTargetType = ComplexTarget.[Module] Then
                intParam.Module = intScale.Calc(S)
            ElseIf intTargetType = ComplexTarget.Imaginary Then
                intParam.Imaginary = intScale.Calc(S)
            Else
                intParam.Angle = intScale.Calc(S)
            End If
        End If
    End Sub
End Class
