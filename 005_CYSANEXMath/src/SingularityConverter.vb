' Lets a property grid expand a Singularity into its members. It lists the properties of the
' Singularity type that are not marked Browsable(False), whatever the caller's attribute filter.
' Because the type is used rather than the instance, members added by subclasses are not listed.
Imports System.ComponentModel
Imports garviTor

Public Class SingularityConverter
    Inherits ExpandableObjectConverter


    Public Overloads Overrides Function GetPropertiesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overloads Overrides Function GetProperties(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal value As Object, ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection
        Dim atributos(0) As Attribute
        atributos(0) = New BrowsableAttribute(True)

        Return TypeDescriptor.GetProperties(GetType(Singularity), atributos)
    End Function

End Class
