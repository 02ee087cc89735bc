' What 003's messaging bridge (compiled into this part, see the project) reads from its host's show bar.
Imports Lorvonia.TTSessionLibrary

Friend Module TPShowBar
    ''' <summary>The participant list the session started with (TKShowBar.Show sets it).</summary>
    Friend ReadOnly Property m_oParticipantList As TTParticipantList
        Get
            Return ControlModule.m_ParticipantList
        End Get
    End Property
End Module
