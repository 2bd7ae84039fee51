' Builds the evaluation tree behind a parsed function expression. Each FunctionItem either refers
' to one source or combines its child items with operator delegates. The source can be a Parameter
' held in intResult, a referenced FunctionBase, or a dependent-function container, and Value(Z)
' checks them in that order before recursing into the children. FunctionItemBase keeps the
' expression text, a generated part name and the FunctionIndex that picks which delegate combines
' a child. Subscriptions to referenced parameters and functions go through the item's
' FunctionHeader, so SubFunctionPtr needs a header set. FunctionItemConverter lets a property grid
' expand an item.
Imports System.ComponentModel
Imports garviTor
Imports CYSANEX.Math

<TypeConverter(GetType(FunctionItemConverter))> _
<CLSCompliant(True)> _
Public Class FunctionItem
    Inherits FunctionItemBase

    ''' <summary>
    ''' Starts as OpPlus and Clear restores it; Value uses it to choose how the children are folded.
    ''' </summary>
    Protected intOperation As TypeOperation = TypeOperation.OpPlus
    Protected ArrayItems As List(Of FunctionItem)
    Protected intIsParsing As Boolean
    Protected intHeader As FunctionHeader
    Protected intFunctionPtr As FunctionBase
    Protected intDepFunc As DependentFunctionContainer

    ''' <summary>
    ''' Shared by every item and created on the first Initialize as the hidden system namespace
    ''' "FunctionsItems".
    ''' </summary>
    Protected Shared NSContainer As NSMemberContainer

    ''' <summary>
    ''' Holds the binary delegates, one slot per delegate added through Add; a child's FunctionIndex
    ''' picks the slot, so index 0 is the first delegate added.
    ''' </summary>
    Protected funcDelegateU() As OperDelegateU
    ''' <summary>
    ''' Holds the unary delegates, which Value consults only when funcDelegateU is Nothing.
    ''' </summary>
    Protected funcDelegateUU() As OperDelegateUU

    Protected Sub New()
        Initialize()
    End Sub

    Public Sub New(ByVal Header As FunctionHeader)
        intHeader = Header
        Initialize()
    End Sub

    Protected Overloads Overrides Sub Initialize()
        ArrayItems = New List(Of FunctionItem)
        If NSContainer Is Nothing Then
            Dim NSM As New NameSpaceManager
            NSContainer = NSM.Add("FunctionsItems")
            NSContainer.IsSystemNameSpace = True
            NSContainer.Visible = False
        End If
        MyBase.Initialize()
    End Sub

    ''' <summary>
    ''' For a dependent function, intExpresion holds the text before the argument, so "der(" with a
    ''' function printing "f" yields "der(f)". A referenced function is shown by its name alone.
    ''' </summary>
    Public Overrides Property Expresion() As String
        Get
            If Not intDepFunc Is Nothing Then
                Return (intExpresion & intDepFunc.Function.ToString & ")")
            ElseIf Not intFunctionPtr Is Nothing Then
                Return intFunctionPtr.Name
            Else
                Return intExpresion
            End If
        End Get
        Set(ByVal value As String)
            If value <> "" Then
                If intExpresion <> value Then
                    intExpresion = value
                    ' Only a header notifies, and not while IsParsing is set, so text written
                    ' during parsing raises no change event.
                    If IsHeader AndAlso Not intIsParsing Then CType(Me, FunctionHeader).NotifyExpresionChanges()
                End If
            Else
                Debugger.Break()
                Throw New Exception
            End If
        End Set
    End Property

    Public Property IsParsing() As Boolean
        Get
            Return intIsParsing
        End Get
        Set(ByVal value As Boolean)
            intIsParsing = value
        End Set
    End Property


    Public Property SubFunctionPtr() As Parameter
        Get
            If Not intResult Is Nothing Then
                Return intResult
            Else
                Return intFunctionPtr
            End If
        End Get
        Set(ByVal value As Parameter)

            ' A FunctionBase replaces intFunctionPtr and discards any intResult, because the
            ' getter and Value prefer intResult. The header's subscription moves from the old
            ' sources to the new one.
            If TypeOf value Is FunctionBase Then
                If intFunctionPtr IsNot value Then
                    If intResult IsNot Nothing Then intHeader.RemoveHandler(intResult)
                    intResult = Nothing
                    If intFunctionPtr IsNot Nothing Then
                        intHeader.RemoveHandler(intFunctionPtr)
                    End If
                    intFunctionPtr = value
                    intHeader.AddHandler(intFunctionPtr)
                End If
            Else
                ' Any other Parameter replaces only intResult and leaves intFunctionPtr as it was;
                ' a Variable is stored without subscribing to its DataChanged.
                If intResult IsNot value Then
                    If intResult IsNot Nothing Then intHeader.RemoveHandler(intResult)
                    intResult = value
                    If Not TypeOf intResult Is Variable Then intHeader.AddHandler(intResult)
                End If
            End If
        End Set
    End Property

    Public Overrides Property Value(ByVal Z As ComplexUndefinied) As ComplexUndefinied
        Get
            Dim i As Integer
            ' The order of precedence is fixed: a stored Parameter first, then a referenced
            ' function evaluated at Z, then the dependent container, then the children.
            If Not intResult Is Nothing Then
                Return intResult.Value
            ElseIf Not intFunctionPtr Is Nothing Then
                Return intFunctionPtr.Calc(Z)
            ElseIf Not intDepFunc Is Nothing Then
                Return intDepFunc.Value
            ElseIf ArrayItems.Count > 0 Then
                If Not funcDelegateU Is Nothing Then
                    ' OpPlus always combines with delegate 0; a non-zero FunctionIndex instead
                    ' passes that child through BVMathFunctions.Not first. With children a (index
                    ' 0) and b (index 1), acc = a and then acc = funcDelegateU(0)(Not(b), a).
                    If intOperation = TypeOperation.OpPlus Then
                        If ArrayItems(0).FunctionIndex = 0 Then
                            intValue = ArrayItems(0).Value(Z)
                        Else
                            intValue = BVMathFunctions.Not(ArrayItems(0).Value(Z))
                        End If
                        For i = 1 To ArrayItems.Count - 1
                            If ArrayItems(i).FunctionIndex = 0 Then
                                intValue = funcDelegateU(0)(ArrayItems(i).Value(Z), intValue)
                            Else
                                intValue = funcDelegateU(0)(BVMathFunctions.Not(ArrayItems(i).Value(Z)), intValue)
                            End If
                        Next
                    ElseIf intOperation = TypeOperation.OpMult Then
                        ' OpMult folds left, with each child choosing its delegate. For a, b, c
                        ' the result is d[c](d[b](a, b), c), where d[x] is funcDelegateU at x's
                        ' FunctionIndex.
                        intValue = ArrayItems(0).Value(Z)
                        For i = 1 To ArrayItems.Count - 1
                            intValue = funcDelegateU(ArrayItems(i).FunctionIndex)(intValue, ArrayItems(i).Value(Z))
                        Next
                    Else
                        ' Any other operation folds right, starting from the last child. For a, b,
                        ' c it computes d[b](a, d[c](b, c)), so the chain groups to the right.
                        intValue = ArrayItems(ArrayItems.Count - 1).Value(Z)
                        For i = ArrayItems.Count - 2 To 0 Step -1
                            intValue = funcDelegateU(ArrayItems(i + 1).FunctionIndex)(ArrayItems(i).Value(Z), intValue)
                        Next
                    End If
                    Return intValue
                ElseIf Not funcDelegateUU Is Nothing Then
                    ' In the unary case only the first child is used, through the delegate that
                    ' its FunctionIndex selects.
                    intValue = funcDelegateUU(ArrayItems(0).FunctionIndex)(ArrayItems(0).Value(Z))
                    Return intValue
                Else
                    Debugger.Break()
                End If
            End If
            ' With no source and no children, the value last stored through the setter is
            ' returned.
            Return intValue
        End Get
        Set(ByVal value As ComplexUndefinied)
            If Not intResult Is Nothing Then
                intResult.Value = value
            Else
                intValue = value
            End If
        End Set
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Return ArrayItems.Count
        End Get
    End Property

    ''' <summary>
    ''' The getter returns slot 0 of whichever array exists. The setter creates that array if needed
    ''' and overwrites slot 0, unlike Add, which appends. Any other delegate type throws.
    ''' </summary>
    <Browsable(False)> _
    Public Property funcDelegate() As [Delegate]
        Get
            If Not funcDelegateU Is Nothing Then
                Return funcDelegateU(0)
            ElseIf Not funcDelegateUU Is Nothing Then
                Return funcDelegateUU(0)
            End If
            Return Nothing
        End Get
        Set(ByVal value As [Delegate])
            If TypeOf value Is OperDelegateU Then
                If funcDelegateU Is Nothing Then ResizeArrayU()
                funcDelegateU(0) = CType(value, OperDelegateU)
            ElseIf TypeOf value Is OperDelegateUU Then
                If funcDelegateUU Is Nothing Then ResizeArrayUU()
                funcDelegateUU(0) = CType(value, OperDelegateUU)
            Else
                Throw New Exception("An functionDelegate must by passed")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads slot index from the binary array if it exists, otherwise from the unary one.
    ''' </summary>
    Public ReadOnly Property funcDelegate(ByVal index As Integer) As [Delegate]
        Get
            If Not funcDelegateU Is Nothing Then
                Return funcDelegateU(index)
            ElseIf Not funcDelegateUU Is Nothing Then
                Return funcDelegateUU(index)
            Else
                Debugger.Break()
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property functionDelegateCount() As Integer
        Get
            If Not funcDelegateU Is Nothing Then
                ' Gives the length of the array in use as upper bound plus one, so a single
                ' delegate gives 1; the result is 0 when neither array exists.
                Return funcDelegateU.GetUpperBound(0) + 1
            ElseIf Not funcDelegateUU Is Nothing Then
                Return funcDelegateUU.GetUpperBound(0) + 1
            End If
            Return 0
        End Get
    End Property

    Public Property Operation() As TypeOperation
        Get
            Return intOperation
        End Get
        Set(ByVal value As TypeOperation)
            intOperation = value

        End Set
    End Property

    <Browsable(False)> Public Property Header() As FunctionHeader
        Get
            Return intHeader
        End Get
        Set(ByVal Value As FunctionHeader)
            ' A header is required because SubFunctionPtr subscribes through it without a null
            ' check.
            If Value Is Nothing Then
                Debugger.Break()
                Throw New NullReferenceException
            Else
                intHeader = Value
            End If
        End Set
    End Property

    Friend Overridable ReadOnly Property IsHeader() As Boolean
        Get
            ' A plain FunctionItem is never a header; the Expresion setter casts Me to
            ' FunctionHeader only when this returns True.
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Returns the item to its freshly initialized shape. Children are cleared recursively before
    ''' the list is emptied, delegates and sources are dropped, and subscriptions are released
    ''' through the header when one is set.
    ''' </summary>
    Public Overridable Sub Clear()
        Dim i As Integer
        For i = 0 To ArrayItems.Count - 1
            ArrayItems(i).Clear()
        Next
        ArrayItems.Clear()
        intFuncIndex = 0
        intOperation = TypeOperation.OpPlus
        ' A dependent function's text is written back whole, so a reparse reads "der(f)" again.
        If intDepFunc IsNot Nothing Then intExpresion = Expresion
        ' Cleared only after the write-back above, because the Expresion getter includes the
        ' dependent function only while intDepFunc is set.
        intDepFunc = Nothing
        funcDelegateU = Nothing
        funcDelegateUU = Nothing
        If intHeader IsNot Nothing Then
            If intFunctionPtr IsNot Nothing Then intHeader.RemoveHandler(intFunctionPtr)
            If intResult IsNot Nothing Then intHeader.RemoveHandler(intResult)
        End If
        intFunctionPtr = Nothing
        intResult = Nothing
    End Sub

    Public Function GetItem(ByVal Index As Integer) As FunctionItem
        ' Valid indexes run from 0 to Count - 1; anything else throws IndexOutOfRangeException.
        If Index >= 0 And Index < ArrayItems.Count Then
            Return ArrayItems(Index)
        Else
            Debugger.Break()
            Throw New IndexOutOfRangeException
        End If
    End Function

    Friend Property DependentFunction() As DependentFunctionContainer
        Get
            Return intDepFunc
        End Get
        Set(ByVal Value As DependentFunctionContainer)
            intDepFunc = Value
        End Set
    End Property


    Friend Overloads Sub Add(ByVal Value As [Delegate])
        ' Appends rather than replaces: the array grows by one and the new delegate takes the last
        ' slot, so the Nth delegate added answers FunctionIndex N - 1.
        If TypeOf Value Is OperDelegateU Then
            ResizeArrayU()
            funcDelegateU(funcDelegateU.GetUpperBound(0)) = CType(Value, OperDelegateU)
        ElseIf TypeOf Value Is OperDelegateUU Then
            ResizeArrayUU()
            funcDelegateUU(funcDelegateUU.GetUpperBound(0)) = CType(Value, OperDelegateUU)
        Else
            Throw New Exception("An functionDelegate must by passed")
        End If
    End Sub

    Friend Overloads Sub Add(ByVal EcItm As FunctionItem)
        ArrayItems.Add(EcItm)
    End Sub

    ''' <summary>
    ''' ReDim Preserve on Nothing creates a one-slot array; otherwise the upper bound grows by one,
    ''' so length 2 (bound 1) becomes length 3.
    ''' </summary>
    Protected Sub ResizeArrayU()
        If funcDelegateU Is Nothing Then
            ReDim Preserve funcDelegateU(0)
        Else
            ReDim Preserve funcDelegateU(funcDelegateU.GetUpperBound(0) + 1)
        End If
    End Sub

    Protected Sub ResizeArrayUU()
        If funcDelegateUU Is Nothing Then
            ReDim Preserve funcDelegateUU(0)
        Else
            ReDim Preserve funcDelegateUU(funcDelegateUU.GetUpperBound(0) + 1)
        End If
    End Sub

    ''' <summary>
    ''' Resets the dependent container before a round of calculations; items without one do nothing
    ''' here.
    ''' </summary>
    Public Overridable Sub BeginCalcs()
        If Not intDepFunc Is Nothing Then
            intDepFunc.Reset()
        End If
    End Sub
End Class

''' <summary>
''' Holds the state common to expression items: the text, a sign flag, the delegate selector, and a
''' name that is either generated or known.
''' </summary>
<CLSCompliant(True)> _
Public MustInherit Class FunctionItemBase

    ''' <summary>
    ''' One counter is shared by all items and created lazily; each Initialize advances it to build
    ''' the "FnPart" name.
    ''' </summary>
    Protected Shared intCounter As Counter

    Protected intResult As Parameter
    Protected intValue As ComplexUndefinied
    ''' <summary>
    ''' A new item starts as the expression "x" with variable type pVariableRe.
    ''' </summary>
    Protected intExpresion As String = "x"
    Protected TypeOfString As TypeOfVar = TypeOfVar.pVariableRe
    Protected intMinus As Boolean
    Protected intFuncIndex As Integer
    Protected intName As String
    Protected intIsKnownFunc As Boolean

    Public Sub New()
        Initialize()
    End Sub

    Protected Overridable Sub Initialize()
        If intCounter Is Nothing Then
            intCounter = New Counter
        End If
        Call intCounter.Increment()
        intName = "FnPart" & intCounter.Count
        intIsKnownFunc = False
        intFuncIndex = 0
    End Sub


    Public Property TypeOfVariable() As TypeOfVar
        Get
            Return TypeOfString
        End Get
        Set(ByVal Value As TypeOfVar)
            TypeOfString = Value
        End Set
    End Property

    Public Overridable Property Expresion() As String
        Get
            Return intExpresion
        End Get
        Set(ByVal value As String)
            If value <> "" Then
                intExpresion = value
            Else
                Debugger.Break()
                Throw New Exception
            End If
        End Set
    End Property

    Public Property IsNegative() As Boolean
        Get
            Return intMinus
        End Get

        Set(ByVal Value As Boolean)
            intMinus = Value
        End Set
    End Property

    Public Property FunctionIndex() As Integer
        Get
            Return intFuncIndex
        End Get
        Set(ByVal Value As Integer)
            intFuncIndex = Value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return intName
        End Get
        Set(ByVal Value As String)
            ' Empty names are ignored; any other name marks the item as a known function.
            If Value <> "" Then
                intName = Value
                intIsKnownFunc = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Clears the known flag and builds a fresh name from "Func" and the next Rnd value.
    ''' </summary>
    Public Sub ResetName()
        intIsKnownFunc = False
        intName = "Func" & Rnd()
    End Sub

    Public MustOverride Property Value(ByVal Z As ComplexUndefinied) As ComplexUndefinied

End Class

''' <summary>
''' Makes a FunctionItem expandable in a property grid by always reporting FunctionItem's own
''' properties, whatever value or attributes are passed.
''' </summary>
Public Class FunctionItemConverter
    Inherits ExpandableObjectConverter

    Public Overrides Function GetPropertiesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overrides Function GetProperties(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal value As Object, ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection
        Return TypeDescriptor.GetProperties(GetType(FunctionItem))
    End Function
End Class
