' Abstract adapter around an ICalcU function object: it evaluates complex or real inputs by
' delegating to that function, exposes output data and an icon, and re-raises the function's
' DataChanged event as its own. Subclasses must implement In and may override Initialize, which
' the constructor calls after storing the function. The constructor stores the function directly,
' so only a function later assigned through the Function property has its DataChanged event
' forwarded.
Imports System.Drawing
Imports garviTor
Imports CYSANEX.Math

Public MustInherit Class BasicSystemCalc
    Implements IInput, ICalcU, ICalcSC, IOutput, IDataChangeEvent, IIconnable

    Protected intFunction As ICalcU
    Protected intdata As Object
    Protected intIcon As Icon

    Public Sub New(ByVal fn As ICalcU)
        intFunction = fn
        ' Initialize is overridable and runs from the base constructor, so an override executes
        ' before the derived class's constructor body.
        Initialize()
    End Sub

    Protected Overridable Sub Initialize()
        ' Loads the embedded resource "Calc.ico" from the assembly and namespace of the runtime
        ' type, so each subclass resolves it relative to itself.
        intIcon = New Icon(Me.GetType, "Calc.ico")
    End Sub

    Public ReadOnly Property Data() As Object Implements IOutput.Data
        Get
            Return intData
        End Get
    End Property

    Public Overridable Property [Function]() As ICalcU
        Get
            Return intFunction
        End Get
        Set(ByVal Value As ICalcU)
            ' Assigning the current instance again returns early, so no handler is removed and
            ' re-added.
            If intFunction Is Value Then Exit Property

            ' The old function is unsubscribed first so that it stops forwarding changes once it
            ' has been replaced.
            If TypeOf intFunction Is IDataChangeEvent Then RemoveHandler DirectCast(intFunction, IDataChangeEvent).DataChanged, AddressOf OnDataChanged

            intFunction = Value

            If TypeOf intFunction Is IDataChangeEvent Then AddHandler DirectCast(intFunction, IDataChangeEvent).DataChanged, AddressOf OnDataChanged
        End Set
    End Property

    Public Property Icon() As Icon Implements IIconnable.Icon
        Get
            Return intIcon
        End Get
        Set(ByVal Value As Icon)
            ' Nothing is ignored, keeping the previous icon.
            If Value IsNot Nothing Then intIcon = Value
        End Set
    End Property

    Public MustOverride Function [In](ByVal o As Object) As Boolean Implements IInput.In
    Public Overridable Function Calc(ByVal s As CYSANEX.Math.ComplexUndefinied) As CYSANEX.Math.ComplexUndefinied Implements CYSANEX.Math.ICalcU.Calc
        Return intFunction.Calc(s)
    End Function
    Public Overridable Function Calc(ByVal s As Double) As CYSANEX.Math.ComplexUndefinied Implements CYSANEX.Math.ICalcSC.Calc
        ' A real input becomes a complex number with a zero imaginary part, so 2.5 is passed as
        ' (2.5, 0).
        Return intFunction.Calc(New CYSANEX.Math.ComplexUndefinied(s, 0.0))
    End Function
    Protected Overridable Sub RaiseDataChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent DataChanged(sender, e)
    End Sub

    Protected Overridable Sub OnDataChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Listeners see this object as the sender and a new EventArgs, not the wrapped function's
        ' originals.
        RaiseDataChanged(Me, New EventArgs)
    End Sub
    Public Event DataChanged As garviTor.IDataChangeEvent.DataChangedEventHandler Implements garviTor.IDataChangeEvent.DataChanged

End Class
