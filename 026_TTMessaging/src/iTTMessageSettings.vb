''' <summary>
''' Declares message-view settings for column width, zoom and participant-event visibility, plus
''' calls to save and reload a form's location.
''' </summary>
Public Interface iTTMessageSettings

    Property RecipientColumnWidth() As Integer
    Property ZoomLevel() As Double
    Property ShowParticipantEvents() As Boolean
    Sub SaveFormLocation(ByVal oForm As System.Windows.Forms.Form)
    Sub LoadFormLocation(ByVal oForm As System.Windows.Forms.Form)

End Interface
