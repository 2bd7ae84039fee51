' Declares the input contract and two BasicSystemCalc subclasses that differ in how data arrives.
' SerialSystemCalc takes one sample per In call, counts Single samples and stores the latest as a
' point whose X is that count. ParallelSystemCalc takes a whole array per call and makes it the
' current data. In both, In dispatches on the runtime type of its argument, returns False after
' reporting an unsupported type, and raises DataChanged after a supported one.
Imports garviTor
Imports CYSANEX.Math

Public Interface IInput
    Function [In](ByVal o As Object) As Boolean
End Interface

Public Interface IVariableIsReal
    Property VariableIsReal() As VariableMain
End Interface

Public Class SerialSystemCalc
    Inherits BasicSystemCalc

    ''' <summary>
    ''' Number of Single samples since construction or the last ResetCounter; it becomes the X
    ''' coordinate of each stored point.
    ''' </summary>
    Protected intSerialCount As Int64

    Sub New(ByVal [Function] As ICalcU)
        MyBase.New([Function])
        intSerialCount = 0
    End Sub

    Sub ResetCounter()
        intSerialCount = 0
    End Sub


    '--this should be overload in the appropiate class in order to be used
    ReadOnly Property Count() As Int64
        Get
            Return intSerialCount
        End Get
    End Property

    Public Overrides Function [In](ByVal o As Object) As Boolean
        ' Only Single, ComplexUndefinied, PointF and PointC are accepted; anything else returns
        ' False without changing the data.
        If TypeOf o Is Single Then
            Me.InputSerial(CSng(o))
        ElseIf TypeOf o Is ComplexUndefinied Then
            Me.InputSerial(CType(o, ComplexUndefinied))
        ElseIf TypeOf o Is System.Drawing.PointF Then
            Me.InputSerial(CType(o, System.Drawing.PointF))
        ElseIf TypeOf o Is CYSANEX.Math.PointC Then
            Me.InputSerial(CType(o, CYSANEX.Math.PointC))
        Else
            If MessageManager.Send(Me, _
            New MessageEventArgs("Unsuported Input Type")) Then
                System.Diagnostics.Debugger.Break()
            End If
            Return False
        End If
        RaiseDataChanged(Me, New System.EventArgs())
        Return True
    End Function


    Protected Overridable Sub InputSerial(ByVal s As Single)
        ' The counter is incremented before use, so the first sample sits at X = 1: samples 4.0
        ' then 2.5 give (1, 4.0) and then (2, 2.5), each replacing the previous point.
        intSerialCount += 1
        Me.intdata = New System.Drawing.PointF(intSerialCount, s)
        RaiseDataChanged(Me, New System.EventArgs())
    End Sub
    Protected Overridable Sub InputSerial(ByVal c As ComplexUndefinied)
        System.Diagnostics.Debugger.Break()
    End Sub
    Protected Overridable Sub InputSerial(ByVal p As System.Drawing.PointF)
        System.Diagnostics.Debugger.Break()
    End Sub
    Protected Overridable Sub InputSerial(ByVal pc As CYSANEX.Math.PointC)
        System.Diagnostics.Debugger.Break()
    End Sub

    Public Overrides Function Calc(ByVal s As ComplexUndefinied) As ComplexUndefinied
        'Do Nothing
    End Function

End Class

Partial Public Class ParallelSystemCalc
    Inherits BasicSystemCalc

    Sub New(ByVal fn As CYSANEX.Math.ICalcU)
        MyBase.New(fn)
    End Sub

    ReadOnly Property DataCount() As Int64
        Get
            ' GetUpperBound gives the highest index, one less than the element count: a 10-element
            ' array reports 9 and an empty one -1.
            Return CType(intdata.GetUpperBound(0), Int64)
        End Get
    End Property

    Overrides Function [In](ByVal o As Object) As Boolean
        ' Only Single, PointF and PointC arrays are accepted, and each replaces the current data
        ' as a whole rather than being appended.
        If TypeOf o Is Single() Then
            Me.InputParallel(DirectCast(o, Single()))
        ElseIf TypeOf o Is System.Drawing.PointF() Then
            Me.InputParallel(DirectCast(o, System.Drawing.PointF()))
        ElseIf TypeOf o Is PointC() Then
            Me.InputParallel(DirectCast(o, PointC()))
        Else
            If MessageManager.Send(Me, _
            New MessageEventArgs("Unsuported Input Type", MessageEventArgs.EMessageType.EError)) Then
                System.Diagnostics.Debugger.Break()
            End If
            Return False
        End If
        RaiseDataChanged(Me, New System.EventArgs())
        Return True
    End Function

    Protected Overridable Overloads Sub InputParallel(ByVal c() As ComplexUndefinied)
        intdata = c
    End Sub

    Protected Overridable Overloads Sub InputParallel(ByVal s() As Single)
        intdata = s
    End Sub

    Protected Overridable Overloads Sub InputParallel(ByVal p() As System.Drawing.PointF)
        intdata = p
    End Sub

    Protected Overridable Overloads Sub InputParallel(ByVal PC() As CYSANEX.Math.PointC)
        intdata = PC
    End Sub

End Class
