' Single-precision counterpart of the integer area: an X and a Y RangeF joined into one value that
' converts to and from text and to a System.Drawing.RectangleF. The text form is the X range text,
' " : ", then the Y range text. Parse splits on the colon, parses each half with RangeF.Parse and
' stores both only when both succeed. AreaConverterf hooks this into System.ComponentModel, so
' property grids and similar consumers go through Parse and ToString.
Imports System.Drawing
Imports garviTor
<System.ComponentModel.TypeConverter(GetType(CYSANEX.Math.AreaConverterf))>
Public Structure Areaf
#Region " States"
  Dim Xr As RangeF
  Dim Yr As RangeF
#End Region

#Region " Properties"
  Public Sub New(ByVal xRange As RangeF, ByVal yRange As RangeF)
    Xr = xRange
    Yr = yRange
  End Sub

  ''' <summary>
  ''' If parsing fails, an error message tagged with the Range type name is sent and both ranges
  ''' stay at their defaults.
  ''' </summary>
  Public Sub New(ByVal Expresion As String)
        If Not Parse(Expresion) Then MessageManager.Send(GetType(Range).ToString, New MessageEventArgs("Invalid range expresion", MessageEventArgs.EMessageType.msgError))

  End Sub
    Public Property XRange() As RangeF
        Get
            Return Xr
        End Get
        Set(ByVal Value As RangeF)
            Xr = Value
        End Set
    End Property
    Public Property YRange() As RangeF
        Get
            Return Yr
        End Get
        Set(ByVal Value As RangeF)
            Yr = Value
        End Set
    End Property
    ''' <summary>
    ''' Setters change a bound inside the stored RangeF field, so these four properties adjust the
    ''' area in place.
    ''' </summary>
    Public Property XMax() As Single
        Get
            Return Xr.Max
        End Get
        Set(ByVal Value As Single)
            Xr.Max = Value
        End Set
    End Property
    Public Property XMin() As Single
        Get
            Return Xr.Min
        End Get
        Set(ByVal Value As Single)
            Xr.Min = Value
        End Set
    End Property
    Public Property YMax() As Single
        Get
            Return Yr.Max
        End Get
        Set(ByVal Value As Single)
            Yr.Max = Value
        End Set
    End Property
    Public Property YMin() As Single
        Get
            Return Yr.Min
        End Get
        Set(ByVal Value As Single)
            Yr.Min = Value
        End Set
    End Property
    ''' <summary>
    ''' True when either range reports null, because the expression reduces to Xr.IsNull OrElse
    ''' Yr.IsNull.
    ''' </summary>
    Public ReadOnly Property IsNull() As Boolean
        Get
            Return Not (Not Xr.IsNull AndAlso Not Yr.IsNull)
        End Get
    End Property
#End Region

#Region " Methods"
  ''' <summary>
  ''' Passes both flags unchanged to RangeF.ToString for each axis and joins the results with " : ".
  ''' The parameterless ToString uses RangeF's default text instead.
  ''' </summary>
  Overloads Function ToString(ByVal EncodeMultiplos As Boolean, ByVal returnParentesis As Boolean) As String
		Return Xr.ToString(EncodeMultiplos, returnParentesis) & " : " & Yr.ToString(EncodeMultiplos, returnParentesis)
	End Function
  Overrides Function ToString() As String
    Return Xr.ToString & " : " & Yr.ToString
  End Function
  ''' <summary>
  ''' Needs exactly two colon-separated parts: "A:B" gives "A" and "B", while "A" alone gives one
  ''' part and fails. The fields change only after both halves parse.
  ''' </summary>
  Overloads Function Parse(ByVal str As String) As Boolean
    Dim s() As String = Split(str, ":")
    Dim Rx As RangeF
    Dim Ry As RangeF

    If s Is Nothing Then Return False
    If s.Length <> 2 Then Return False
    If Not Rx.Parse(s(0)) OrElse Not Ry.Parse(s(1)) Then Return False
    Xr = Rx
    Yr = Ry
    Return True
  End Function
  ''' <summary>
  ''' The rectangle's origin is the pair of minimums; its width and height come from each range's
  ''' dx.
  ''' </summary>
  Function ToRectangleF() As RectangleF
    Dim R As New RectangleF(Xr.Min, Yr.Min, Xr.dx, Yr.dx)
    Return R
  End Function
  ''' <summary>
  ''' There is no explicit False branch, so whenever either range differs the operator runs to its
  ''' end and returns Boolean's default, False.
  ''' </summary>
  Shared Operator =(ByVal A As Areaf, ByVal B As Areaf) As Boolean
    If A.XRange = B.XRange AndAlso A.YRange = B.YRange Then Return True
  End Operator
  ''' <summary>
  ''' Likewise yields Boolean's default, False, when both ranges compare equal.
  ''' </summary>
  Shared Operator <>(ByVal A As Areaf, ByVal B As Areaf) As Boolean
    If A.XRange <> B.XRange OrElse A.YRange <> B.YRange Then Return True
  End Operator


#End Region
End Structure
Public Class AreaConverterf
    Inherits System.ComponentModel.StringConverter

    '/-------------------------------------------------------------------------
    Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal sourceType As System.Type) As Boolean
        ' Strings are accepted so typed text can become an Areaf; any other source type is left to
        ' StringConverter.
        If sourceType Is GetType(String) Then
            Return True
        End If
        Return MyBase.CanConvertFrom(context, sourceType)
    End Function

    '/-------------------------------------------------------------------------
    Overrides Function ConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object
        If TypeOf value Is String Then
            Dim dato As New Areaf

            Try
                ' Whether Parse returns False or throws, the original value goes to the base
                ' StringConverter rather than a half-filled Areaf being returned.
                If dato.Parse(CType(value, String)) Then
                    Return dato
                Else
                    Return MyBase.ConvertFrom(context, culture, value)
                End If
            Catch ex As Exception
                Return MyBase.ConvertFrom(context, culture, value)
            End Try
        End If

        Return MyBase.ConvertFrom(context, culture, value)
    End Function

    '/-------------------------------------------------------------------------
    Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, _
                        ByVal value As Object, ByVal destinationType As System.Type) As Object
        ' String output reuses the parameterless ToString, which Parse can read back as long as
        ' neither range's text holds a colon.
        If destinationType Is GetType(System.String) Then
            Dim w As Areaf = CType(value, Areaf)
            Return w.ToString
        Else
            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End If
    End Function
End Class
