' Abstract base for named functions that are evaluated at a complex point or at a real s. It keeps
' their registration with FunctionManager in step with their name, and it reports why their data
' changed. A non-empty Name marks the function known and registers it, while clearing the name
' unregisters it and assigns a generated one. Parameters hooked through AddHandler have their
' DataChanged relayed as this function's DataChanged, and intChanged records whether a parameter
' value or the expression caused it.
Imports System.Drawing
Imports CYSANEX.Math

<Serializable()> <CLSCompliant(True)> _
Public MustInherit Class FunctionBase
    Inherits Parameter
    Implements Math.IFunction, ICalcSC, garviTor.IIconnable

    MustOverride ReadOnly Property IsConstant() As Boolean


    ''' <summary>
    ''' Holds the cause of the latest DataChanged and is set just before each raise, so handlers can
    ''' tell an expression edit from a parameter value change.
    ''' </summary>
    Protected Enum Wchanged
        None
        Expresion
        ParameterValue
    End Enum

#Region "Attributes"

    Protected intIsKnown As Boolean
    Protected intChanged As Wchanged

    ''' <summary>
    ''' Lists the parameters whose DataChanged is currently wired to OnParamChange; checking it
    ''' keeps each one from being subscribed twice or unsubscribed when it was never hooked.
    ''' </summary>
    Protected intArrDel As List(Of garviTor.IDataChangeEvent) = New List(Of garviTor.IDataChangeEvent)
    Protected ico As New System.Drawing.Icon(Me.GetType, "Function.ico")

#End Region

    Public MustOverride Function Calc(ByVal z As ComplexUndefinied) As ComplexUndefinied Implements Math.IFunction.Calc
    Public MustOverride Function Calc(ByVal s As Double) As ComplexUndefinied Implements ICalcSC.Calc

#Region "Constructors"

    Public Sub New()
        ' Default functions go into the "Functions" namespace with a counter-based "Func" name,
        ' and that namespace container is flagged as a system namespace.
        MyBase.New("Functions", "Func" & intCounter.Increment())
        intSpaceDec.MembersContainer.IsSystemNameSpace = True
    End Sub

    Public Sub New(ByVal [NameSpace] As String, ByVal Name As String)
        MyBase.New([NameSpace], Name)
    End Sub
#End Region

#Region "Methods"

    <System.ComponentModel.Description("Nombre interno del objeto")> _
    Public Overrides Property Name() As String
        Get
            Return intSpaceDec.Name
        End Get
        Set(ByVal value As String)
            ' An empty name drops the function from FunctionManager and gives it a fresh generated
            ' name from the just-incremented counter, leaving it unknown.
            If value Is Nothing OrElse value Is String.Empty Then
                FunctionManager.Remove(Me)
                intCounter.Increment()
                intSpaceDec.Name = ("Func" & intCounter.Count).ToString
                intIsKnown = False
                RaiseNameChanged(New EventArgs)
                Return
            End If
            ' The parser entry is removed first because FunctionManager.Add returns early when the
            ' parser already contains the function, so re-registering under the new name would
            ' otherwise be skipped.
            If FunctionManager.Contains(Me) Then
                FunctionManager.Parser.Remove(CType(Me, [Function]))
            End If
            intSpaceDec.Name = value
            intIsKnown = True
            FunctionManager.Add(Me)
            RaiseNameChanged(New EventArgs())
        End Set
    End Property


    <System.ComponentModel.Browsable(False)> _
    Public Property IsKnown() As Boolean
        Get
            Return intIsKnown
        End Get
        Set(ByVal value As Boolean)
            intIsKnown = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    Public Property Icon() As Icon Implements garviTor.IIconnable.Icon
        Get
            Return ico
        End Get
        Set(ByVal Value As Icon)
            ico = Value
        End Set
    End Property

    Public Overridable Sub BeginCalcs()

    End Sub
    Public Overrides Function ToString() As String Implements Math.IFunction.ToString
        Return MyBase.ToString
    End Function

    Friend Sub [RemoveHandler](ByVal obj As garviTor.IDataChangeEvent)
        If intArrDel.Contains(obj) Then
            intArrDel.Remove(obj)
            RemoveHandler obj.DataChanged, AddressOf OnParamChange
        End If
    End Sub

    Friend Sub [AddHandler](ByVal obj As garviTor.IDataChangeEvent)
        If Not intArrDel.Contains(obj) Then
            intArrDel.Add(obj)
            AddHandler obj.DataChanged, AddressOf OnParamChange
        End If
    End Sub

    Protected Overrides Sub RaiseDataChanged(ByVal e As System.EventArgs)
        intChanged = Wchanged.ParameterValue
        MyBase.RaiseDataChanged(e)
    End Sub

    Protected Overridable Sub OnParamChange(ByVal sender As Object, ByVal e As System.EventArgs)
        intChanged = Wchanged.ParameterValue
        MyBase.RaiseDataChanged(e)
    End Sub

    ''' <summary>
    ''' Marks the expression as the cause and then raises through the base, so this class's
    ''' RaiseDataChanged override does not overwrite the cause with ParameterValue.
    ''' </summary>
    Friend Sub NotifyExpresionChanges()
        intChanged = Wchanged.Expresion
        MyBase.RaiseDataChanged(New EventArgs)
    End Sub
#End Region


End Class
