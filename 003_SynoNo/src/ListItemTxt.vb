''' <summary>
''' Holds a display string paired with a string ID. ToString returns only the display text, so list
''' controls show the text and keep the ID alongside it.
''' </summary>
Public Class ListItemTxt
  Private mValue As String
  Private mID As String
  Public Sub New(ByVal strValue As String, ByVal intID As String)
    mValue = strValue
    mID = intID
  End Sub
  Public Sub New()
    mValue = ""
    mID = ""
  End Sub
  Public Property ID() As String
    Get
      ID = mID
    End Get
    Set(ByVal Value As String)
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
