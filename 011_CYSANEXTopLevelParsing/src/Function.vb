' Represents a piecewise function in which each piece is a FunctionHeader bound to a region of the
' domain. intArrItm keeps the pieces in insertion order for Expresions and Parts, while
' intHTblRanges maps each region to its piece for evaluation. Calc and Header find the region that
' contains the argument and, if the inherited change flag says the expression changed, reparse
' every piece through FunctionManager. They then evaluate or return the selected piece. Pieces
' must be registered through Add so that both collections stay in step.
Imports CYSANEX.Math

<Serializable(), CLSCompliant(True)> _
Public Class [Function]
    Inherits FunctionBase



    Protected intArrItm As New List(Of FunctionItem)
    ''' <summary>
    ''' Keyed by region, so each piece's Region must be distinct; Calc and Header index this
    ''' dictionary with the key that GetCurrentInterval returns.
    ''' </summary>
    Protected intHTblRanges As New Dictionary(Of CYSANEX.Math.IComplexRegion, FunctionHeader)


    Public Overrides ReadOnly Property IsConstant() As Boolean
        Get
            For Each itm As FunctionItem In intArrItm
                If itm.IsNegative Then

                End If
            Next
        End Get
    End Property


#Region " M S G - Primary properties "

    ''' <summary>The expresions for the function</summary>
    <System.ComponentModel.Browsable(False)> _
    Public Property Expresions() As String()
        Get
            Dim cnt As Integer
            ' With zero pieces the upper bound is -1, which gives an empty array rather than an
            ' error.
            Dim rvalue(intArrItm.Count - 1) As String

            For cnt = 0 To intArrItm.Count - 1
                rvalue(cnt) = intArrItm(cnt).Expresion
            Next
            Return rvalue
        End Get
        Set(ByVal value As String())
            ' Read back from a file: one parsed header per expression, as FunctionManager.Add makes.
            For Each strExp As String In value
                Dim FuncHead As New FunctionHeader(Me)
                Add(FuncHead)
                CType(FuncHead, FunctionItem).Expresion = strExp
                FunctionManager.Parse(FuncHead)
            Next
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property Parts() As FunctionItem()
        Get
            Return intArrItm.ToArray
        End Get
    End Property



    Friend ReadOnly Property Header() As FunctionItem
        Get
            ' The region is found before any reparse, so an argument outside every region throws
            ' and leaves the change flag set.
            Dim K As IComplexRegion = GetCurrentInterval(Parser.Variable.Value)
            ' Every piece is reparsed before the change flag is cleared.
            If intChanged = Wchanged.Expresion Then
                For Each hdr As FunctionHeader In intHTblRanges.Values
                    hdr.Clear()
                    FunctionManager.Parse(hdr)
                Next
                intChanged = Wchanged.None
            End If
            Return intHTblRanges(K)
        End Get
    End Property
#End Region

#Region " M S G - Basic of class"
    ''' <summary>
    ''' Appends to the list first; Dictionary.Add then throws ArgumentException if this Region is
    ''' already a key.
    ''' </summary>
    Friend Sub Add(ByVal Header As FunctionHeader)
        intArrItm.Add(Header)
        intHTblRanges.Add(Header.Region, Header)
    End Sub
#End Region

#Region " M S G - Math interface "
    Public Overrides Function Calc(ByVal z As ComplexUndefinied) As ComplexUndefinied
        ' Static locals in an instance method persist per instance between calls. When nothing has
        ' changed and the argument equals the previous one, the cached result is returned without
        ' updating Parser.Value.
        Static cLastZ As ComplexUndefinied
        Static cLastR As ComplexUndefinied
        If intChanged = Wchanged.None AndAlso cLastZ = z Then Return cLastR

        Parser.Value = z
        ' Found before the reparse, so an out-of-range argument throws ArgumentOutOfRangeException
        ' with the change flag still set.
        Dim K As IComplexRegion = GetCurrentInterval(z)

        If intChanged = Wchanged.Expresion Then
            For Each hdr As FunctionHeader In intHTblRanges.Values
                hdr.Clear()
                FunctionManager.Parse(hdr)
            Next
        End If

        ' Cleared on every full evaluation, so any pending change other than Expresion only skips
        ' the cache once.
        intChanged = Wchanged.None
        cLastZ = z
        cLastR = CType(intHTblRanges(K), FunctionItem).Value(z)
        Return cLastR
    End Function

    ''' <summary>
    ''' Evaluates on the real axis as the complex number (s, 0) and keeps no cache, unlike the
    ''' complex overload.
    ''' </summary>
    Public Overrides Function Calc(ByVal s As Double) As ComplexUndefinied
        Dim K As IComplexRegion
        Dim z As New ComplexUndefinied(s, 0)

        Parser.Value = z
        K = GetCurrentInterval(s)
        If intChanged = Wchanged.Expresion Then
            For Each hdr As FunctionHeader In intHTblRanges.Values
                hdr.Clear()
                FunctionManager.Parse(hdr)
            Next
            intChanged = Wchanged.None
        End If
        intChanged = Wchanged.None

        Return CType(intHTblRanges(K), FunctionItem).Value(Parser.Value)
    End Function

    ''' <summary>
    ''' Returns the first key, in dictionary enumeration order, whose region contains the value;
    ''' RealRegion keys are cast so that their own IsInTo overload is used. If regions overlap, the
    ''' earlier key wins.
    ''' </summary>
    Protected Function GetCurrentInterval(ByVal Svalue As ComplexUndefinied) As IComplexRegion
        Dim c As IComplexRegion

        For Each c In intHTblRanges.Keys
            If TypeOf c Is RealRegion Then
                If CType(c, RealRegion).IsInTo(Svalue) Then Return c
            Else
                If c.IsInTo(Svalue) Then Return c
            End If
        Next
        Throw New System.ArgumentOutOfRangeException("Svalue")
    End Function

    ''' <summary>
    ''' Same search for a real argument: RealRegion keys test the Double directly, and other regions
    ''' test it as (xValue, 0).
    ''' </summary>
    Protected Function GetCurrentInterval(ByVal xValue As Double) As IComplexRegion
        Dim c As IComplexRegion

        For Each c In intHTblRanges.Keys
            If TypeOf c Is RealRegion Then
                If CType(c, RealRegion).IsInTo(xValue) Then Return c
            Else
                If c.IsInTo(New ComplexUndefinied(xValue, 0)) Then Return c
            End If
        Next
        Throw New System.ArgumentOutOfRangeException("xValue")
    End Function

    ''' <summary>
    ''' A single piece prints as its expression; several pieces, or none, print the inherited
    ''' intSpaceDec.Name.
    ''' </summary>
    Public Overrides Function ToString() As String
        If intArrItm.Count = 1 Then
            Return Me.Expresions(0)
        Else
            Return intSpaceDec.Name
        End If
    End Function
#End Region

    Public Overrides Sub BeginCalcs()
        Dim Item As FunctionItem

        For Each Item In intHTblRanges.Values
            Item.BeginCalcs()
        Next
    End Sub



End Class


<CLSCompliant(True)> _
Public Class FunctionHeader
    Inherits FunctionItem

    Protected intFnParent As [Function]
    Protected intRange As CYSANEX.Math.IComplexRegion = New CYSANEX.Math.RealRegion(New CYSANEX.Math.RangeF(Single.PositiveInfinity, Single.NegativeInfinity)) 'Defoult all the domen

    ''' <summary>
    ''' Points the inherited intHeader at this object, so the header refers to itself as its own
    ''' header.
    ''' </summary>
    Public Sub New(ByVal ParentFunction As [Function])
        intFnParent = ParentFunction
        intHeader = Me
    End Sub

    Friend Property Parent() As [Function]
        Get
            Return intFnParent
        End Get
        Set(ByVal value As [Function])
            intFnParent = value
        End Set
    End Property

    Public ReadOnly Property Region() As CYSANEX.Math.IComplexRegion
        Get
            Return intRange
        End Get
    End Property

    Friend Overrides ReadOnly Property IsHeader() As Boolean
        Get
            Return True
        End Get
    End Property

#Region "MSG- Handle internal events"
    ''' <summary>
    ''' These members forward to the parent function, so Parent must be set or they raise
    ''' NullReferenceException.
    ''' </summary>
    Friend Sub [RemoveHandler](ByVal obj As garviTor.IDataChangeEvent)
        intFnParent.[RemoveHandler](obj)
    End Sub
    Friend Sub [AddHandler](ByVal obj As garviTor.IDataChangeEvent)
        intFnParent.[AddHandler](obj)
    End Sub
    Friend Sub NotifyExpresionChanges()
        intFnParent.NotifyExpresionChanges()
    End Sub
#End Region
End Class
