' Chat panel view model: one message as the panel lists it.
Imports Lorvonia.TTSessionLibrary

Public Class Message
    Public ReadOnly Property Type As TTMessage.MessageType
    Public ReadOnly Property Text As String
    Public ReadOnly Property SourceDeviceID As String
    Public ReadOnly Property RecipientDeviceID As String
    Public Property TimeStamp As Date = Now

    Public Sub New(ByVal type As TTMessage.MessageType, ByVal text As String, ByVal from As String, ByVal [to] As String)
        Me.Type = type
        Me.Text = If(text, "")
        SourceDeviceID = If(from, "")
        RecipientDeviceID = If([to], "")
    End Sub

    ''' <summary>Join, leave and other participant events, which the panel shows only when asked to.</summary>
    Public ReadOnly Property IsEvent As Boolean
        Get
            Return Type >= TTMessage.MessageType.EVENTS
        End Get
    End Property

    ''' <summary>The sender's name in the list, else its device ID; the presenter's own messages have no device.</summary>
    Public ReadOnly Property From As String
        Get
            If String.IsNullOrEmpty(SourceDeviceID) Then Return My.Resources.Localization.MessageFromPresenter
            Dim sender As Recipient = Recipient.FindRecipient(SourceDeviceID)
            Return If(sender Is Nothing, SourceDeviceID, sender.Name)
        End Get
    End Property
End Class
