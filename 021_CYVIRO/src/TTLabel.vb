' A Label that, when constructed, takes as its fore color the text color TTStyle derives from the
' shared style's form background.
Option Explicit On
Option Infer Off
Public Class TTLabel : Inherits Label
    Dim WithEvents tpStyle As TTStyle = TTStyle.GetInstance()

    Public Sub New()
        InitializeComponent()
        Dim newForeColor As Color = TTStyle.TextColor(tpStyle.FormBackColor)
        If (newForeColor <> Me.ForeColor) Then Me.ForeColor = newForeColor
    End Sub

    Private Sub handleBackColorChanged(newColor As Color) Handles tpStyle.BackColorChanged
        If (TTStyle.TextColor(newColor) <> newColor) Then
        End If
    End Sub

End Class
