' The drawing states of a TTButton.
Public Enum CustomButtonState
    Normal
    Hot
    Pressed
    Focused
    Disabled
End Enum
