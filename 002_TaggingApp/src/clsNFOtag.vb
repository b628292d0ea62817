''' <summary>
''' Holds the name and value of one NFO tag plus a CloseTag flag that is True unless changed; the
''' class stores these values and does no formatting itself.
''' </summary>
Public Class clsNFOtag

  Private _TagName As String
  Private _TagValue As String
  Private _CloseTag As Boolean = True

  Property TagName() As String
    Get
      Return _TagName
    End Get
    Set(ByVal Value As String)
      _TagName = Value
    End Set
  End Property

  Property TagValue() As String
    Get
      Return _TagValue
    End Get
    Set(ByVal Value As String)
      _TagValue = Value
    End Set
  End Property

  Property CloseTag() As Boolean
    Get
      Return _CloseTag
    End Get
    Set(ByVal Value As Boolean)
      _CloseTag = Value
    End Set
  End Property

End Class
