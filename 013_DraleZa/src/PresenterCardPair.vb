' Shows and edits the device id of the paired presenter card, along with the current RF receiver
' channels, and stores the id in g_oSettings.PresentationCardPairedDeviceId. The constructor loads
' the stored id and lists the channels. PairNewPresenterCard takes a newly detected id and enables
' Pair. Pair or Clear writes the setting through SaveChanges and then closes, while Cancel closes
' without writing. While the form is open it can be reached through m_ofrmPresenterCardPair, which
' the constructor sets and FormClosing resets to Nothing.
Imports Lorvonia.TTResponseSources
Imports System.Windows.Forms

Public Class PresenterCardPair

    Private Shared kEmptyDeviceID As Object = My.Resources.Localization.BracketedNone
    Private Shared kEmptyChannels As Object = My.Resources.Localization.BracketedNone

    ''' <summary>
    ''' The raw id that Pair saves. It comes from the settings in the constructor and is replaced by
    ''' PairNewPresenterCard.
    ''' </summary>
    Public sCurrentDeviceId As String = ""

    Public Sub New()

        InitializeComponent()

        Dim sDeviceId As String = g_oSettings.PresentationCardPairedDeviceId
        sCurrentDeviceId = sDeviceId
        If (sDeviceId Is String.Empty) Then
            sDeviceId = kEmptyDeviceID
        End If

        GetChannels()

        Me.lblPresCardPairDeviceId.Text = sDeviceId

        ' Pair stays disabled until a real id is present. Older settings may hold the
        ' placeholder text for a cleared pairing, so that text is checked as well.
        If sCurrentDeviceId Is String.Empty OrElse sCurrentDeviceId = kEmptyDeviceID Then
            btnPresPair.Enabled = False
        End If
        m_ofrmPresenterCardPair = Me
    End Sub

#Region "CardPair Utility Methods"
    Public Sub GetChannels()
        Dim sChannels As String = ""

        Dim oTPReceiverInfo As TPReceiverInfo
        If Not m_oResponseSource Is Nothing Then
            If m_oResponseSource.ChannelManager.RFReceivers.Count > 0 Then
                For i = 0 To m_oResponseSource.ChannelManager.RFReceivers.Count - 1
                    oTPReceiverInfo = m_oResponseSource.ChannelManager.RFReceivers(i)
                    sChannels = sChannels & oTPReceiverInfo.Channel & ", "
                Next
                ' Each channel is followed by ", ", so the last two characters are trimmed:
                ' channels 3 and 7 build "3, 7, " and end as "3, 7". This only runs when at least
                ' one receiver was appended.
                sChannels = sChannels.Substring(0, sChannels.Length - 2)
            End If
        End If

        ' With no response source, or with no receivers, the string stays empty and the
        ' placeholder is shown.
        If sChannels Is String.Empty Then
            sChannels = kEmptyChannels
        End If

        Me.lblPresCardPairCurChanValue.Text = sChannels
    End Sub

    Public Sub PairNewPresenterCard(ByRef sNewDeviceId As String)
        ' An empty id is ignored, so the current pairing and the enabled state of Pair stay as
        ' they were.
        If sNewDeviceId Is String.Empty Then
            Return
        End If

        Me.lblPresCardPairDeviceId.Text = sNewDeviceId
        sCurrentDeviceId = sNewDeviceId

        Me.btnPresPair.Enabled = True

    End Sub
#End Region

#Region "Event Handlers"
    Private Sub btnPresPairCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPresPairCancel.Click
        Me.Close()
    End Sub

    Private Sub btnClearPairedDevice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearPairedDevice.Click
        Me.lblPresCardPairDeviceId.Text = kEmptyDeviceID
        ' An empty string is saved; the placeholder text is only shown in the label.
        SaveChanges(String.Empty)
        Me.Close()
    End Sub

    Private Sub btnPresPair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPresPair.Click
        SaveChanges(sCurrentDeviceId)
        Me.Close()
    End Sub

    Private Sub SaveChanges(ByRef sDeviceId As String)
        g_oSettings.PresentationCardPairedDeviceId = sDeviceId
    End Sub


    Private Sub PresenterCardPair_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        m_ofrmPresenterCardPair = Nothing
    End Sub

#End Region
End Class
