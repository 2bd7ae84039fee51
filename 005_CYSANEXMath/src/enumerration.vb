''' <summary>
''' Shared declarations for the math library: engine state and error enumerations, calculation
''' interfaces over real and complex values, and delegate types for operations on ComplexUndefinied
''' or Single values. The file holds declarations only, with no state or logic.
''' </summary>
Public Enum EngineState As Integer
    ENotInitilized
    EInitializing
    ERunning
    EIdle
    EError
End Enum

#Region "Interfaces"
Public Interface ICalcS
    Function Calc(ByVal s As Double) As Double
End Interface
''' <summary>
''' The inverse is declared apart from ICalcS, so a type can implement the forward calculation
''' without the inverse.
''' </summary>
Public Interface IInvCalcS
    Function InvCalc(ByVal s As Double) As Double
End Interface
Public Interface ICalcSC
    Function Calc(ByVal s As Double) As ComplexUndefinied
End Interface
Public Interface ICalcU
    Function Calc(ByVal s As ComplexUndefinied) As ComplexUndefinied
End Interface
Public Interface ICurve
    ReadOnly Property Range() As RangeF
    Function Calc(ByVal s As Double) As ComplexUndefinied
End Interface
''' <summary>
''' VB requires each interface member to be mapped with an Implements clause, so implementers must
''' map a ToString function to this member.
''' </summary>
Public Interface IFunction : Inherits garviTor.INameable, ICalcU
    Function ToString() As String
End Interface
#End Region

#Region "Delegates"
Public Delegate Function OperDelegateU(ByVal Z1 As ComplexUndefinied, ByVal Z2 As ComplexUndefinied) As ComplexUndefinied
''' <summary>
''' The Dependent delegates receive the ICalcU whose Calc the operation may call.
''' OperDelegateDependentUAcc takes an OperDelegateUU and an accuracy instead.
''' </summary>
Public Delegate Function OperDelegateDependentP(ByVal P As Parameter, ByVal calcObj As ICalcU) As ComplexUndefinied
Public Delegate Function OperDelegateDependentU(ByVal Z1 As ComplexUndefinied, ByVal calcObj As ICalcU) As ComplexUndefinied
Public Delegate Function OperDelegateDependentUFnAcc(ByVal Z1 As ComplexUndefinied, ByVal calcObj As ICalcU, ByVal Accuracy As Double) As ComplexUndefinied
Public Delegate Function OperDelegateDependentUU(ByVal calcObj As ICalcU) As ComplexUndefinied
Public Delegate Function OperDelegateUU(ByVal Z1 As ComplexUndefinied) As ComplexUndefinied

Public Delegate Function OperDelegateDependentUAcc(ByVal Z1 As ComplexUndefinied, ByVal Calcdelegate As OperDelegateUU, ByVal Accuracy As Double) As ComplexUndefinied

Public Delegate Function OperDelegateFunctDep(ByVal s As Single, ByVal calcObj As ICalcS) As Single
Public Delegate Function OperSingleDelegate(ByVal s As Single) As Single
Public Delegate Function OperBinDelegate(ByVal s1 As Single, ByVal s2 As Single) As Single


#End Region

#Region "System and Errors Enumerations"
Public Enum TypeOfIncrement As Integer
    Linear
    Exponential
    SameOrder
    LowExponential
    Degrees45
    PowerOf2
End Enum
''' <summary>
''' TypeOfError and TypeOfSystem share member names but not values: NoError is 0 here and 1 there,
''' and ENone is 2 here and 0 there. Convert between them by name, never by an integer cast.
''' </summary>
Public Enum TypeOfError As Integer
    NoError
    Warning
    ENone
    EUnknownError
    EOverFlow
    ENoImplemented
    EDividedForZero
    ECantBeNegative
    Relative
End Enum
Public Enum TypeOfSystem As Integer
    ENone
    NoError
    Warning
    EUnknownError
    EOverFlow
    ENoImplemented
    EDividedForZero
    ECantBeNegative
    EThisIsLowerValue
    EThisIsBiggerValue
    EUndeterminate
End Enum
#End Region

#Region "Systems and characteristics"
''' <summary>
''' Polo and Zero take 0 and 1 implicitly, while the next two members are pinned to 10 and 11.
''' </summary>
Public Enum SingType As Integer
    Polo
    Zero
    AnaliticalPoint = 10
    BranchPoint = 11
End Enum
#End Region

#Region "Characteristics of a function"
Public Enum PointDescriptor As Integer
    pNormal
    pPolo
    pCero
    pIndeterminated
    pUnknow
    pAngleRZeroIZero
    pZeroExpZero
    pOverflow
    pBranch
End Enum
Public Enum ETypeOfComplex As Integer
    Binomical
    Polar
End Enum
Public Enum ComplexTarget As Integer
    Real
    Imaginary
    [Module]
    Phase
End Enum

#End Region

#Region "Define variables of a system"
Public Enum VariableMain As Integer
    Real
    Imaginary
    UnKnown
End Enum
Public Enum EAngleType As Integer
    Radians
    Degree
    Null
End Enum
#End Region
