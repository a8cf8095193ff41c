''' <summary>
''' The way a dragged tile moves.
''' </summary>
Public Enum Direction
    Up
    Down
    Left
    Right
End Enum
