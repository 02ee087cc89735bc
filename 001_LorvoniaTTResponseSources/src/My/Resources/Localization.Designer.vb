Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  Strongly typed access to the part's Localization strings (Localization.resx beside this file).
    '''</summary>
    Friend Class Localization

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Lorvonia.TTResponseSources.Localization", GetType(Localization).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        Friend Shared ReadOnly Property ChannelsX() As String
            Get
                Return ResourceManager.GetString("ChannelsX", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ChannelX() As String
            Get
                Return ResourceManager.GetString("ChannelX", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ConnectionErrorMessage() As String
            Get
                Return ResourceManager.GetString("ConnectionErrorMessage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ConnectionErrorTitle() As String
            Get
                Return ResourceManager.GetString("ConnectionErrorTitle", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DurationFormat() As String
            Get
                Return ResourceManager.GetString("DurationFormat", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImageUploadFailed() As String
            Get
                Return ResourceManager.GetString("ImageUploadFailed", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property InUseIdMessage() As String
            Get
                Return ResourceManager.GetString("InUseIdMessage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property InUseIdTitle() As String
            Get
                Return ResourceManager.GetString("InUseIdTitle", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property InvalidApiAlertMessage() As String
            Get
                Return ResourceManager.GetString("InvalidApiAlertMessage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property InvalidApiAlertTitle() As String
            Get
                Return ResourceManager.GetString("InvalidApiAlertTitle", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property InvalidCredentialsMessage() As String
            Get
                Return ResourceManager.GetString("InvalidCredentialsMessage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property InvalidCredentialsTitle() As String
            Get
                Return ResourceManager.GetString("InvalidCredentialsTitle", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property InvalidIdMessage() As String
            Get
                Return ResourceManager.GetString("InvalidIdMessage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property InvalidIdTitle() As String
            Get
                Return ResourceManager.GetString("InvalidIdTitle", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property IROnly() As String
            Get
                Return ResourceManager.GetString("IROnly", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LicenseExpireMessage() As String
            Get
                Return ResourceManager.GetString("LicenseExpireMessage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LicenseExpireTitle() As String
            Get
                Return ResourceManager.GetString("LicenseExpireTitle", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NoResponseSource() As String
            Get
                Return ResourceManager.GetString("NoResponseSource", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PollingFailed() As String
            Get
                Return ResourceManager.GetString("PollingFailed", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PresenterName() As String
            Get
                Return ResourceManager.GetString("PresenterName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Proxy_MsgTestFailed() As String
            Get
                Return ResourceManager.GetString("Proxy_MsgTestFailed", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Proxy_MsgTestSuccess() As String
            Get
                Return ResourceManager.GetString("Proxy_MsgTestSuccess", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PulseChannel() As String
            Get
                Return ResourceManager.GetString("PulseChannel", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Question() As String
            Get
                Return ResourceManager.GetString("Question", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RandomItem() As String
            Get
                Return ResourceManager.GetString("RandomItem", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RCAWSession() As String
            Get
                Return ResourceManager.GetString("RCAWSession", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RecoveryFailedTitle() As String
            Get
                Return ResourceManager.GetString("RecoveryFailedTitle", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RemotePollConnectionsX() As String
            Get
                Return ResourceManager.GetString("RemotePollConnectionsX", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ReservedIdMessage() As String
            Get
                Return ResourceManager.GetString("ReservedIdMessage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ReservedIdTitle() As String
            Get
                Return ResourceManager.GetString("ReservedIdTitle", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ReserveLimitMessage() As String
            Get
                Return ResourceManager.GetString("ReserveLimitMessage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ReserveLimitTitle() As String
            Get
                Return ResourceManager.GetString("ReserveLimitTitle", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ResponseWare_PollingClosedMessage() As String
            Get
                Return ResourceManager.GetString("ResponseWare_PollingClosedMessage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Retry() As String
            Get
                Return ResourceManager.GetString("Retry", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RWPresentationState() As String
            Get
                Return ResourceManager.GetString("RWPresentationState", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RWSelfPacedState() As String
            Get
                Return ResourceManager.GetString("RWSelfPacedState", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RWW_Disconnect() As String
            Get
                Return ResourceManager.GetString("RWW_Disconnect", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SelfPacedRecoveryQListMismatch() As String
            Get
                Return ResourceManager.GetString("SelfPacedRecoveryQListMismatch", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SelfPacedRecoveryRequirements() As String
            Get
                Return ResourceManager.GetString("SelfPacedRecoveryRequirements", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SelfPacedRecoveryWarning() As String
            Get
                Return ResourceManager.GetString("SelfPacedRecoveryWarning", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ServerErrorMessage() As String
            Get
                Return ResourceManager.GetString("ServerErrorMessage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ServerErrorTitle() As String
            Get
                Return ResourceManager.GetString("ServerErrorTitle", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SessionX() As String
            Get
                Return ResourceManager.GetString("SessionX", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ShutdownPulseClickerMessage() As String
            Get
                Return ResourceManager.GetString("ShutdownPulseClickerMessage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SignalStrength() As String
            Get
                Return ResourceManager.GetString("SignalStrength", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TimeOutMessage() As String
            Get
                Return ResourceManager.GetString("TimeOutMessage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UnavailableIDMessage() As String
            Get
                Return ResourceManager.GetString("UnavailableIDMessage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UnavailableIDTitle() As String
            Get
                Return ResourceManager.GetString("UnavailableIDTitle", resourceCulture)
            End Get
        End Property

    End Class

End Namespace
