' Event data that carries the pressed HotKey to handlers, and an exception type that passes its
' arguments to Exception.
Imports System.ComponentModel

Public Class HotKeyPressedEventArgs
Inherits EventArgs

  Private m_hotKey As HotKey

  Public ReadOnly Property HotKey() As HotKey
    Get
      Return m_hotKey
    End Get
  End Property

  ''' <summary>
  ''' Friend, so only code in this assembly can create the event data.
  ''' </summary>
  Friend Sub New(ByVal hotKey As HotKey)
    m_hotKey = hotKey
  End Sub

End Class

Public Class HotKeyAddException
Inherits Exception

  Public Sub New()
    MyBase.New()
  End Sub

  Public Sub New(ByVal message As String)
    MyBase.New(message)
  End Sub

  Public Sub New(ByVal message As String, ByVal innerException As Exception)
    MyBase.New(message, innerException)
  End Sub

End Class
