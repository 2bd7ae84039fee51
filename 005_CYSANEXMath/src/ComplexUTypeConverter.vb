' Converts between text and ComplexUndefinied for the component model, such as a property grid.
' Text goes through ComplexUndefinied.Parse and values come back out through its binomial
' ToString, so the text written is text Parse can read again.
Imports System
Imports System.ComponentModel
Imports System.Globalization

Public Class ComplexUTypeConverter
    Inherits TypeConverter
    ' Methods
    Public Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
        If (sourceType Is GetType(String)) Then
            Return True
        End If
        Return MyBase.CanConvertFrom(context, sourceType)
    End Function

    Public Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object) As Object
        Dim r As CYSANEX.Math.ComplexUndefinied
        If (TypeOf value Is String) Then
            Try
                ' Parse fills r through its property setters; only a True result returns it,
                ' otherwise the base converter reports the string as unsupported.
                If r.Parse(CStr(value)) Then Return r
                Return MyBase.ConvertFrom(context, culture, value)
            Catch ex As Exception
                Return MyBase.ConvertFrom(context, culture, value)
            End Try
        End If
        Return MyBase.ConvertFrom(context, culture, value)
    End Function

    Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
        If (destinationType Is GetType(String)) Then
            ' The culture argument is not passed on, so numbers are formatted with the current
            ' culture.
            Dim x As CYSANEX.Math.ComplexUndefinied = CType(value, CYSANEX.Math.ComplexUndefinied)
            Return x.ToString()
        End If
        Return MyBase.ConvertTo(context, culture, value, destinationType)
    End Function
End Class
