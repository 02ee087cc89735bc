Imports Turning
Imports TurningDialogs
Imports TTResponseGrids
Imports Lorvonia.TTSessionLibrary.TTQuestion
Imports System.Windows.Forms

Module ResponseGrids
    Public WithEvents m_oGrid As frmResponseGrid

    Public Sub Initialize()
        m_oGrid = New frmResponseGrid(g_oSettings, frmResponseGrid.TTSettingsType.ShowBar)
        UpdateParticipantList()
    End Sub

    Public Sub UpdateParticipantList()
        ' Initialize must run first: m_oGrid is used here with no Nothing or disposed check.
        m_oGrid.LoadParticipants(m_oSession.ParticipantList)
    End Sub

    Public Sub SetResponseGridType(ByVal newType As TTResponseGrid)

        ' A closed form is disposed, so it is skipped here rather than assigned to.
        If (Not m_oGrid Is Nothing AndAlso Not m_oGrid.IsDisposed) Then
            m_oGrid.ResponseGridType = newType
        End If
    End Sub

    ''' <summary>
    ''' Sets the Response Grid DisplayType to show the specified value
    ''' </summary>
    ''' <param name="oDisplay"></param>
    ''' <remarks>The participant properties of each participant may be changed by calling this function</remarks>
    Private Sub SetDisplayType(ByVal oDisplay As iTTGridSettings.eCellText)

        m_oGrid.SetDisplayType(oDisplay)

    End Sub


    Public Sub ToggleResponseGrid(ByVal newType As TTResponseGrid)
        If Not m_oGrid Is Nothing AndAlso m_oGrid.Visible Then
            HideResponseGrid()
        Else
            ShowResponseGrid(newType)
        End If
    End Sub
    Public Function IsResponseGridVisible() As Boolean
        If (Not IsNothing(m_oGrid) AndAlso Not m_oGrid.IsDisposed AndAlso m_oGrid.Visible) Then
            Return True
        End If

        Return False
    End Function

    Public Sub ShowResponseGrid(ByVal newType As TTResponseGrid)

        'Response Grid is turned off for anonymous sessions.

        If m_oSession.IsAnonymous OrElse m_oSession.CurrentQuestion.Anonymous Then
            HideResponseGrid()
            'this is eseential as at any point in polling the last set scenario can be switched anonymous
            Exit Sub
        End If

        ' NONE hides the grid rather than showing it empty.
        If newType = TTResponseGrid.NONE Then
            HideResponseGrid()
            Exit Sub
        End If

        ' Set only after the anonymous and NONE checks, so it records only requests that actually
        ' show the grid.
        Turning.Repository.Analytics.PollingSession.used_response_grid = True

        If (IsNothing(m_oGrid) OrElse m_oGrid.IsDisposed) Then
            m_oGrid = New frmResponseGrid(g_oSettings, frmResponseGrid.TTSettingsType.ShowBar)
            UpdateParticipantList()
        End If

        ' Make sure the response grid has the current settings. Don't change the position.
        m_oGrid.UpdateSettings()

        m_oGrid.SetDisplayType(g_oSettings.TPCellText)

        ' Set before Show so the grid first appears already in the requested mode.
        m_oGrid.ResponseGridType = newType

        m_oGrid.Show()

        m_oGrid.Visible = True

    End Sub
    Public Sub HideResponseGrid()

        If (Not IsNothing(m_oGrid) AndAlso Not m_oGrid.IsDisposed) Then
            m_oGrid.Visible = False
        End If

    End Sub

    Public Function GetResponseGridType() As TTResponseGrid
        If Not IsNothing(m_oGrid) AndAlso Not m_oGrid.IsDisposed Then
            Return m_oGrid.ResponseGridType
        End If
        ' Without a live grid, this reports NONE, the same value ShowResponseGrid treats as
        ' hidden.
        Return TTResponseGrid.NONE
    End Function

End Module
