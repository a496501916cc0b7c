Imports System.Runtime.InteropServices

''' <summary>
''' A system-wide key combination, known by its name.
''' </summary>
Public Class HotKey

  ''' <summary>
  ''' Win32's MOD_* values, so the integers of the settings' hotkey section pass through as they
  ''' are. For example Control Or Shift is 6.
  ''' </summary>
  Public Enum HotKeyModifiers As Integer
    Alt = 1
    Control = 2
    Shift = 4
    Windows = 8
  End Enum

  Private m_name As String
  Private m_key As Keys
  Private m_modifiers As HotKeyModifiers

  Public ReadOnly Property Name() As String
    Get
      Return m_name
    End Get
  End Property

  Public ReadOnly Property Key() As Keys
    Get
      Return m_key
    End Get
  End Property

  Public ReadOnly Property Modifiers() As HotKeyModifiers
    Get
      Return m_modifiers
    End Get
  End Property

  Public Sub New(ByVal name As String, ByVal key As Keys, ByVal modifiers As HotKeyModifiers)
    m_name = name
    m_key = key
    m_modifiers = modifiers
  End Sub

End Class

''' <summary>
''' The hot keys of one window: adding one registers it with the system under its index + 1 as id,
''' clearing unregisters them all.
''' </summary>
Public Class HotKeyCollection
Inherits CollectionBase

  Private m_owner As HotKeyForm

  Friend Sub New(ByVal owner As HotKeyForm)
    m_owner = owner
  End Sub

  Default Public ReadOnly Property Item(ByVal index As Integer) As HotKey
    Get
      Return DirectCast(List.Item(index), HotKey)
    End Get
  End Property

  Public Sub Add(ByVal hotKey As HotKey)
    List.Add(hotKey)
  End Sub

  Protected Overrides Sub OnInsert(ByVal index As Integer, ByVal value As Object)
    Dim lobj_hotKey As HotKey = DirectCast(value, HotKey)
    If Not HotKeyForm.RegisterHotKey(m_owner.Handle, index + 1, lobj_hotKey.Modifiers, lobj_hotKey.Key And Keys.KeyCode) Then
      Throw New HotKeyAddException(String.Format("The hot key '{0}' could not be registered.", lobj_hotKey.Name))
    End If
  End Sub

  Protected Overrides Sub OnClear()
    For lint_index As Integer = 1 To Count
      HotKeyForm.UnregisterHotKey(m_owner.Handle, lint_index)
    Next
  End Sub

End Class

''' <summary>
''' A form that owns hot keys and raises HotKeyPressed when the system reports one (WM_HOTKEY).
''' </summary>
Public Class HotKeyForm
Inherits Form

  Private Const WM_HOTKEY As Integer = &H312

  <DllImport("user32", SetLastError:=True)> _
  Friend Shared Function RegisterHotKey(ByVal hWnd As IntPtr, ByVal id As Integer, ByVal fsModifiers As Integer, ByVal vk As Integer) As Boolean
  End Function

  <DllImport("user32", SetLastError:=True)> _
  Friend Shared Function UnregisterHotKey(ByVal hWnd As IntPtr, ByVal id As Integer) As Boolean
  End Function

  Private m_hotKeys As HotKeyCollection

  Public Event HotKeyPressed As HotKeyPressedEventHandler

  Public Sub New()
    m_hotKeys = New HotKeyCollection(Me)
  End Sub

  Public ReadOnly Property HotKeys() As HotKeyCollection
    Get
      Return m_hotKeys
    End Get
  End Property

  Protected Overrides Sub WndProc(ByRef m As Message)
    If m.Msg = WM_HOTKEY Then
      Dim lint_index As Integer = m.WParam.ToInt32() - 1
      If lint_index >= 0 And lint_index < m_hotKeys.Count Then
        RaiseEvent HotKeyPressed(Me, New HotKeyPressedEventArgs(m_hotKeys(lint_index)))
      End If
    End If
    MyBase.WndProc(m)
  End Sub

End Class
