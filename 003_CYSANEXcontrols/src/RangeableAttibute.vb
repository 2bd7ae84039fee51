' Attribute that attaches a RangeF to a member. It can be built from an existing range or from a
' minimum and maximum pair, and its Range can be replaced afterwards.
Option Explicit On 

Imports System
Imports System.Drawing.Design
Imports System.Windows.Forms
Imports System.Windows.Forms.Design
Imports System.ComponentModel.Design

Imports CYSANEX.Math

'Attribut UITypeEditor associated to the property
Public Class RangeableAttibute : Inherits Attribute
  Protected intRange As CYSANEX.Math.RangeF
  
  Public Sub New(ByVal Range As RangeF)
    intRange = Range
  End Sub
  Public Sub New(ByVal Min As Single, ByVal Max As Single)
    intRange = New RangeF(Min, Max)
  End Sub
  Public Property Range() As RangeF
    Get
      Range = intRange
    End Get
    Set(ByVal Value As RangeF)
      intRange = Value
    End Set
  End Property
End Class
