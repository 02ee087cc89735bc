''' <summary>Looks of StandardButton, AlertLabel and StandardCheckBox, and the corners DrawingCommon rounds.</summary>
Public Enum TurningButtonStyle
    Normal
    ''' <summary>
    ''' Painted by the system button unless ForceCustomDrawing is set.
    ''' </summary>
    Classic
    Confirm
    Cut
    DarkBlue
    DialogCancel
    [Exit]
    MaterialWithBorder
    Medium
    Navigation
    Neutral
    NoBorder
    OKButton
    OkayButton
    OrangeGhost
    PrimaryButton
    PrimaryDialogButton
    Rounded
    Secondary
    Simple
    Slider
    Style1
    TTStyle
    UseHover
End Enum

Public Enum TurningCheckBoxStyle
    Standard
    Switch
End Enum

Public Enum TurningAlertStyle
    Info
    Success
    [Error]
End Enum

''' <summary>
''' Flags, so values combine: TopLeft Or BottomRight = 9 rounds two opposite corners. DrawingCommon
''' tests each bit on its own.
''' </summary>
<Flags()> Public Enum Corners
    TopLeft = 1
    TopRight = 2
    BottomLeft = 4
    BottomRight = 8
    All = TopLeft Or TopRight Or BottomLeft Or BottomRight
End Enum
