''' <summary>
''' Nine text positions, each a vertical and horizontal placement.
''' </summary>
Public Enum LabelTextAlignment
    TopLeft
    TopCenter
    TopRight
    MiddleLeft
    MiddleCenter
    MiddleRight
    BottomLeft
    BottomCenter
    BottomRight
End Enum
