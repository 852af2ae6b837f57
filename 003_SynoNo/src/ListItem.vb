''' <summary>
''' Holds a display string paired with an integer ID. ToString returns only the string, so a list
''' control showing these items displays the text while the ID travels with each entry.
''' </summary>
Public Class ListItem
  Private mValue As String
  Private mID As Integer
  Public Sub New(ByVal strValue As String, ByVal intID As Integer)
    mValue = strValue
    mID = intID
  End Sub
  Public Sub New()
    mValue = ""
    mID = 0
  End Sub
  Public Property ID() As Integer
    Get
      ID = mID
    End Get
    Set(ByVal Value As Integer)
      mID = Value
    End Set
  End Property
  Public Property Value() As String
    Get
      Value = mValue
    End Get
    Set(ByVal Value As String)
      mValue = Value
    End Set
  End Property
  Public Overrides Function ToString() As String
    ToString = mValue
  End Function

End Class
