''' <summary>
''' Pairs a display string with a key, which is an integer in ListItem and a string in ListItemTxt.
''' ToString returns only Value, so a list that shows items through ToString displays the text while
''' ID carries the key. The parameterless constructors give empty text and a zero or empty key.
''' </summary>
Public Class ListItem

    Public Sub New(ByVal strValue As String, ByVal intID As Integer)
        mValue = strValue
        mID = intID
    End Sub
    Public Sub New()
        mValue = ""
        mID = 0
    End Sub

    Private mID As Integer
    Public Property ID() As Integer
        Get
            Return mID
        End Get
        Set(ByVal Value As Integer)
            mID = Value
        End Set
    End Property

    Private mValue As String
    Public Property Value() As String
        Get
            Return mValue
        End Get
        Set(ByVal Value As String)
            mValue = Value
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return mValue
    End Function
End Class
''' <summary>
''' Same as ListItem, with a string key.
''' </summary>
Public Class ListItemTxt

    Public Sub New(ByVal strValue As String, ByVal intID As String)
        mValue = strValue
        mID = intID
    End Sub
    Public Sub New()
        mValue = ""
        mID = ""
    End Sub

    Private mID As String
    Public Property ID() As String
        Get
            Return mID
        End Get
        Set(ByVal Value As String)
            mID = Value
        End Set
    End Property

    Private mValue As String
    Public Property Value() As String
        Get
            Return mValue
        End Get
        Set(ByVal Value As String)
            mValue = Value
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return mValue
    End Function
End Class
