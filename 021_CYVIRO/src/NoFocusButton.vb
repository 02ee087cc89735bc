''' <summary>
''' Flat, borderless button that never draws focus cues, since ShowFocusCues always returns False.
''' </summary>
Public Class NoFocusButton
  Inherits System.Windows.Forms.Button

  Public Sub New()
    MyBase.New()
    Me.FlatAppearance.BorderSize = 0
    Me.FlatStyle = Windows.Forms.FlatStyle.Flat
  End Sub

  Protected Overrides ReadOnly Property ShowFocusCues() As Boolean
    Get
      Return False
    End Get
  End Property
End Class
