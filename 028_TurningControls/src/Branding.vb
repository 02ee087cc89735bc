''' <summary>The program's brand colours and button text layout; UseNewUI False gives classic system-drawn buttons.</summary>
Public NotInheritable Class Branding
    Public Shared UseNewUI As Boolean = True
    Public Shared ReadOnly Primary As Color = Color.FromArgb(0, 114, 198)
    Public Shared ReadOnly DeepPrimary As Color = Color.FromArgb(0, 84, 147)
    Public Shared ReadOnly DarkGrey As Color = Color.FromArgb(150, 150, 150)
    Public Shared ReadOnly ButtonStringFormat As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center, .Trimming = StringTrimming.EllipsisCharacter}
End Class
