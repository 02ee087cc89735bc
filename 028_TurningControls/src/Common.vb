''' <summary>Shared image effects.</summary>
Public NotInheritable Class Common
    ''' <summary>Halves red, green and blue, keeping alpha: a picture drawn through it comes out darker.</summary>
    Public Shared ReadOnly DarkenMatrix As New Imaging.ColorMatrix(New Single()() {
        New Single() {0.5F, 0, 0, 0, 0}, New Single() {0, 0.5F, 0, 0, 0}, New Single() {0, 0, 0.5F, 0, 0},
        New Single() {0, 0, 0, 1, 0}, New Single() {0, 0, 0, 0, 1}})
End Class
