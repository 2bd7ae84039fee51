' Turns the text of a complex-valued function into a tree of FunctionItem nodes that can later be
' evaluated. The shared tables are built once and used by every instance: the main variable z, the
' constants, the built-in operators and functions, the user parameters and the known functions.
' Each instance keeps only its own work list. Parse normalises the text. DoParse then walks the
' work list, and ParseItem classifies each item with NoSNoVal and either links it to a leaf or
' splits it at the operator chosen by FindMoreSignificantOperator (terms, factors, powers or a
' function call), appending children that DoParse visits in turn. Errors are reported through
' OpResult and MessageManager.
Option Strict On
Imports garviTor.Extensions.Attributes
Imports garviTor
Imports CYSANEX.math
Imports System.math

<CLSCompliant(True)> _
<CYSANEX.math.RealVariableIsMainAttribute(CYSANEX.math.VariableMain.Real)> _
Partial Public NotInheritable Class Parser

    ''' <summary>
    ''' Creating one instance here runs the instance constructor, so the shared tables exist before
    ''' any shared member such as Value, PushVariable or Contains(String) is used.
    ''' </summary>
    Shared Sub New()
        Dim p As New Parser
    End Sub

    ''' <summary>
    ''' The namespace container is registered before Initialize because InitializeVariables and
    ''' InitializeConstants read NSContainer.Name. OpResult becomes Initialized only after
    ''' Initialize returns, and the stored text starts as "sin(z)".
    ''' </summary>
    Public Sub New()
        If NSContainer Is Nothing Then
            NSContainer = _
            NameSpaceManager.Add("Parser")
            NSContainer.IsSystemNameSpace = True
            NSContainer.Visible = False
        End If

        OpResult = TypeOfParseError.NoInitialized
        Initialize()
        intstr2Parse = "sin(z)"
        OpResult = TypeOfParseError.Initialized

    End Sub

    ''' <summary>
    ''' Shared container for the main variable and the built-in constants, created by whichever
    ''' constructor runs first and hidden as a system namespace.
    ''' </summary>
    Shared NSContainer As NSMemberContainer

    Private intstr2Parse As String
    ''' <summary>
    ''' Checked by the scanning loops in this class as an early exit; Initialize resets it to False
    ''' for each new instance.
    ''' </summary>
    Private blnStop As Boolean
    ''' <summary>
    ''' Shared main variable created in InitializeVariables; NoSNoVal, ParseItem, SetValue and the
    ''' Value property all work on this one object.
    ''' </summary>
    Private Shared VarMain As Variable

    ''' <summary>
    ''' Status of the latest operation; Parse reads it to decide whether DoParse runs, and DoParse
    ''' reads it after each ParseItem to detect EParser.
    ''' </summary>
    Private OpResult As TypeOfParseError
    ''' <summary>
    ''' Work list for DoParse: the root header first, then every child appended by GetTerms,
    ''' GetFactors, GetPowers or ExtractFunction, in the order they were appended.
    ''' </summary>
    Private ParseCollection As List(Of FunctionItem)

    ''' <summary>
    ''' User functions keyed by name; an item whose whole text equals a key is linked to that
    ''' function as a sub-function.
    ''' </summary>
    Private Shared intKnowFuncs As Dictionary(Of String, FunctionBase)
    ''' <summary>
    ''' Parameters are searched by name in list order by FindParamPosition, so when two share a name
    ''' only the first is ever found.
    ''' </summary>
    Private Shared ArrParam As List(Of Parameter)
    Private Shared ArrConst As Dictionary(Of String, ParameterBase)
    Private Shared Vars As Dictionary(Of String, Variable)
    ''' <summary>
    ''' Built-in operators and functions keyed by their expression text, such as "+" or "sin(", the
    ''' opening parenthesis being part of the key.
    ''' </summary>
    Private Shared HTblFunct As Dictionary(Of String, BuitlInFunctionContainer)
    ''' <summary>
    ''' Same keys as HTblFunct in insertion order; FindMoreSignificantOperator depends on "+", "-",
    ''' "*", "/", "^" holding indices 0 to 4 and treats every later index as a function.
    ''' </summary>
    Private Shared ArrFunctName As List(Of String)
    ''' <summary>
    ''' Holds values pushed by PushVariable and taken back by PopVariable.
    ''' </summary>
    Private Shared VarStack As Stack
    ''' <summary>
    ''' Maps each dependent-function container prototype to the time-dependence flag read from its
    ''' type's attributes.
    ''' </summary>
    Private Shared HtblDFCTypes As Dictionary(Of DependentFunctionContainer, Boolean)

    Private intIsParsing As Boolean
    ''' <summary>
    ''' Header being parsed; every FunctionItem created during the parse is constructed with it.
    ''' </summary>
    Private CurrentHeader As FunctionHeader
    Public Delegate Sub ParamsChangedEventHandler(ByVal sender As Object, ByVal e As CollectionChangedEventArgs)
    Public Shared Event ParamsChanged As ParamsChangedEventHandler
    Public Delegate Sub FunctionsChangedEventHandler(ByVal sender As Object, ByVal e As CollectionChangedEventArgs)
    Public Shared Event FunctionsChanged As FunctionsChangedEventHandler

    ''' <summary>
    ''' Each instance gets a fresh ParseCollection, but the shared tables are built only while
    ''' VarStack is still Nothing, which happens once. Binary operators are registered before the
    ''' unary functions so that they take the first five places in ArrFunctName.
    ''' </summary>
    Private Sub Initialize()

        ParseCollection = New List(Of FunctionItem)

        If VarStack Is Nothing Then
            VarStack = New Stack
            ArrParam = New List(Of Parameter)
            Vars = New Dictionary(Of String, Variable)
            ArrConst = New Dictionary(Of String, ParameterBase)
            intKnowFuncs = New Dictionary(Of String, FunctionBase)
            HTblFunct = New Dictionary(Of String, BuitlInFunctionContainer)
            ArrFunctName = New List(Of String)
            HtblDFCTypes = New Dictionary(Of DependentFunctionContainer, Boolean)
            InitializeVariables()
            InitArrayStringsBinarys()
            InitArrayStringsUnarys()
            InitializeConstants()
        End If
        blnStop = False
    End Sub

    ''' <summary>
    ''' Creates the main variable from "z", "x" and "y", in the same complex, real-part,
    ''' imaginary-part order that Add passes to Variable. The Nothing check keeps "z" from being
    ''' added to Vars a second time, which Dictionary.Add would reject.
    ''' </summary>
    Private Shared Sub InitializeVariables()

        If VarMain Is Nothing Then
            VarMain = New Variable("z", "x", "y")
            Vars.Add(VarMain.Name, VarMain)
            VarMain.NameSpace = NSContainer.Name
            NSContainer.Add(VarMain)
        End If

    End Sub

    ''' <summary>
    ''' Parallel arrays pair each name with its real and imaginary part by index r, so j and i both
    ''' hold 0 + 1i. The values pass through CSng, so e and pi are stored at Single precision.
    ''' </summary>
    Private Shared Sub InitializeConstants()
        Dim ListCtes() As String = {"e", "pi", "j", "i"}
        Dim RealParts() As Single = {CSng(E), CSng(PI), 0.0F, 0.0F}
        Dim ImaginaryParts() As Single = {0.0F, 0.0F, 1.0F, 1.0F}

        For r As Integer = 0 To ListCtes.GetUpperBound(0)
            Dim P As New Parameter(ListCtes(r))
            P.Real = RealParts(r)
            P.Imaginary = ImaginaryParts(r)
            ArrConst.Add(P.Name, P)
            P.NameSpace = NSContainer.Name
            NSContainer.Add(P)
        Next

    End Sub
    ''' <summary>
    ''' The lookup key is the expression text such as "sin(", not the display name such as "Sine";
    ''' any other text gives the fixed reply "UnkNown Function".
    ''' </summary>
    Public Shared Function GetFunctionDescription(ByVal FunctionName As String) As String
        If HTblFunct.ContainsKey(FunctionName) Then Return HTblFunct(FunctionName).FunctionDescription
        Return "UnkNown Function"
    End Function

    ''' <summary>
    ''' Each function is stored under its text including "(", which is what ExtractFunction and
    ''' FindMoreSignificantOperator search for. Dictionary.Add throws on a repeated key, so every
    ''' text must be unique. ArrFunctName receives the same text in the same order, placing all of
    ''' these from index 5 onward.
    ''' </summary>
    Private Shared Sub InitArrayStringsUnarys()

        Dim Func As New BuitlInFunctionContainer("Not", "complex not function: 1/Z", "neg(", AddressOf math.BVMathFunctions.[Not])
        HTblFunct.Add(Func.FunctionExpresionOperator, Func)
        ArrFunctName.Add(Func.FunctionExpresionOperator)


        Func = New BuitlInFunctionContainer("Sine", "complex Sine function: sin(Z)", "sin(", AddressOf math.BVMathFunctions.Sin)
        HTblFunct.Add(Func.FunctionExpresionOperator, Func)
        ArrFunctName.Add(Func.FunctionExpresionOperator)

        Func = New BuitlInFunctionContainer("Cosine", "complex Cosine function: cos(Z)", "cos(", AddressOf math.BVMathFunctions.Cos)
        HTblFunct.Add(Func.FunctionExpresionOperator, Func)
        ArrFunctName.Add(Func.FunctionExpresionOperator)

        Func = New BuitlInFunctionContainer("Tangent", "complex Tangent function: tan(Z)", "tan(", AddressOf math.BVMathFunctions.Tan)
        HTblFunct.Add(Func.FunctionExpresionOperator, Func)
        ArrFunctName.Add(Func.FunctionExpresionOperator)

        Func = New BuitlInFunctionContainer("Base 10 Logaritm", "complex Base 10 Logaritm function: log(Z)", "log(", AddressOf math.BVMathFunctions.Log)
        HTblFunct.Add(Func.FunctionExpresionOperator, Func)
        ArrFunctName.Add(Func.FunctionExpresionOperator)

        Func = New BuitlInFunctionContainer("Natural Logaritm", "complex Natural Logaritm function: ln(Z)", "ln(", AddressOf math.BVMathFunctions.Ln)
        HTblFunct.Add(Func.FunctionExpresionOperator, Func)
        ArrFunctName.Add(Func.FunctionExpresionOperator)

        Func = New BuitlInFunctionContainer("Square root", "complex square root function: sqr(Z)", "sqr(", AddressOf math.BVMathFunctions.Sqr)
        HTblFunct.Add(Func.FunctionExpresionOperator, Func)
        ArrFunctName.Add(Func.FunctionExpresionOperator)

        Func = New BuitlInFunctionContainer("hyperbolic sine", "complex hyperbolic sine function: sinh(Z)", "sinh(", AddressOf math.BVMathFunctions.Sinh)
        HTblFunct.Add(Func.FunctionExpresionOperator, Func)
        ArrFunctName.Add(Func.FunctionExpresionOperator)

        Func = New BuitlInFunctionContainer("hyperbolic cosine", "complex hyperbolic cosine function: cosh(Z)", "cosh(", AddressOf math.BVMathFunctions.Cosh)
        HTblFunct.Add(Func.FunctionExpresionOperator, Func)
        ArrFunctName.Add(Func.FunctionExpresionOperator)

        Func = New BuitlInFunctionContainer("hyperbolic tangent", "complex hyperbolic tangent function: tanh(Z)", "tanh(", AddressOf math.BVMathFunctions.Tanh)
        HTblFunct.Add(Func.FunctionExpresionOperator, Func)
        ArrFunctName.Add(Func.FunctionExpresionOperator)

        Func = New BuitlInFunctionContainer("Module", "Module of some complex function: mod(Z)", "mod(", AddressOf math.BVMathFunctions.ComplexModule)
        HTblFunct.Add(Func.FunctionExpresionOperator, Func)
        ArrFunctName.Add(Func.FunctionExpresionOperator)

        Func = New BuitlInFunctionContainer("Sinc", "complex Sinc(z) function: sinc(Z)", "sinc(", AddressOf math.BVMathFunctions.Sinc)
        HTblFunct.Add(Func.FunctionExpresionOperator, Func)
        ArrFunctName.Add(Func.FunctionExpresionOperator)

        Func = New BuitlInFunctionContainer("Escalon", "complex stair functions: esc(Z)", "esc(", AddressOf math.BVMathFunctions.ComplexEsc)
        HTblFunct.Add(Func.FunctionExpresionOperator, Func)
        ArrFunctName.Add(Func.FunctionExpresionOperator)

        Func = New BuitlInFunctionContainer("Rampa", "complex ramp function: ram(Z)", "ram(", AddressOf math.BVMathFunctions.ComplexRamp)
        HTblFunct.Add(Func.FunctionExpresionOperator, Func)
        ArrFunctName.Add(Func.FunctionExpresionOperator)

        Func = New BuitlInFunctionContainer("Pulse", "complex Pulse function: pul(Z)", "pul(", AddressOf math.BVMathFunctions.ComplexPulse)
        HTblFunct.Add(Func.FunctionExpresionOperator, Func)
        ArrFunctName.Add(Func.FunctionExpresionOperator)

        Func = New BuitlInFunctionContainer("Real Part", "complex Real Part function: real(z)", "real(", AddressOf math.BVMathFunctions.Real)
        HTblFunct.Add(Func.FunctionExpresionOperator, Func)
        ArrFunctName.Add(Func.FunctionExpresionOperator)

        Func = New BuitlInFunctionContainer("Imaginary part", "complex Imaginary Part function: imag(Z)", "imag(", AddressOf math.BVMathFunctions.Imaginary)
        HTblFunct.Add(Func.FunctionExpresionOperator, Func)
        ArrFunctName.Add(Func.FunctionExpresionOperator)

        Func = New BuitlInFunctionContainer("Inverse Tangent", "complex arc-tangent function: arctan(Z)", "arctan(", AddressOf math.BVMathFunctions.ArcTan)
        HTblFunct.Add(Func.FunctionExpresionOperator, Func)
        ArrFunctName.Add(Func.FunctionExpresionOperator)

        Func = New BuitlInFunctionContainer("Inverse hyperbolic tangent", "complex not function: arctanh(Z)", "arctanh(", AddressOf math.BVMathFunctions.ArcTanh)
        HTblFunct.Add(Func.FunctionExpresionOperator, Func)
        ArrFunctName.Add(Func.FunctionExpresionOperator)

        Func = New BuitlInFunctionContainer("Cosecant", "complex Cosecant function: cosec(Z)", "cosec(", AddressOf math.BVMathFunctions.ComplexCosec)
        HTblFunct.Add(Func.FunctionExpresionOperator, Func)
        ArrFunctName.Add(Func.FunctionExpresionOperator)

        Func = New BuitlInFunctionContainer("Secant", "complex Secant function: sec(Z)", "sec(", AddressOf math.BVMathFunctions.ComplexSec)
        HTblFunct.Add(Func.FunctionExpresionOperator, Func)
        ArrFunctName.Add(Func.FunctionExpresionOperator)

        Func = New BuitlInFunctionContainer("Cotangent", "complex Cotangent function: cotan(Z)", "cotan(", AddressOf math.BVMathFunctions.ComplexCoTan)
        HTblFunct.Add(Func.FunctionExpresionOperator, Func)
        ArrFunctName.Add(Func.FunctionExpresionOperator)

        ' Derivative and integral are backed by container objects instead of a delegate;
        ' ExtractFunction clones the stored object for each use, and HtblDFCTypes records the
        ' time-dependence flag of each.
        Dim DFPointer As DependentFunctionContainer = New DFCDerivade

        Func = New BuitlInFunctionContainer("Derivade", "complex Derivade: der(f1)", "der(", DFPointer)
        HTblFunct.Add(Func.FunctionExpresionOperator, Func)
        ArrFunctName.Add(Func.FunctionExpresionOperator)
        HtblDFCTypes.Add(DFPointer, IsTimeDependient(DFPointer))

        DFPointer = New DFCIntegral
        Func = New BuitlInFunctionContainer("Integral", "complex Integral: int(f1)", "int(", DFPointer)
        HTblFunct.Add(Func.FunctionExpresionOperator, Func)
        ArrFunctName.Add(Func.FunctionExpresionOperator)
        HtblDFCTypes.Add(DFPointer, IsTimeDependient(DFPointer))

    End Sub

    ''' <summary>
    ''' Reads the attributes of the container's runtime type, inherited ones included, and returns
    ''' True at the first AttributeTimeDependient whose IsTimeDependient is True. With no such
    ''' attribute, or only ones set to False, the result is False.
    ''' </summary>
    Public Shared Function IsTimeDependient(ByVal dfc As DependentFunctionContainer) As Boolean
        Dim visibleAtt As System.Attribute
        Dim objTipo2Analize As Type
        objTipo2Analize = dfc.GetType

        Dim CustomAtts() As Object = objTipo2Analize.GetCustomAttributes(True)

        For i As Integer = 0 To CustomAtts.GetUpperBound(0)
            visibleAtt = CType(CustomAtts(i), System.Attribute)
            If TypeOf visibleAtt Is AttributeTimeDependient _
            AndAlso CType(visibleAtt, AttributeTimeDependient).IsTimeDependient Then
                Return CType(visibleAtt, AttributeTimeDependient).IsTimeDependient
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Must run before InitArrayStringsUnarys. The order + - * / ^ fixes indices 0 to 4 in
    ''' ArrFunctName, and FindMoreSignificantOperator splits at the earliest of these it finds, so
    ''' "+" binds loosest and "^" tightest.
    ''' </summary>
    Private Shared Sub InitArrayStringsBinarys()

        Dim Func As New BuitlInFunctionContainer("Add", "complex functions Add", "+", AddressOf math.BVMathFunctions.Add)
        HTblFunct.Add(Func.FunctionExpresionOperator, Func)
        ArrFunctName.Add(Func.FunctionExpresionOperator)

        Func = New BuitlInFunctionContainer("Subb", "complex functions substraction", "-", AddressOf math.BVMathFunctions.[Sub])
        HTblFunct.Add(Func.FunctionExpresionOperator, Func)
        ArrFunctName.Add(Func.FunctionExpresionOperator)

        Func = New BuitlInFunctionContainer("Multiply", "complex functions Multiplication", "*", AddressOf math.BVMathFunctions.Product)
        HTblFunct.Add(Func.FunctionExpresionOperator, Func)
        ArrFunctName.Add(Func.FunctionExpresionOperator)

        Func = New BuitlInFunctionContainer("Division", "complex functions Division", "/", AddressOf math.BVMathFunctions.Division)
        HTblFunct.Add(Func.FunctionExpresionOperator, Func)
        ArrFunctName.Add(Func.FunctionExpresionOperator)

        Func = New BuitlInFunctionContainer("Power", "complex functions Power", "^", AddressOf math.BVMathFunctions.Power)
        HTblFunct.Add(Func.FunctionExpresionOperator, Func)
        ArrFunctName.Add(Func.FunctionExpresionOperator)

    End Sub

    ''' <summary>
    ''' Returns the dictionary's Values view, which reflects later additions rather than a snapshot.
    ''' </summary>
    Public Shared ReadOnly Property BuiltInFunctions() As System.Collections.ICollection
        Get
            Return HTblFunct.Values
        End Get
    End Property
    ''' <summary>
    ''' Keys view of HTblFunct, i.e. the texts "+", "sin(" and so on that the parser matches.
    ''' </summary>
    Public Shared ReadOnly Property BuiltInFunctionsExpresion() As System.Collections.ICollection
        Get
            Return HTblFunct.Keys
        End Get
    End Property
    Public Shared ReadOnly Property KnownFuntions() As System.Collections.ICollection
        Get
            Return intKnowFuncs.Values
        End Get
    End Property
    Public Shared ReadOnly Property KnownFuntionsNames() As System.Collections.ICollection
        Get
            Return intKnowFuncs.Keys
        End Get
    End Property


    Friend Shared ReadOnly Property Variable() As Variable
        Get
            Return VarMain
        End Get
    End Property

    ''' <summary>
    ''' ToArray builds a new array on each call, so changing the array does not change ArrParam,
    ''' though the Parameter objects are the same ones.
    ''' </summary>
    Public Shared ReadOnly Property Parameters() As Parameter()
        Get
            Return ArrParam.ToArray
        End Get
    End Property

    Public ReadOnly Property IsParsing() As Boolean
        Get
            Return intIsParsing
        End Get
    End Property

    ''' <summary>
    ''' A new non-empty text is stored, the work list is cleared and OpResult becomes Initialized.
    ''' An empty text keeps the old one, sets ENoString and sends a warning. Setting the same text
    ''' only resets OpResult to Initialized, so a repeated Parse of the same text still runs.
    ''' </summary>
    Private Property strToParse() As String
        Get
            Return intstr2Parse
        End Get
        Set(ByVal value As String)

            If intstr2Parse <> value Then
                If value <> "" Then
                    intstr2Parse = value
                    ParseCollection.Clear()
                    OpResult = TypeOfParseError.Initialized

                Else
                    OpResult = TypeOfParseError.ENoString
                    MessageManager.Send(Me, New MessageEventArgs("Must specify a valid String", MessageEventArgs.EMessageType.Warning))
                End If

            Else
                OpResult = TypeOfParseError.Initialized
            End If

        End Set
    End Property
    <ComponentModel.Browsable(False)> _
    Public ReadOnly Property ParseResult() As TypeOfParseError
        Get
            Return OpResult
        End Get
    End Property

    ''' <summary>
    ''' CType raises InvalidCastException when the FunctionBase stored under the name is not a
    ''' [Function]; an unknown name gives Nothing.
    ''' </summary>
    Public Function GetFunction(ByVal FunctionName As String) As [Function]
        If intKnowFuncs.ContainsKey(FunctionName) Then Return CType(intKnowFuncs.Item(FunctionName), [Function])
        Return Nothing
    End Function

    ''' <summary>
    ''' Stack.Pop throws InvalidOperationException when the stack is empty; a Nothing entry returns
    ''' the unassigned local c instead of being cast.
    ''' </summary>
    Public Shared Function PopVariable() As ComplexUndefinied
        Dim v As Object = VarStack.Pop
        'v cast ComplexUndefinied 
        Dim c As ComplexUndefinied
        If v Is Nothing Then Return c
        Return CType(v, ComplexUndefinied)
    End Function


    ''' <summary>
    ''' Only keys of Vars are accepted, and Vars starts with just the main variable's complex name,
    ''' so the real and imaginary part names are rejected here. An unknown name breaks into the
    ''' debugger and then throws.
    ''' </summary>
    Public Shared Sub PushVariable(ByVal VariableName As String)
        If Vars.ContainsKey(VariableName) Then
            VarStack.Push(Vars.Item(VariableName).Value)

        Else
            Debugger.Break()
            Throw New Exception("unknown variable name")
        End If
    End Sub

    ''' <summary>
    ''' Dictionary.Add throws ArgumentException when the complex name is already present, "z"
    ''' included; unlike the main variable, these are not added to NSContainer.
    ''' </summary>
    Public Sub Add(ByVal NameVarCplx As String, ByVal NameVarRe As String, ByVal NameVarIm As String)
        Dim v As New Variable(NameVarCplx, NameVarRe, NameVarIm)
        Vars.Add(v.Name, v)
    End Sub

    ''' <summary>
    ''' Duplicates are detected by name and only produce a warning. FunctionsChanged is shared, so
    ''' listeners see additions from every instance, with the adding instance as sender.
    ''' </summary>
    Public Sub Add(ByVal KnownFunc As FunctionBase)
        If Not intKnowFuncs.ContainsKey(KnownFunc.Name) Then
            intKnowFuncs.Add(KnownFunc.Name, KnownFunc)
            RaiseEvent FunctionsChanged(Me, New CollectionChangedEventArgs(KnownFunc, CollectionChangedEventArgs.OperationTypes.Added))
        Else
            MessageManager.Send(Me, New MessageEventArgs("Function Already Added", MessageEventArgs.EMessageType.Warning))
        End If
    End Sub

    ''' <summary>
    ''' The duplicate test uses List.Contains, which compares objects rather than names, so two
    ''' Parameter objects named alike can both be added. When a parameter is rejected, rta keeps its
    ''' default value.
    ''' </summary>
    Public Function Add(ByVal newParam As Parameter) As AddParamResult
        Dim rta As AddParamResult

        If Not ArrParam.Contains(newParam) Then
            ArrParam.Add(newParam)
            RaiseEvent ParamsChanged(Me, New CollectionChangedEventArgs(newParam, CollectionChangedEventArgs.OperationTypes.Added))
            rta = AddParamResult.Added
        Else
            MessageManager.Send(Me, New MessageEventArgs("This Parameter Was Added Before"))
        End If
        Return rta
    End Function

    ''' <summary>
    '''  gets or sets the calculates value for the main variable
    ''' </summary>
    Public Shared Property Value() As ComplexUndefinied
        Get
            Return VarMain.Value
        End Get
        Set(ByVal value As ComplexUndefinied)
            ' Replaces the whole value of the shared main variable, so every instance sees the
            ' change.
            VarMain.Value = value
        End Set
    End Property

    ''' <summary>
    ''' The name is compared with the complex, real and imaginary names of the main variable in that
    ''' order. For example, SetValue("x", 3 + 4i) with "x" as the real name sets only the real part
    ''' to 3 and leaves the imaginary part as it was. It breaks into the debugger whenever one is
    ''' attached.
    ''' </summary>
    Public Shared Sub SetValue(ByVal Varname As String, ByVal NewValue As ComplexUndefinied)
        If Debugger.IsAttached Then Debugger.Break()
        If VarMain.Name = Varname Then
            VarMain.Value = NewValue
            Return
        End If

        If VarMain.RealVariableName = Varname Then
            VarMain.Real = NewValue.Real
            Return
        End If

        If VarMain.ImaginaryVariableName = Varname Then
            VarMain.Imaginary = NewValue.Imaginary
            Return
        End If

        If Vars.ContainsKey(Varname) Then
            Dim v As Variable = Vars.Item(Varname)

        End If

    End Sub


    ''' <summary>
    ''' Removes the first parameter with that name and raises ParamsChanged with the removed object.
    ''' An unknown name gives False and raises no event.
    ''' </summary>
    Public Function Remove(ByVal paramName As String) As Boolean
        Remove = False
        Dim pos As Integer = FindParamPosition(paramName)
        If pos >= 0 Then
            Dim p As Parameter = ArrParam(pos)
            ArrParam.RemoveAt(pos)
            Remove = True
            RaiseEvent ParamsChanged(Me, New CollectionChangedEventArgs(p, CollectionChangedEventArgs.OperationTypes.Removed))
        End If
    End Function


    ''' <summary>
    ''' Returns True after removing by name; for an unknown name the function ends without a Return
    ''' statement, giving the default False, and no event is raised.
    ''' </summary>
    Public Function Remove(ByVal KnownFunc As [Function]) As Boolean

        If intKnowFuncs.ContainsKey(KnownFunc.Name) Then
            intKnowFuncs.Remove(KnownFunc.Name)
            RaiseEvent FunctionsChanged(Me, New CollectionChangedEventArgs(KnownFunc, CollectionChangedEventArgs.OperationTypes.Removed))
            Return True
        End If
    End Function

    ''' <summary>
    ''' On a miss a message is sent as well as returning Nothing, so callers should test for
    ''' Nothing.
    ''' </summary>
    Public Function GetParam(ByVal ParamName As String) As Parameter
        Dim posic As Integer = FindParamPosition(ParamName)
        If posic >= 0 Then
            Return ArrParam(posic)
        Else
            MessageManager.Send(Me, New MessageEventArgs("Parameter not Found"))
            Return Nothing
        End If
    End Function

    Public Function Contains(ByVal KnownFunc As [Function]) As Boolean
        ' ContainsValue scans every entry and compares objects, not names.
        Return intKnowFuncs.ContainsValue(KnownFunc)
    End Function

    Public Function Contains(ByVal p As Parameter) As Boolean
        Return ArrParam.Contains(p)
    End Function

    Public Function Contains(ByVal v As Variable) As Boolean
        Return Vars.ContainsValue(v)
    End Function

    ''' <summary>
    ''' Shared and compares by name, unlike the instance overloads above, which compare objects.
    ''' </summary>
    Public Shared Function Contains(ByVal FuncName As String) As Boolean
        Return intKnowFuncs.ContainsKey(FuncName)
    End Function

    ''' <summary>
    ''' Converts "1,1" to learn which decimal separator the current culture reads back unchanged. If
    ''' the text survives the round trip, every "." becomes ","; otherwise, or if conversion throws,
    ''' every "," becomes ".". Example under a comma culture: "1.5+2.5" becomes "1,5+2,5". Each pass
    ''' replaces the first match only.
    ''' </summary>
    Private Function ReplaceComas(ByRef StrEcuat As String) As String
        Dim Contador As Integer
        Dim inicio As Integer
        Dim NoOfPoints As String
        ReplaceComas = StrEcuat
        Try
            NoOfPoints = "1,1"
            Dim f As Single = CSng(NoOfPoints)
            If CStr(f) = NoOfPoints Then
                NoOfPoints = StrEcuat
                Do
                    inicio = InStr(1, NoOfPoints, ".", CompareMethod.Text)
                    ' The converted text is returned only here, when no separator remains; if the
                    ' loop ends after 51 replacements, the function returns the text it was given,
                    ' unchanged.
                    If inicio = 0 Then ReplaceComas = NoOfPoints : Exit Function
                    NoOfPoints = Left(NoOfPoints, inicio - 1) & "," & Right(NoOfPoints, Len(NoOfPoints) - inicio)
                    Contador += 1
                Loop Until blnStop Or Contador > 50
            Else
                NoOfPoints = StrEcuat
                Do
                    inicio = InStr(1, NoOfPoints, ",", CompareMethod.Text)
                    If inicio = 0 Then ReplaceComas = NoOfPoints : Exit Function
                    NoOfPoints = Left(NoOfPoints, inicio - 1) & "." & Right(NoOfPoints, Len(NoOfPoints) - inicio)
                    Contador += 1
                Loop Until blnStop Or Contador > 50
            End If
        Catch
            NoOfPoints = StrEcuat
            Do
                inicio = InStr(1, NoOfPoints, ",", CompareMethod.Text)
                If inicio = 0 Then ReplaceComas = NoOfPoints : Exit Function
                NoOfPoints = Left(NoOfPoints, inicio - 1) & "." & Right(NoOfPoints, Len(NoOfPoints) - inicio)
                Contador += 1
            Loop Until blnStop Or Contador > 50
        End Try

    End Function

    ''' <summary>
    ''' Removes spaces one at a time, so "sin( z )" becomes "sin(z)". After 51 removals it stops,
    ''' breaks into the debugger and returns the text with any remaining spaces.
    ''' </summary>
    Private Function ExtractSpaces(ByVal StrEcuat As String) As String
        Dim Contador As Integer
        Dim Posicion As Integer
        Do
            Posicion = InStr(1, StrEcuat, " ", CompareMethod.Text)
            If Posicion = 0 Then
                Return StrEcuat
            Else
                StrEcuat = Left(StrEcuat, Posicion - 1) & Right(StrEcuat, Len(StrEcuat) - Posicion)
                Contador += 1
            End If
        Loop Until blnStop OrElse Contador > 50
        Debugger.Break()
        Return StrEcuat

    End Function

    ''' <summary>
    ''' While the text starts with "(", it drops the first and last characters and keeps the result
    ''' only if VerifieParentesis finds it balanced. Trace: "((z+1))" gives "(z+1)" and then "z+1".
    ''' For "(a)*(b)" the inner "a)*(b" goes below zero depth, so the text is kept as it is.
    ''' </summary>
    Private Function ExtractParentesis(ByVal strEcuation As String) As String
        ExtractParentesis = strEcuation

        Dim StrTmp As String = Left(strEcuation, 1)
        While StrTmp = "("
            StrTmp = Mid(strEcuation, 2, Len(strEcuation) - 2)
            If Not VerifieParentesis(StrTmp, False) Then
                ExtractParentesis = StrTmp
                strEcuation = StrTmp
            Else
                Exit While
            End If
            StrTmp = Left(strEcuation, 1)
        End While

    End Function

    ''' <summary>
    ''' Returns the smaller positive index of "-" and "+", or falls through to 0 when neither splits
    ''' the text. Example "a+b-c": plus at 1 and minus at 3 give 1. The result is a 0-based index,
    ''' which equals the length of the text before the sign; both SaveOnItmEcuation's Left and
    ''' GetTerms's Right rely on that.
    ''' </summary>
    Private Function FindTermSignPosition(ByVal Ecuation As String) As Integer

        Dim MinusSign As Integer = FindTermSignPosition(Ecuation, "-")
        Dim PlusSign As Integer = FindTermSignPosition(Ecuation, "+")

        If MinusSign > 0 Then
            If MinusSign < PlusSign AndAlso PlusSign > 0 Then
                Return MinusSign
            ElseIf PlusSign > 0 Then
                Return PlusSign
            Else
                'not plus sign find an minus sign > 0 ==> return minus sign 
                Return MinusSign
            End If
        ElseIf PlusSign > 0 Then
            'notminus find an plus sign return it
            Return PlusSign
        End If
    End Function

    ''' <summary>
    ''' Searching starts at index 1, so a leading unary sign is never a split point. A sign right
    ''' after "(" is unary and skipped. A sign after "E" preceded by a digit, as in "2E-3", is an
    ''' exponent and skipped. Any other sign splits only if the text before it is not inside
    ''' parentheses. Trace "sin(z-1)+2": "-" at 5 has "sin(z" before it and is skipped, while "+" at
    ''' 8 follows the balanced "sin(z-1)" and is returned.
    ''' </summary>
    Private Function FindTermSignPosition(ByVal Ecuation As String, ByVal TermSign As String) As Integer
        Dim FoundPos As Integer
        Dim i As Integer = 1
        While i < Ecuation.Length
            FoundPos = Ecuation.IndexOf(TermSign, i)
            If FoundPos > 0 Then
                Dim charTmp As String = Ecuation.Substring(FoundPos - 1, 1)
                If charTmp = "E" AndAlso FoundPos > 1 Then
                    charTmp = Ecuation.Substring(FoundPos - 2, 1)
                    'exponential sign
                    If Not IsNumeric(charTmp) Then
                        'it is at the first is an term sign
                        Return FoundPos
                    End If
                ElseIf charTmp = "(" Then
                    'between parenthesis cannot be an term sign

                ElseIf charTmp = ")" Then
                    If Not VerifieParentesis(Ecuation.Remove(FoundPos), False) Then Return FoundPos
                ElseIf Not VerifieParentesis(Ecuation.Remove(FoundPos), False) Then
                    Return FoundPos
                End If
                ' Continues the search just past this occurrence; when IndexOf returns -1, the
                ' Else branch gives 0.
                i = FoundPos
            Else
                'theris no sign
                Return 0
            End If
            i += 1
        End While
    End Function

    ''' <summary>
    ''' Tracks parenthesis depth and, at each depth-zero position, looks at the next character. For
    ''' "*" it returns minus that character's 1-based position and for "/" it returns plus the
    ''' position, so the sign tells the operator; otherwise it returns 0. Examples: "2*z/3" gives
    ''' -2, "z/3" gives 2, and "(a*b)/c" gives 6 because the "*" is at depth one.
    ''' </summary>
    Private Function BuscarPor(ByVal Ecuation As String) As Integer
        Dim Contador As Integer
        Dim Posicion As Integer
        Dim eval As String
        Posicion = InStr(1, Ecuation, "(", CompareMethod.Text)

        For Posic As Integer = 1 To Len(Ecuation)
            eval = Mid(Ecuation, Posic, 1)
            If eval = "(" Then
                Contador += 1
            ElseIf eval = ")" Then
                Contador -= 1
            End If
            If Contador = 0 Then
                eval = Mid(Ecuation, Posic + 1, 1)
                If eval = "*" Then
                    Return -(Posic + 1)
                ElseIf eval = "/" Then
                    Return (Posic + 1)
                End If
            End If
        Next

    End Function

    ''' <summary>
    ''' Maps the character at 1-based Pointer to a TypeOperation code. ")" counts as an operator so
    ''' that "))" passes VerifieParentesis, and a position past the end reads "" and gives OpNone.
    ''' </summary>
    Private Function FindOperator(ByVal Pointer As Integer, ByVal Str2Eval As String) As Integer
        Dim Que As String
        Que = Mid(Str2Eval, Pointer, 1)
        If Que = "+" Then
            Return TypeOperation.OpPlus
        ElseIf Que = "-" Then
            Return TypeOperation.OpSub
        ElseIf Que = "*" Then
            Return TypeOperation.OpMult
        ElseIf Que = "^" Then
            Return TypeOperation.OpExp
        ElseIf Que = "/" Then
            Return TypeOperation.OpDiv
        ElseIf Que = ")" Then
            Return TypeOperation.OpParentesis
        Else
            Return TypeOperation.OpNone
        End If

    End Function

    ''' <summary>
    ''' True means a problem and False means balanced or no parentheses at all. There are three
    ''' failures: ")" followed by something other than an operator or ")", as in "(z)2"; depth
    ''' falling below zero; and an unclosed "(". With SendMessageOnFail False, callers read True as
    ''' "this prefix ends inside parentheses", e.g. "sin(z" gives True. Only DoParse passes True,
    ''' which sets OpResult and sends an error.
    ''' </summary>
    Private Function VerifieParentesis(ByVal Ecuation As String, ByVal SendMessageOnFail As Boolean) As Boolean
        Dim StrEval As String
        Dim Posic As Integer
        Dim Contador As Integer

        Posic = InStr(1, Ecuation, "(", CompareMethod.Text)
        VerifieParentesis = False
        If Posic = 0 Then
            Posic = InStr(1, Ecuation, ")", CompareMethod.Text)
            If Posic = 0 Then Exit Function
        End If

        StrEval = Ecuation
        Contador = 0

        For Pos As Integer = 1 To Len(StrEval)
            If Mid(StrEval, Pos, 1) = "(" Then Contador += 1
            If Mid(StrEval, Pos, 1) = ")" Then
                Contador -= 1
                Posic = FindOperator(Pos + 1, Ecuation)
                If Posic = TypeOperation.OpNone And Pos < Len(StrEval) Then
                    If SendMessageOnFail Then
                        OpResult = TypeOfParseError.EOperatorNeededAfterParenthesis
                        MessageManager.Send(Me, New MessageEventArgs("Operator Needed After Parenthesis", MessageEventArgs.EMessageType.[Error]))
                    End If
                    Return True
                End If
            End If
            If Contador < 0 Then
                If SendMessageOnFail Then
                    OpResult = TypeOfParseError.EOperatorNeededAfterParenthesis
                    MessageManager.Send(Me, New MessageEventArgs("Operator Needed After Parenthesis", MessageEventArgs.EMessageType.[Error]))
                End If
                Return True
            End If
        Next
        If Contador > 0 Then
            If SendMessageOnFail Then
                OpResult = TypeOfParseError.EToMuchParenthesis
                MessageManager.Send(Me, New MessageEventArgs("To much Parenthesis", MessageEventArgs.EMessageType.[Error]))
            End If
            Return True
        End If
    End Function

#Region " Custum Function More important"
    ''' <summary>
    ''' Splits the item into signed terms that become children of one "+" node; each term is also
    ''' queued on ParseCollection so that DoParse parses it later. Trace "z-1+x": the children are
    ''' "z", then "1" with FunctionIndex 1 from its minus sign, then "x".
    ''' </summary>
    Private Function GetTerms(ByVal CurrItmEc As FunctionItem) As TypeOfFunction
        Dim Pointer As Integer
        Dim pItems As FunctionItem
        Dim StrTmp As String

        StrTmp = ExtractParentesis(CurrItmEc.Expresion) 'extract the parentesis when an many parentesis embrace the hole ecuation
        If StrTmp <> CurrItmEc.Expresion Then
            CurrItmEc.Expresion = StrTmp
        End If
        GetTerms = TypeOfFunction.fReal

        pItems = SaveOnItmEcuation(StrTmp, Pointer)

        CurrItmEc.Operation = TypeOperation.OpPlus
        CurrItmEc.TypeOfVariable = NoSNoVal(CurrItmEc)
        CurrItmEc.Add(HTblFunct("+").DelegatePointer)

        Do
            CurrItmEc.Add(pItems)
            ParseCollection.Add(pItems)
            If Pointer = 0 Then Exit Do
            If Pointer > 0 Then
                ' Dropping exactly Pointer characters keeps the sign at the front of the remaining
                ' text, where ResolvePlusMinus of the next item reads it.
                StrTmp = Right(StrTmp, Len(StrTmp) - Pointer)
            Else
                StrTmp = Right(StrTmp, Len(StrTmp) + Pointer + 1)
            End If
            pItems = SaveOnItmEcuation(StrTmp, Pointer)

        Loop Until blnStop
    End Function

    ''' <summary>
    ''' intTmp receives the split index, and Left(strEcuation, intTmp) is the text before the sign.
    ''' ResolvePlusMinus then strips leading signs, and an odd count of "-" sets FunctionIndex to 1.
    ''' </summary>
    Private Function SaveOnItmEcuation(ByVal strEcuation As String, ByRef intTmp As Integer) As FunctionItem
        intTmp = FindTermSignPosition(strEcuation)
        Dim item As New FunctionItem(CurrentHeader)

        If intTmp = 0 Then
            item.Expresion = strEcuation
        ElseIf intTmp > 0 Then
            item.Expresion = Left(strEcuation, intTmp)
        ElseIf intTmp < 0 Then
            item.Expresion = Left(strEcuation, -intTmp - 1)
        End If
        If ResolvePlusMinus(item) Then
            item.FunctionIndex = 1
        End If
        Return item
    End Function

    ''' <summary>
    ''' BuscarPor's sign tells which operator was found, and both branches keep the text before it:
    ''' "/" at position p gives Left(p - 1), and "*" gives -p and also Left(p - 1).
    ''' </summary>
    Private Function SaveOnItmEcuationFactor(ByVal strEcuation As String, ByRef intTmp As Integer) As FunctionItem
        Dim item As New FunctionItem(CurrentHeader)
        intTmp = BuscarPor(strEcuation)
        If intTmp = 0 Then
            item.Expresion = strEcuation
        ElseIf intTmp > 0 Then
            item.Expresion = Left(strEcuation, intTmp - 1)
        Else
            item.Expresion = Left(strEcuation, -intTmp - 1)
        End If
        Return item
    End Function

    ''' <summary>
    ''' The text is cut at the first "^" only when FindMoreSignificantOperator reports "^", meaning
    ''' no "+", "-", "*" or "/" split applies. Otherwise the whole text is kept and intTmp 0 ends
    ''' GetPowers' loop; a plain number such as "2" gives "0" and also ends it.
    ''' </summary>
    Private Function SaveOnItmEcuationPower(ByVal strEcuation As String, ByRef intTmp As Integer) As FunctionItem
        Dim item As New FunctionItem(CurrentHeader)
        If FindMoreSignificantOperator(strEcuation) = "^" Then
            intTmp = InStr(1, strEcuation, "^", CompareMethod.Text)
            If intTmp = 0 Then
                item.Expresion = strEcuation
            ElseIf intTmp > 0 Then
                item.Expresion = Left(strEcuation, intTmp - 1)
            Else
                item.Expresion = Left(strEcuation, -intTmp - 1)
            End If
        Else
            item.Expresion = strEcuation
            intTmp = 0
        End If
        Return item
    End Function

    ''' <summary>
    ''' Splits at each "^", left to right, under one OpExp node that holds the "^" delegate. Trace
    ''' "z^2": the children are "z" and then "2". "z^2^3" gives three children of the same node.
    ''' </summary>
    Private Function GetPowers(ByVal CurrItmEc As FunctionItem) As TypeOfFunction
        Dim Pointer As Integer
        Dim pItems As FunctionItem
        Dim StrTmp As String

        StrTmp = ExtractParentesis(CurrItmEc.Expresion)
        If StrTmp <> CurrItmEc.Expresion Then
            CurrItmEc.Expresion = StrTmp
        End If

        GetPowers = TypeOfFunction.fReal
        pItems = SaveOnItmEcuationPower(StrTmp, Pointer)
        If Pointer > 0 Then
            CurrItmEc.Operation = TypeOperation.OpExp
        Else
            'only for debug
            Debugger.Break()
        End If
        CurrItmEc.TypeOfVariable = NoSNoVal(CurrItmEc)
        CurrItmEc.funcDelegate = HTblFunct("^").DelegatePointer
        Do
            CurrItmEc.Add(pItems)
            ParseCollection.Add(pItems)
            If Pointer = 0 Then Exit Do
            StrTmp = Right(StrTmp, Len(StrTmp) - Pointer)
            StrTmp = ExtractParentesis(StrTmp)
            pItems = SaveOnItmEcuationPower(StrTmp, Pointer)
        Loop Until blnStop
    End Function

    ''' <summary>
    ''' Splits into factors under a node holding the "*" and then the "/" delegate. Trace "2*z/3":
    ''' BuscarPor gives -2, so "2" is taken and "z/3" remains; then 2, so "z" is taken and "3"
    ''' remains; then 0, so "3" is the last factor and gets FunctionIndex 1.
    ''' </summary>
    Private Function GetFactors(ByVal CurrItmEc As FunctionItem) As TypeOfFunction
        Dim Pointer As Integer
        Dim pItems As FunctionItem
        Dim Firststep As Boolean
        Dim StrTmp As String = CurrItmEc.Expresion

        Pointer = FindTermSignPosition(StrTmp)

        GetFactors = TypeOfFunction.fReal
        pItems = SaveOnItmEcuationFactor(StrTmp, Pointer)

        CurrItmEc.Operation = TypeOperation.OpMult
        CurrItmEc.TypeOfVariable = NoSNoVal(CurrItmEc)
        ' The "*" delegate is added before "/", the same order as the 0 and 1 FunctionIndex values
        ' set in the loop below.
        CurrItmEc.Add(HTblFunct("*").DelegatePointer)
        CurrItmEc.Add(HTblFunct("/").DelegatePointer)
        Do
            CurrItmEc.Add(pItems)
            ParseCollection.Add(pItems)
            ' Firststep carries over from the previous step whether a "/" preceded this factor;
            ' such a factor is marked with FunctionIndex 1.
            If Firststep Then pItems.FunctionIndex = 1
            If Pointer > 0 Then
                Firststep = True
            Else
                Firststep = False
            End If
            If Pointer = 0 Then Exit Do
            If Pointer < 0 Then
                ' Pointer is negative for "*", so Len + Pointer is the number of characters after
                ' the "*".
                StrTmp = Right(StrTmp, Len(StrTmp) + Pointer)
            Else
                StrTmp = Right(StrTmp, Len(StrTmp) - Pointer)
            End If
            pItems = SaveOnItmEcuationFactor(StrTmp, Pointer)
        Loop Until blnStop
    End Function

    ''' <summary>
    ''' Chooses the operator to split at by scanning ArrFunctName in order and returning the first
    ''' match outside parentheses, so "+" wins over "-", and both win over "*", "/", "^" and
    ''' functions. A plain number, or text in which nothing qualifies, gives "0"; any function text
    ''' gives "Func".
    ''' </summary>
    Private Function FindMoreSignificantOperator(ByVal Str2Eval As String) As String
        Dim Largo As Integer
        Dim strData As String
        Dim strCalc As String
        Dim strTmp As String
        Dim isInsideParenthesis As Boolean
        Dim Pos As Integer
        Dim Pointer As Integer


        If CStr(Val(Str2Eval)) = Str2Eval Then
            strCalc = "0"
        Else
            strData = Str2Eval


            For Pointer = 0 To ArrFunctName.Count - 1
                strTmp = ArrFunctName(Pointer)
                Largo = Len(strTmp)
                Do
                    ' For "+", "-", "*" and "/" the first search starts at position 2, so the
                    ' first character is never taken as the operator.
                    If Pos = 0 And Pointer < 4 Then
                        Pos = InStr(2, strData, strTmp, CompareMethod.Text)
                    Else
                        Pos = InStr(Pos + 1, strData, strTmp, CompareMethod.Text)
                    End If

                    If Pos > 0 Then
                        strCalc = Left(strData, Pos - 1)
                        isInsideParenthesis = VerifieParentesis(strCalc, False)
                    End If
                    If Pos > 0 AndAlso Not isInsideParenthesis Then
                        ' For "+", "-" and "*", an occurrence at position 1 or right after "E", as
                        ' in "1E-3", is skipped and the search moves on.
                        If Not (Pointer <= 2 AndAlso (strTmp = "+" AndAlso strTmp = "-" OrElse (Pos <= 1 OrElse Mid(strData, Pos - 1, 1) = "E"))) Then
                            ' Indices above 4 are function texts such as "sin(", which are
                            ' reported as "Func" rather than as the text itself.
                            If Pointer > 4 Then
                                strCalc = "Func"
                            Else
                                strCalc = Mid(strData, Pos, Largo)
                            End If
                            Return strCalc

                        End If
                    End If
                Loop Until Pos = 0
                Pos = 0
            Next
            strCalc = "0"
        End If
        FindMoreSignificantOperator = strCalc
    End Function

    ''' <summary>
    ''' A function is accepted only when its text starts the expression, with nothing but blanks
    ''' before it, so "cotan(z)" is not matched as "tan(" because "co" precedes it. InStr with Text
    ''' comparison matches regardless of case. The argument is taken as the text between the
    ''' function text and the last character.
    ''' </summary>
    Private Function ExtractFunction(ByVal CurrItmEc As FunctionItem) As Boolean
        Dim Largo As Integer
        Dim Cadena As String
        Dim isInsideParenthesis As Boolean
        Dim Pos As Integer
        Dim StrTmp As String = CurrItmEc.Expresion
        Dim pItems As FunctionItem

        CurrItmEc.TypeOfVariable = TypeOfVar.pFunction
        For Each func As String In HTblFunct.Keys
            Largo = Len(func)
            isInsideParenthesis = False
            If HTblFunct(func).OperatorType <> BuitlInFunctionContainer.EOperatorType.Binary Then
                Do
                    Pos = InStr(Pos + 1, StrTmp, func, CompareMethod.Text)
                    If Pos > 0 Then
                        Dim strLeft As String = Left(StrTmp, Pos - 1)

                        isInsideParenthesis = VerifieParentesis(strLeft, False)
                        If Trim(strLeft) <> "" Then
                            'not an funtion because it is many functions
                            'parenthesis not work as an mult. sign but only the * sign
                            Pos = 0
                        End If
                    End If
                    If Pos > 0 And Not isInsideParenthesis Then
                        ' Example "sin(z+1)": Pos is 1 and Largo is 4, so Mid starts at 5 and
                        ' takes 8 - 1 - 4 = 3 characters, giving "z+1".
                        Cadena = Mid(StrTmp, Pos + Largo, Len(StrTmp) - Pos - Largo)
                        ' For "der(" and "int(" the argument is registered with FunctionManager as
                        ' its own function. A clone of the stored container is bound to that new
                        ' function, and the item text collapses to the function text, so ParseItem
                        ' stops at this item.
                        If HTblFunct(func).OperatorType = BuitlInFunctionContainer.EOperatorType.BinaryDependent Then
                            FunctionManager.Add(Cadena)
                            Dim DFPointer As DependentFunctionContainer
                            DFPointer = CType(HTblFunct(func).DelegateDependentPointer.Clone, DependentFunctionContainer)
                            DFPointer.Function = FunctionManager.CurrentFunction
                            CurrItmEc.DependentFunction = DFPointer
                            CurrItmEc.Expresion = func
                        Else
                            ' For other functions the argument becomes the single child, queued
                            ' for DoParse, and the item takes the function's delegate.
                            pItems = New FunctionItem(CurrentHeader)
                            pItems.Expresion = Cadena
                            pItems.TypeOfVariable = NoSNoVal(pItems)
                            CurrItmEc.Add(pItems)
                            CurrItmEc.funcDelegate = HTblFunct(func).DelegatePointer
                            ParseCollection.Add(pItems)
                        End If

                        Exit Function
                    End If
                Loop Until Pos = 0
            End If
        Next
    End Function

    ''' <summary>
    ''' Parses one item; the children it queues in ParseCollection are visited by DoParse.
    ''' </summary>
    Private Sub ParseItem(ByVal Itm As FunctionItem)
        ' Items with a dependent function were completed by ExtractFunction and are not classified
        ' again.
        If Itm.DependentFunction IsNot Nothing Then Exit Sub
        Itm.TypeOfVariable = NoSNoVal(Itm)
        Dim StrTmp As String = Itm.Expresion
        Select Case Itm.TypeOfVariable
            Case TypeOfVar.pVariableCplx
                Itm.SubFunctionPtr = VarMain
            ' A real or imaginary part name becomes a child holding the main variable, wrapped by
            ' the "real(" or "imag(" delegate.
            Case TypeOfVar.pVariableRe, TypeOfVar.pVariableIm
                Dim pItems As New FunctionItem(CurrentHeader)
                pItems.SubFunctionPtr = VarMain
                Itm.Add(pItems)
                If Itm.TypeOfVariable = TypeOfVar.pVariableRe Then
                    Itm.funcDelegate = HTblFunct("real(").DelegatePointer
                Else
                    Itm.funcDelegate = HTblFunct("imag(").DelegatePointer
                End If
            Case TypeOfVar.pComplexConst
                Itm.SubFunctionPtr = CType(ArrConst(StrTmp), Parameter)
            Case TypeOfVar.pParameter
                ' The index is non-negative here because NoSNoVal has just matched the name in
                ' ArrParam.
                Itm.SubFunctionPtr = ArrParam(FindParamPosition(StrTmp))
            Case TypeOfVar.pSubFunction
                Itm.SubFunctionPtr = intKnowFuncs(StrTmp)
            Case TypeOfVar.pConstante
                ' CDbl reads the text using the current culture, which is why DoParse runs
                ' ReplaceComas first.
                Itm.Value(Nothing) = New ComplexUndefinied(CDbl(StrTmp), 0)
            Case TypeOfVar.pBetweenParentesis
                Itm.Expresion = ExtractParentesis(StrTmp)
                ' The recursion reclassifies the stripped text in the same item instead of
                ' creating a child.
                ParseItem(Itm)
            Case Else
                ' A leading sign makes the whole text one signed term, as in "-sin(z)".
                If Left(StrTmp, 1) = "+" OrElse Left(StrTmp, 1) = "-" Then
                    GetTerms(Itm)
                    Exit Sub
                End If
                Select Case FindMoreSignificantOperator(StrTmp)
                    Case "+", "-"
                        GetTerms(Itm)
                    Case "*", "/"
                        GetFactors(Itm)
                    Case "^"
                        GetPowers(Itm)
                    Case "Func"
                        ExtractFunction(Itm)
                    Case Else
                        ' EParser makes DoParse stop right after this item and return fError.
                        OpResult = TypeOfParseError.EParser
                        MessageManager.Send(Me, New MessageEventArgs("Unknown variable " & StrTmp, MessageEventArgs.EMessageType.[Error]))
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Classifies the item's text; the first match wins.
    ''' </summary>
    Private Function NoSNoVal(ByVal Itm As FunctionItem) As TypeOfVar
        ' The checks run in a fixed order: main variable names, constants, parameters, known
        ' functions, numbers, then text in parentheses. So "e" is a constant and never reaches
        ' IsNumeric, and a parameter named "z" is never reached. "(a)*(b)" falls through to
        ' pEcuacion because ExtractParentesis leaves it unchanged.
        Dim StrTmp As String = Itm.Expresion
        If StrTmp = VarMain.Name Then Return TypeOfVar.pVariableCplx
        If StrTmp = VarMain.RealVariableName Then Return TypeOfVar.pVariableRe
        If StrTmp = VarMain.ImaginaryVariableName Then Return TypeOfVar.pVariableIm
        If ArrConst.ContainsKey(StrTmp) Then Return TypeOfVar.pComplexConst
        If FindParamPosition(StrTmp) >= 0 Then Return TypeOfVar.pParameter
        If intKnowFuncs.ContainsKey(StrTmp) Then Return TypeOfVar.pSubFunction
        If IsNumeric(StrTmp) Then Return TypeOfVar.pConstante
        If Left(StrTmp, 1) = "(" AndAlso ExtractParentesis(StrTmp) <> StrTmp Then Return TypeOfVar.pBetweenParentesis
        Return TypeOfVar.pEcuacion
    End Function

#End Region

    ''' <summary>
    ''' parse the given Expresion of an header
    ''' </summary>
    ''' <param name="Header">what to parse</param>
    Public Sub Parse(ByVal Header As FunctionHeader)
        ' A call made while parsing returns at once. Assigning strToParse sets OpResult, which is
        ' checked next, and both parsing flags are cleared at the end whatever the outcome.
        If intIsParsing Then Exit Sub
        intIsParsing = True
        Header.IsParsing = True
        Me.strToParse = Header.Expresion
        CurrentHeader = Header
        If OpResult = TypeOfParseError.Initialized Then
            If DoParse(Header) <> TypeOfFunction.fError Then
                intIsParsing = False
            Else
                MessageManager.Send(Me, New MessageEventArgs("Error when try to Parse Expresion " & Header.Expresion, MessageEventArgs.EMessageType.[Error]))
            End If

        Else
            MessageManager.Send(Me, New MessageEventArgs("Parser not Initialized", MessageEventArgs.EMessageType.[Error]))
        End If

        Header.IsParsing = False
        intIsParsing = False

    End Sub

#Region " Custum functions less important"


    ''' <summary>
    ''' Strips every leading "+" and "-" and returns True when the count of "-" is odd: "-1" gives
    ''' "1" and True, while "--z" gives "z" and False. When only one sign character is left, it
    ''' stays in the text and False is returned.
    ''' </summary>
    Private Function ResolvePlusMinus(ByVal CurrItmEc As FunctionItem) As Boolean
        Dim StrTmp As String
        ResolvePlusMinus = False
        StrTmp = Left(CurrItmEc.Expresion, 1)
        While StrTmp = "+" OrElse StrTmp = "-"
            If StrTmp = "-" Then ResolvePlusMinus = Not ResolvePlusMinus
            If CurrItmEc.Expresion.Length > 1 Then
                CurrItmEc.Expresion = Right(CurrItmEc.Expresion, Len(CurrItmEc.Expresion) - 1)
                StrTmp = Left(CurrItmEc.Expresion, 1)
            Else
                Return False
            End If
        End While
    End Function

    ''' <summary>
    ''' Parentheses are checked after separators and spaces are normalised.
    ''' </summary>
    Private Function DoParse(ByVal Header As FunctionItem) As TypeOfFunction
        ' Walks the work list: ParseItem on the header, then on each later ParseCollection entry
        ' as children are appended, until every entry is done.
        If intstr2Parse = "" Then
            OpResult = TypeOfParseError.ENoString
            Return TypeOfFunction.fError
        End If

        Dim StrTmp As String = intstr2Parse
        StrTmp = ReplaceComas(StrTmp)
        StrTmp = ExtractSpaces(StrTmp)
        ' Spaces and separators are normalised before the parenthesis check; this is the only call
        ' that passes True, so a failure here sets OpResult and sends a message.
        If VerifieParentesis(StrTmp, True) Then Return TypeOfFunction.fError

        Header.Expresion = StrTmp
        ParseCollection.Clear()
        ParseCollection.Add(Header)
        Dim cont As Integer = 0
        Do Until blnStop
            ParseItem(Header)
            If OpResult = TypeOfParseError.EParser Then Return TypeOfFunction.fError
            cont += 1
            If cont >= ParseCollection.Count Then Exit Do
            ' A parse that would visit more than 1000 items is abandoned with EParser.
            If cont > 1000 Then
                OpResult = TypeOfParseError.EParser
                Return TypeOfFunction.fError
            End If
            Header = CType(ParseCollection(cont), FunctionItem)
        Loop
        ' ParseOk is set only when every queued item was parsed without EParser.
        OpResult = TypeOfParseError.ParseOk


    End Function

#End Region

    ''' <summary>
    ''' Linear search in list order using "="; it returns -1 when the name is absent, which callers
    ''' test with "&gt;= 0".
    ''' </summary>
    Private Function FindParamPosition(ByVal ParamName As String) As Integer
        Dim i As Integer
        For i = 0 To ArrParam.Count - 1
            If ParamName = ArrParam(i).Name Then
                Return i
            End If
        Next
        Return -1
    End Function

End Class
