' Holds a two-dimensional integer area as a pair of ranges, one for X and one for Y, and converts
' it to and from text and to a System.Drawing.Rectangle. The text form is the X range text, " : ",
' then the Y range text; Parse splits on the colon and hands each half to Range.Parse. The
' attached AreaConverter lets System.ComponentModel consumers such as property grids use that same
' Parse to turn typed text into an Area, and ToString to turn an Area back into text.
Imports System.Drawing
Imports garviTor
<System.ComponentModel.TypeConverter(GetType(CYSANEX.Math.AreaConverter))> _
Public Structure Area
#Region " States"
  Dim Xr As Range
  Dim Yr As Range
#End Region

#Region " Properties"
  Public Sub New(ByVal xRange As Range, ByVal yRange As Range)
    Xr = xRange
    Yr = yRange
  End Sub

  ''' <summary>
  ''' Builds the area from text. If parsing fails, it sends an error message tagged with the Range
  ''' type name and leaves both ranges at their default values.
  ''' </summary>
  Public Sub New(ByVal Expresion As String)
        If Not Parse(Expresion) Then MessageManager.Send(GetType(Range).ToString, New MessageEventArgs("Invalid range expresion", MessageEventArgs.EMessageType.msgError))

  End Sub
    Public Property XRange() As Range
        Get
            Return Xr
        End Get
        Set(ByVal Value As Range)
            Xr = Value
        End Set
    End Property
    Public Property YRange() As Range
        Get
            Return Yr
        End Get
        Set(ByVal Value As Range)
            Yr = Value
        End Set
    End Property
    ''' <summary>
    ''' Each setter writes to a bound inside the stored X range field, so XMax, XMin, YMax and YMin
    ''' edit this area in place.
    ''' </summary>
    Public Property XMax() As Integer
        Get
            Return Xr.Max
        End Get
        Set(ByVal Value As Integer)
            Xr.Max = Value
        End Set
    End Property
    Public Property XMin() As Integer
        Get
            Return Xr.Min
        End Get
        Set(ByVal Value As Integer)
            Xr.Min = Value
        End Set
    End Property
    Public Property YMax() As Integer
        Get
            Return Yr.Max
        End Get
        Set(ByVal Value As Integer)
            Yr.Max = Value
        End Set
    End Property
    Public Property YMin() As Integer
        Get
            Return Yr.Min
        End Get
        Set(ByVal Value As Integer)
            Yr.Min = Value
        End Set
    End Property
    ''' <summary>
    ''' Not (Not a AndAlso Not b) equals a OrElse b, so the area counts as null when either range
    ''' does and is non-null only when both ranges are non-null.
    ''' </summary>
    Public ReadOnly Property IsNull() As Boolean
        Get
            Return Not (Not Xr.IsNull AndAlso Not Yr.IsNull)
        End Get
    End Property
#End Region

#Region " Methods"
    ''' <summary>
    ''' Parse splits on every colon, so it can read this output back only while neither range's text
    ''' contains a colon.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Xr.ToString & " : " & Yr.ToString
    End Function
    ''' <summary>
    ''' Returns False without touching the fields unless the text has exactly one colon and both
    ''' halves parse. For "A : B", the halves "A " and " B" go to Range.Parse with their spaces
    ''' kept; a text with two colons yields three parts and fails.
    ''' </summary>
    Public Overloads Function Parse(ByVal str As String) As Boolean
        Dim s() As String = Split(str, ":")
        Dim Rx As Range
        Dim Ry As Range

        If s Is Nothing Then Return False
        If s.Length <> 2 Then Return False
        ' OrElse skips the Y half once the X half fails. Results land in locals, so a
        ' half-successful parse never changes the stored ranges.
        If Not Rx.Parse(s(0)) OrElse Not Ry.Parse(s(1)) Then Return False
        Xr = Rx
        Yr = Ry
        Return True
    End Function
    Public Function ToRectangle() As Rectangle
        ' Left and top come from the minimums; width and height come from each range's dx.
        Dim R As New Rectangle(Xr.Min, Yr.Min, Xr.dx, Yr.dx)
        Return R
    End Function
    ''' <summary>
    ''' Equal only when both the X and the Y ranges compare equal under Range's own operator.
    ''' </summary>
    Public Shared Operator =(ByVal A As Area, ByVal B As Area) As Boolean
        If A.XRange = B.XRange Then
            If A.YRange = B.YRange Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Operator
    ''' <summary>
    ''' Unequal as soon as either the X or the Y range differs, the exact negation of the =
    ''' operator.
    ''' </summary>
    Public Shared Operator <>(ByVal A As Area, ByVal B As Area) As Boolean
        If A.XRange <> B.XRange Then
            Return True
        ElseIf A.YRange <> B.YRange Then
            Return True
        Else
            Return False
        End If
    End Operator

#End Region

End Structure
Public Class AreaConverter
    Inherits System.ComponentModel.StringConverter

    '/-------------------------------------------------------------------------
    Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal sourceType As System.Type) As Boolean
        ' Strings are accepted so that a typed-in value can become an Area; other source types are
        ' left to StringConverter.
        If sourceType Is GetType(String) Then
            Return True
        End If
        Return MyBase.CanConvertFrom(context, sourceType)
    End Function

    '/-------------------------------------------------------------------------
    Overrides Function ConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object
        If TypeOf value Is String Then
            Dim dato As New Area

            ' Whether Parse returns False or throws, the original value goes to the base
            ' StringConverter instead of a partly built Area being returned.
            Try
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
        ' Only string output is handled here. The value is cast to Area and written with
        ' Area.ToString, whose form ConvertFrom accepts back.
        If destinationType Is GetType(System.String) Then
            Dim w As Area = CType(value, Area)
            Return w.ToString
        Else
            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End If
    End Function
End Class
