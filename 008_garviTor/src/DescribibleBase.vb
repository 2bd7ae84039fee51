' Stores a name, a description and a brief description for IDescribible objects. The two
' description properties stand in for each other, so setting either one is enough, and the setters
' turn Nothing into an empty string.
Imports System.ComponentModel

Public Class DescribibleBase
  Implements IDescribible
  '	Suporte
  Protected intBriefDesc As String
  Protected intDescription As String
  Protected intName As String
  ''' <summary>
  ''' The values are kept as given, so Nothing can get in here; the getters still treat it as empty
  ''' because VB string comparison counts Nothing equal to "".
  ''' </summary>
  Public Sub New(ByVal Name As String, ByVal Decription As String, ByVal BriefDescription As String)
    intBriefDesc = BriefDescription
    intDescription = Decription
    intName = Name
  End Sub
  Public Sub New()
    intBriefDesc = ""
    intDescription = ""
    intName = ""
  End Sub
  <Category("Description")> _
  Public Property BriefDescription() As String Implements IDescribible.BriefDescription
    Get
      ' For example, with an empty brief description and a description of "Full text", this
      ' returns "Full text".
      If intBriefDesc <> "" Then
        Return intBriefDesc
      Else
        Return intDescription
      End If
    End Get
    Set(ByVal Value As String)
      If Value IsNot Nothing Then
        intBriefDesc = Value
      Else
        intBriefDesc = ""
      End If
    End Set
  End Property
  <Category("Description")> _
  Public Property Description() As String Implements IDescribible.Description
    Get
      If intDescription <> "" Then
        Return intDescription
      Else
        Return intBriefDesc
      End If
    End Get
    Set(ByVal Value As String)
      If Value IsNot Nothing Then
        intDescription = Value
      Else
        intDescription = ""
      End If
    End Set
  End Property
  <Category("Description")> _
  Public Property Name() As String Implements INameable.Name
    Get
      Return intName
    End Get
    Set(ByVal Value As String)
      If Value IsNot Nothing Then
        intName = Value
      Else
        intName = ""
      End If
    End Set
  End Property

End Class
