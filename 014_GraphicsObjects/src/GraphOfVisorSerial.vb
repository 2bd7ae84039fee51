' Plots data that arrives one sample at a time from a serial source, building a growing series and
' repainting in batches. Each DataChanged from a SerialSystemCalc appends the new sample to a copy
' of the latest array in ArrayData, replaces the last drawn run and remaps the series. Listeners
' are notified only every RefreshAt samples. Any other IOutput source is handled by the base
' class.
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Math
Imports System.ComponentModel
Imports garviTor
Imports MidRange
Public Class GraphOfVisorSerial
    Inherits GraphOfVisorSimple

    Protected intClearOnComplete As Boolean
    Protected intRefreshAt As Integer
    Protected intRefreshCounter As Integer
    ''' <summary>
    ''' Defaults to 100 and is kept positive by the WindowWidth setter. RefreshAt is clamped against
    ''' it.
    ''' </summary>
    Protected intWindowWidth As Long

    Public Sub New(ByVal ParentVisor As IVisorBase, _
            ByVal Pen1 As Pen, _
            ByVal TypeOfComplexValue As IMidRange.SubGraphType)
        MyBase.New(ParentVisor, Pen1, TypeOfComplexValue)
    End Sub
    Protected Overrides Sub Initialize(ByVal UsedPen As System.Drawing.Pen, ByVal ParentVisor As IVisorBase)
        intBriefDesc = "Graph Of Visor"
        intName = "GraphOfVisor"
        intIcon = New Icon(Me.GetType, "GoV.ico")
        intVisible = True
        intAutoShow = True
        intLineType = TypeOfVisorLine.Solid
        intAutoScale = AutoScaleTypes.Y
        intClearOnComplete = True
        intWindowWidth = 100
        intRefreshAt = 10
        MyBase.Initialize(UsedPen, ParentVisor)
    End Sub
    ' Paramenter used by serial to define window and frequency of key grab
    <Browsable(False)> _
    Public Property ClearOnComplete() As Boolean
        Get
            Return intClearOnComplete
        End Get
        Set(ByVal Value As Boolean)
            intClearOnComplete = Value
        End Set
    End Property
    <Browsable(False)> _
    Public Property WindowWidth() As Long
        Get
            Return intWindowWidth
        End Get
        Set(ByVal Value As Long)
            If Value <= 0 Then
                ' A zero or negative width is rejected with an error message, and the previous
                ' width is kept.
                OnSendMessage(Me, New MessageEventArgs("Windows must be greater as 0", MessageEventArgs.EMessageType.ErrorMessage))
            Else
                intWindowWidth = Value
            End If
        End Set
    End Property
    <Browsable(False)> _
    Public Property RefreshAt() As Integer
        Get
            Return intRefreshAt
        End Get
        Set(ByVal Value As Integer)
            If Value >= 0 Then
                ' The clamp uses the current window width, so WindowWidth should be set before
                ' RefreshAt. With width 100, a value of 150 becomes 100.
                If Value <= intWindowWidth Then
                    intRefreshAt = Value
                Else
                    intRefreshAt = intWindowWidth
                End If
            Else
                ' Negative values only raise a warning and leave the previous value in place.
                OnSendMessage(Me, New MessageEventArgs("Refresh Number must be greater as 0", MessageEventArgs.EMessageType.WarningMessage))
            End If
        End Set
    End Property

    Private Sub MannageSerialData()

        Dim tmpo() As Object
        'Fondo array passato più nuovo
        ' Massimo numero di punti = storagemode
        If ArrayData.Count > 0 Then
            tmpo = CType(ArrayData.Item(ArrayData.Count - 1), Object())
            ' ReDim Preserve makes a longer copy, so each sample adds a new, one-element-longer
            ' array to ArrayData, while the earlier arrays stay as they were.
            ReDim Preserve tmpo(tmpo.GetUpperBound(0) + 1)
            tmpo(tmpo.GetUpperBound(0)) = ptrObject.Data ' Copio il nuovo dato !!!!

            ' VERIFY OVERLOADING
            ' Togle the last point 
            ' If its Nearest the last of the array I remove i
            If intArrayLinesR.Count > 0 Then intArrayLinesR.RemoveAt(intArrayLinesR.Count - 1)
            ArrayData.Add(tmpo) ' Aggungo al vettore il nuovo punto
        Else
            ReDim tmpo(0)
            tmpo(0) = ptrObject.Data ' copio lo tmpo;
            ArrayData.Add(tmpo) ' Aggungo al vettore il nuovo punto
        End If
        'Aggiungi punti
        UpdatePoints(tmpo) ' lo aggiungo anche all  come punto
        ' The counter starts at 0, so with RefreshAt=10 the first notification comes on the 11th
        ' sample and then on every 10th sample. With RefreshAt=0, a notification is raised on
        ' every sample.
        If intRefreshAt <= intRefreshCounter Then
            Me.RaiseDataChanged(Me, New System.EventArgs())
            intRefreshCounter = 0
        End If
        intRefreshCounter += 1
    End Sub


    Protected Overrides Sub MannageDataChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        ' SerialSystemCalc is tested first, so such a source always takes the serial path even if
        ' it also matches IOutput.
        If TypeOf (ptrObject) Is SerialSystemCalc Then
            MannageSerialData()
        ElseIf TypeOf (ptrObject) Is IOutput Then
            MyBase.MannageDataChanged(sender, e)

        Else
            Debugger.Break()
            OnSendMessage(Me, New MessageEventArgs("Unsupported data Type", MessageEventArgs.EMessageType.ErrorMessage))
        End If

    End Sub

End Class
