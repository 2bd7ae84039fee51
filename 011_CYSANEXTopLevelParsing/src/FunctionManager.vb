' Static registry for functions and parameters, with one shared Parser behind them. A textual
' equation goes through Add(String), which splits off an optional name at "=". Add(String, String)
' then builds a Function with its FunctionHeader, parses it, names it, and records it in both the
' function list and the parser. Parameters are added and removed through the same parser, which
' raises ParamsChanged. All state lives in shared fields that the shared constructor sets up once.
Imports garviTor
Imports CYSANEX.Math

<CLSCompliant(True)> _
Public Class FunctionManager

    ''' <summary>
    ''' The parser used by the next equation Add. It is swapped for a new Parser when the current
    ''' one is mid-parse, so a nested Add does not disturb it, and it is set back to the shared
    ''' parser after each Add.
    ''' </summary>
    Shared intLastParser As Parser

#Region "Attributes"
    Private Shared intSelectedNameSpace As NSMemberContainer
    Private Shared intCurrFn As FunctionBase
    Private Shared intFuncs As List(Of FunctionBase)
    Private Shared intParser As Parser
    Private Shared NSManager As NameSpaceManager

#End Region

#Region "Events"

    Public Delegate Sub ParamsChangedEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Delegate Sub DataChangedEventHandler(ByVal Sender As Object, ByVal e As EventArgs)
    Public Delegate Sub FunctionsChangeEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Shared Event ParamsChanged As ParamsChangedEventHandler
    Public Shared Event DataChanged As DataChangedEventHandler
    Public Shared Event FunctionsChange As FunctionsChangeEventHandler

#End Region

#Region "Constructors"
    Shared Sub New()
        If NSManager Is Nothing Then
            intFuncs = New List(Of FunctionBase)
            NSManager = New NameSpaceManager
            intParser = New Parser
            intLastParser = intParser
        End If
    End Sub
#End Region

#Region "Properties"

    ''' <summary>
    ''' Empty or Nothing values are ignored. The first assignment creates the namespace through
    ''' NameSpaceManager.Add, and later ones only look up an existing namespace by name.
    ''' </summary>
    Public Shared Property SelectedNameSpace() As String
        Get
            If intSelectedNameSpace Is Nothing Then
                Return ""
            Else
                Return intSelectedNameSpace.Name()
            End If
        End Get
        Set(ByVal Value As String)
            If Value = "" Or Value Is Nothing Then Exit Property
            If intSelectedNameSpace Is Nothing Then
                intSelectedNameSpace = NameSpaceManager.Add(Value)
            Else
                intSelectedNameSpace = NameSpaceManager.GetNameSpace(Value)
            End If
        End Set
    End Property

    Friend Shared ReadOnly Property Parser() As Parser
        Get
            Return intParser
        End Get
    End Property


    ''' <summary>
    ''' Returns Nothing, not an empty array, when no function is registered; otherwise it returns a
    ''' copied array.
    ''' </summary>
    Public Shared ReadOnly Property Functions() As FunctionBase()
        Get
            If intFuncs.Count = 0 Then
                Return Nothing
            Else
                Return intFuncs.ToArray
            End If
        End Get
    End Property

    Public Shared Property CurrentFunction() As FunctionBase
        Get
            Return intCurrFn
        End Get
        Set(ByVal Value As FunctionBase)
            intCurrFn = Value
        End Set
    End Property

#End Region

#Region "Methods"

    Public Shared Sub Parse(ByVal Header As FunctionHeader)
        intParser.Parse(Header)
    End Sub

    Public Shared ReadOnly Property ParseResult() As TypeOfParseError
        Get
            Return intParser.ParseResult
        End Get
    End Property

    Public Shared Function Add(ByVal Ecuation As String) As [Function]
        ' "f=x+1" splits into {"f", "x+1"} and becomes Add("x+1", "f"), while "x+1" has no "=" and
        ' becomes Add("x+1", ""). "a=b=c" gives three parts and "=x" gives one part that contains
        ' an "="; both end in a critical message and Nothing.
        Dim Ecua() As String = {"="}
        Ecua = Ecuation.Split(Ecua, StringSplitOptions.RemoveEmptyEntries)
        If Ecua Is Nothing OrElse (Ecua.GetUpperBound(0) = 0 AndAlso Not Ecuation.Contains("=")) Then
            Return Add(Ecuation, "")
        ElseIf Ecua.GetUpperBound(0) = 1 Then
            Return Add(Ecua(1), Ecua(0))
        Else
            MessageManager.Send(GetType(FunctionManager).ToString, New MessageEventArgs("To much '=' in the expresion", MessageEventArgs.EMessageType.Critical))
        End If
        Return Nothing
    End Function

    Public Shared Function Add(ByVal Ecuation As String, ByVal FunctionName As String) As [Function]

        intCurrFn = New [Function]

        If intLastParser.IsParsing Then intLastParser = New Parser

        ' The header is attached to the function and given its text before parsing. The header is
        ' not yet parsing at that point, so setting Expresion also raises its expression-changed
        ' notification.
        Dim FuncHead As New FunctionHeader(CType(intCurrFn, [Function]))

        CType(intCurrFn, [Function]).Add(FuncHead)

        CType(FuncHead, FunctionItem).Expresion = Ecuation
        intLastParser.Parse(FuncHead)
        ' A der( or int( inside the expression adds its own function, which became current.
        intCurrFn = FuncHead.Parent
        intLastParser = FunctionManager.Parser

        If Not FunctionName = "" Then
            Dim i As Integer
            ' The loop sets i to -1 on a name clash. Without a clash it ends at intFuncs.Count,
            ' which is 2 for two functions, so i >= 0 means the name is free.
            For i = 0 To intFuncs.Count - 1
                If CType(intFuncs(i), FunctionBase).Name() = FunctionName Then
                    i = -1
                    Exit For
                End If
            Next
            If i >= 0 Then
                intCurrFn.Name() = FunctionName
            Else
                ' On a clash the function keeps its generated name but is still registered below.
                MessageManager.Send(GetType(FunctionManager).ToString, New MessageEventArgs("Function with this name Already exist", _
                                                                         MessageEventArgs.EMessageType.Warning))
            End If
        End If
        intFuncs.Add(intCurrFn)
        intParser.Add(intCurrFn)
        RaiseEvent FunctionsChange(intCurrFn, New System.EventArgs)
        Return intCurrFn
    End Function

    Public Shared Sub Add(ByVal KnownFunc As FunctionBase)
        ' Adding a function the parser already holds changes nothing, including IsKnown. Only the
        ' parser is updated; the list behind Functions is not.
        If intParser.Contains(KnownFunc) Then Exit Sub
        KnownFunc.IsKnown = True
        intParser.Add(KnownFunc)
    End Sub

    Public Shared Sub Remove(ByVal KnownFunc As FunctionBase)
        ' Unregisters the function from both the parser and the function list.
        intParser.Remove(CType(KnownFunc, [Function]))
        intFuncs.Remove(KnownFunc)
    End Sub

    Public Shared Function Contains(ByVal f As FunctionBase) As Boolean
        ' Checks only the function list; the other two overloads ask the parser.
        Return intFuncs.Contains(f)
    End Function

    Public Shared Function Contains(ByVal p As Math.Parameter) As Boolean
        Return intParser.Contains(p)
    End Function

    Public Shared Function Contains(ByVal FuncName As String) As Boolean
        Return Parser.Contains(FuncName)
    End Function

    Public Shared Function GetFunction(ByVal FunctionName As String) As [Function]
        Return intParser.GetFunction(FunctionName)
    End Function

    'parametros

    Public Shared Function Add(ByVal newParam As Parameter) As AddParamResult
        ' ParamsChanged fires only when the parser reports the parameter as newly added; otherwise
        ' a message is sent instead.
        If intParser.Add(newParam) = AddParamResult.Added Then
            RaiseEvent ParamsChanged(newParam, New System.EventArgs)
            Return AddParamResult.Added
        Else
            MessageManager.Send(GetType(FunctionManager).ToString, New MessageEventArgs("This Parameter Was Added Before"))
        End If
    End Function

    Public Shared Function Remove(ByVal ItemName As String) As Boolean
        Dim p As Math.Parameter

        ' Stops in the debugger whenever one is attached. ParamsChanged is raised only when the
        ' parser removed something, with the type name string as sender.
        If Debugger.IsAttached Then Debugger.Break()
        p = intParser.GetParam(ItemName)

        If intParser.Remove(ItemName) Then
            Remove = True
            RaiseEvent ParamsChanged(GetType(FunctionManager).ToString(), New System.EventArgs)
        End If
    End Function

    Public Shared Function GetParam(ByVal ItemName As String) As Math.Parameter
        Return intParser.GetParam(ItemName)
    End Function
#End Region

    Public Sub New()

    End Sub

End Class
