''' <summary>
''' Horizontal scroll direction as a signed step: left -1, right +1, none 0.
''' </summary>
Public Enum Direction As Integer
    E_LEFT = -1
    E_RIGHT = 1
    E_NONE = 0
End Enum
