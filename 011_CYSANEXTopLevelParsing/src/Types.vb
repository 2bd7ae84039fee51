#Region "enums"

''' <summary>
''' Type Of function with Parse Complex numbers
''' </summary>
''' <remarks></remarks>
Public Enum TypeOfFunction
    ''' <summary>
    ''' f2Variables marks functions written in x and y, the real and imaginary parts of z.
    ''' </summary>
    fNone
    fError
    fReal
    fComplex
    f2Variables
End Enum  ' Tipo de funcion

''' <summary>
''' When an error is present this error is accesible through this variable
''' </summary>
''' <remarks></remarks>
<CLSCompliant(True)> Public Enum TypeOfParseError

    ''' <summary>
    ''' Only NoInitialized is pinned to 0 and the rest follow in order, so ENone, meaning no
    ''' error, is 3 rather than zero.
    ''' </summary>
    NoInitialized = 0
    Initialized
    ParseOk
    ENone 'No error
    EParser ' Error in parser
    EParseParenthesis

    EToMuchParenthesis  ' Parentesis: abiertos en exceso o cerrados en exceso
    EOperatorNeededAfterParenthesis
    EUnknownVariable ' Variable no reconocida
    EUnknownError ' Error desconocido
    EDividebyZero  ' Division por cero
    EInitialized

    ENoString
    Warning
End Enum

''' <summary>
''' Types of variables
''' </summary>
''' <remarks></remarks>
<CLSCompliant(True)> Public Enum TypeOfVar
    pNone
    pVariableCplx '(z)
    pVariableRe '(x) In 2Variables functions this Variable represent the real part of z 
    pVariableIm '(y)In 2Variables functions this Variable represent the imaginari part of z 
    pConstante
    pEcuacion
    pFunction
    pSubFunction
    pParameter
    pComplexConst
    pBetweenParentesis
End Enum  ' Tipo de variables

''' <summary>
''' Operations Availables
''' </summary>
''' <remarks></remarks>
<CLSCompliant(True)> Public Enum TypeOperation
    ''' <summary>
    ''' OpPlus to OpExp take 0 to 4. Values 5 to 9 are left unused.
    ''' </summary>
    OpPlus
    OpMinus
    OpMult
    OpDiv
    OpExp

    ''' <summary>
    ''' Numbering restarts at 10 and runs in order up to OpParentesis at 34. Inserting a member shifts
    ''' every value after it.
    ''' </summary>
    OpSin = 10
    OpCos
    OpArctan
    OpLog
    OpLn
    OpSqr

    OpMod
    OpTan
    OpSinh
    OpCosh
    OpTanh
    OpSinc

    OpEsc
    OpRam
    OpPul
    OpDer
    OpReal
    OpImag
    OpAng
    OpSgn
    OpNeg
    OpArctanh
    OpFunc
    OpNone
    OpParentesis
    OpSub = OpMinus
End Enum
#End Region

''' <summary>
''' The AddParam of Formulabox results
''' </summary>
''' <remarks></remarks>
<CLSCompliant(True)> Public Enum AddParamResult
    Added
    Changed
    Removed
    EError
    NoAvailable
End Enum
