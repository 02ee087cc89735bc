' Settings contract for the controller: extends the response-source settings with participant-list
' enforcement, invalid-response notification, iPad presenter and Bonjour options, and a default
' bullet style.
Imports Lorvonia.TTSessionLibrary
Imports Lorvonia.TTResponseSources

Public Interface ITTControllerSettings
    Inherits ITTResponseSourceSettings

    Property EnforceParticipantList() As Boolean
    Property InvalidResponseNotification() As Boolean
    Property EnableiPadPresenter() As Boolean
    Property IpadPresenterPort() As Integer
    Property BonjourName() As String
    Property BonjourInstalled() As Boolean
    Property DefaultBulletStyle() As TTBulletStyle

End Interface
