''' <summary>
''' Parameter for a complex variable that also carries the names of its real and imaginary parts and
''' keeps those names listed in the shared ParameterBase.intVarsNames. The constructor sets both
''' through their property setters, so they are checked and registered the same way as later
''' renames.
''' </summary>
<Serializable()> <CLSCompliant(True)> Public Class Variable
    Inherits Math.Parameter
    Protected intRealName As String
    Protected intImagName As String

    Public Sub New(ByVal ComplexName As String, ByVal RealName As String, ByVal ImagName As String)
        MyBase.New("Variable", ComplexName)
        RealVariableName = RealName
        ImaginaryVariableName = ImagName
    End Sub

    Public Property RealVariableName() As String
        Get
            Return intRealName
        End Get
        Set(ByVal value As String)
            ' When CheckName returns True the rename is dropped. Otherwise the old name leaves the
            ' shared list before the new one joins it, and NameChanged is raised.
            If Me.CheckName(value) Then Exit Property
            Math.ParameterBase.intVarsNames.Remove(intRealName)
            intRealName = value
            Math.ParameterBase.intVarsNames.Add(value)
            Me.RaiseNameChanged(New EventArgs)
        End Set
    End Property

    Public Property ImaginaryVariableName() As String
        Get
            Return intImagName
        End Get
        Set(ByVal value As String)
            If Me.CheckName(value) Then Exit Property
            Math.ParameterBase.intVarsNames.Remove(intImagName)
            intImagName = value
            Math.ParameterBase.intVarsNames.Add(value)
            Me.RaiseNameChanged(New EventArgs)
        End Set
    End Property
End Class
