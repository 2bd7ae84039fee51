' Drives many response modifiers from one shared scanner: each parameter key maps to one
' ScanResponseModifier, and whenever the scanner raises DataChanged or Tick its current Value is
' pushed to every modifier in the table. When the scanner reports its limit, its timer is stopped
' and GetLimit is raised again with this object as sender. Callers tune the sweep through
' ScannerProperties and fill the table with Add.
Imports CYSANEX.Math
Imports garviTor
Public Class ComplexMultiScanner

#Region "Module's VARIABLES"
    Protected WithEvents intScanner As LinearSingleScanner
    Protected Htbl As Dictionary(Of ParameterBase, ScanResponseModifier)
#End Region

#Region "Module Events"
    Public Event GetLimit(ByVal sender As Object, ByVal e As EventArgs)
#End Region

#Region "Module INIT/TERM"
    Public Sub New()
        ' initializes scanner properties
        intScanner = New LinearSingleScanner(100, 0, 100)
        Htbl = New Dictionary(Of ParameterBase, ScanResponseModifier)
        intScanner.FireType = FireTypes.FInternal
    End Sub
#End Region

#Region "Module PROPERTIES"
    Public ReadOnly Property ScannerProperties() As LinearSingleScanner
        Get
            Return intScanner
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Return Htbl.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal P As ParameterBase) As ScanResponseModifier
        Get
            ' Dictionary indexer, so a parameter not in the table throws KeyNotFoundException
            ' rather than returning Nothing.
            Return Htbl.Item(P)
        End Get
    End Property

    Public ReadOnly Property Items() As ScanResponseModifier()
        Get
            ' With an empty table the upper bound is -1, which gives a zero-length array; the
            ' array is a snapshot, so later Add or Remove calls do not change it.
            Dim Arr(Htbl.Count - 1) As ScanResponseModifier
            Htbl.Values.CopyTo(Arr, 0)
            Return Arr
        End Get
    End Property
#End Region

#Region "Module METHODS"

    Public Function Add(ByVal p As Parameter) As ScanResponseModifier
        ' checks if this Table already contains this object.
        If Htbl.ContainsKey(p) Then
            Return Htbl.Item(p)
        End If
        ' 1) ADD this new Element
        Dim ply As New ScanResponseModifier(p)
        Htbl.Add(p, ply)
        Return ply
    End Function

    Public Sub Add(ByVal p As ParameterBase, ByVal RespMod As ScanResponseModifier)
        If Htbl.ContainsKey(p) Then
            If Htbl.Item(p) Is RespMod Then
                Exit Sub
            End If
            Htbl.Remove(p)
        End If
        Htbl.Add(p, RespMod)
    End Sub

    Public Sub Remove(ByVal p As Parameter)
        If Htbl.ContainsKey(p) Then
            Htbl.Remove(p)
        End If
    End Sub

    Public Function Contains(ByVal p As ParameterBase) As Boolean
        Return Htbl.ContainsKey(p)
    End Function

    Public Sub Clear()
        Htbl.Clear()
    End Sub


#Region "Scanner  Methods"

    Protected Sub OnScanner_GetLimit(ByVal sender As Object, ByVal e As EventArgs) Handles intScanner.GetLimit
        intScanner.StopTimer()
        RaiseEvent GetLimit(Me, e)
    End Sub

    Protected Sub OnScanner_Change(ByVal sender As Object, ByVal e As EventArgs) Handles intScanner.DataChanged, intScanner.Tick
        For Each P As ScanResponseModifier In Htbl.Values
            P.SetValue(intScanner.Value)
        Next
    End Sub
#End Region
#End Region

End Class
