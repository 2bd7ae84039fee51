' Abstract holder that pairs a function with an operator delegate for one dependent evaluation,
' leaving Value and Clone to subclasses. The constructor fixes the delegate, while Function can be
' swapped later. Reset is an empty hook that FunctionItem.BeginCalcs calls before a round of
' calculations.
Imports CYSANEX.Math

<CLSCompliant(True)> Public MustInherit Class DependentFunctionContainer
    Implements ICloneable

    Protected intFunc As CYSANEX.Math.IFunction
    ''' <summary>
    ''' Stored as a general Delegate, so FunctionDelegate hands it out untyped.
    ''' </summary>
    Protected intDel As [Delegate]


#Region "Properties"
    Public MustOverride Function Clone() As Object Implements System.ICloneable.Clone

#End Region

#Region "Constructors"

    Public Sub New()

    End Sub

    Public Sub New(ByVal Del As OperDelegateDependentUU)
        intDel = Del
    End Sub

    Public Sub New(ByVal Func As Math.IFunction, ByVal Del As OperDelegateDependentUU)
        intFunc = Func
        intDel = Del
    End Sub
#End Region

#Region "Methods"
    Public MustOverride ReadOnly Property Value() As Math.ComplexUndefinied

    Public ReadOnly Property FunctionDelegate() As [Delegate]
        Get
            Return intDel
        End Get
    End Property

    Public Property [Function]() As CYSANEX.Math.IFunction
        Get
            Return intFunc
        End Get
        Set(ByVal value As CYSANEX.Math.IFunction)
            intFunc = value
        End Set
    End Property

    Public Overridable Sub Reset()

    End Sub

#End Region

End Class
