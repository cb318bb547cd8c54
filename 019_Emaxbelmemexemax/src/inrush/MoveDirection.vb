' Enumerates four movement directions, left, right, up and down, in the inrush namespace.
Namespace inrush
Public Enum MoveDirection
    Left
    Right
    Up
    Down
End Enum
End Namespace
