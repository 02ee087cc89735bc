''' <summary>
''' Lets the user pick one of three timer modes (a duration in hours and minutes, an end time later
''' today, or no timer) and saves the choice into shared settings only when Set is pressed. The
''' constructor copies the shared oTestDuration and oTestEndTime into working fields and checks a
''' radio button from them. Load then checks a radio again, from m_LocalSettings if bTimerSet is
''' true and otherwise from g_oSettings. Each radio handler clears the other mode's working value
''' and enables only its own inputs, so after a handler runs at most one working value is
''' non-default. btnSet writes the working values back to the shared fields and m_LocalSettings,
''' while Cancel leaves them untouched.
''' </summary>
Public Class frmTimer

    Private oTempDuration As TimeSpan
    Private oTempEndTime As Date

    Private bUserCommitted As Boolean = False

    Public Sub New()
        InitializeComponent()

        ' Setup Allowed Dates
        dtTime.MinDate = Now()
        ' The picker accepts only times from construction until 23:59:59 today. Assigning a value
        ' outside that range throws, which ToggleEndTimeEnabled catches.
        dtTime.MaxDate = New Date(Now.Year, Now.Month, Now.Day, 23, 59, 59)

        oTempDuration = oTestDuration
        oTempEndTime = oTestEndTime

        SetFormText()
        SetControls()
    End Sub

    Private Sub SetFormText()
        Me.Text = AKNAME
        gbSetTimer.Text = My.Resources.Localization.SetTimer
        rdoDuration.Text = My.Resources.Localization.Duration
        rdoEndTime.Text = My.Resources.Localization.EndTime
        rdoNoTimer.Text = My.Resources.Localization.NoTimer
        lblHours.Text = My.Resources.Localization.Hours
        lblMinutes.Text = My.Resources.Localization.Minutes
        btnCancel.Text = My.Resources.Localization.btnCancel
        btnSet.Text = My.Resources.Localization.SetText
    End Sub

    ' Set the controls according to the timer setting
    Private Sub SetControls()
        If oTempDuration <> New TimeSpan Then
            rdoDuration.Checked = True
        ElseIf oTempEndTime <> #12:00:00 AM# Then
            rdoEndTime.Checked = True
        Else
            rdoNoTimer.Checked = True
        End If
    End Sub

    Public ReadOnly Property UserCommitted As Boolean
        Get
            Return bUserCommitted
        End Get
    End Property

    Private Sub btnSet_Click(sender As Object, e As EventArgs) Handles btnSet.Click
        ' Val gives 0 for empty boxes. A 0:00 duration equals New TimeSpan, which SetControls
        ' reads as unset, so it is saved as no timer.
        If rdoDuration.Checked AndAlso New TimeSpan(CInt(Val(txtHours.Text)), CInt(Val(txtMinutes.Text)), 0) <> New TimeSpan Then
            oTempDuration = New TimeSpan(CInt(Val(txtHours.Text)), CInt(Val(txtMinutes.Text)), 0)
            m_LocalSettings.TimeLimit = 1
            ' TimeSpan normalises its parts, so an entry of 0 h 90 min is stored here as Hours 1
            ' and Minutes 30.
            m_LocalSettings.Hours = oTempDuration.Hours
            m_LocalSettings.Minutes = oTempDuration.Minutes
            bTimerSet = True
        ElseIf rdoEndTime.Checked Then
            oTempEndTime = dtTime.Value
            m_LocalSettings.TimeLimit = 2
            bTimerSet = True
        Else
            oTempDuration = New TimeSpan
            oTempEndTime = Nothing
            m_LocalSettings.TimeLimit = 0
            bTimerSet = False
        End If

        ' The shared fields change only here, so Cancel discards every edit made in the dialog.
        oTestDuration = oTempDuration
        oTestEndTime = oTempEndTime

        ' EndTime is written in every branch. After the duration or no-timer path it holds
        ' Nothing, because those paths clear the working end time.
        m_LocalSettings.EndTime = oTempEndTime

        ' Callers read UserCommitted to tell Set apart from Cancel or closing the window, both of
        ' which leave it False.
        bUserCommitted = True

        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub ToggleDurationEnabled(Enable As Boolean)
        lblMinutes.Enabled = Enable
        lblHours.Enabled = Enable
        txtMinutes.Enabled = Enable
        txtHours.Enabled = Enable


        If Enable Then
            ' Shows the working duration, which rdoDuration_CheckedChanged has already filled from
            ' g_oSettings when it was zero.
            txtHours.Text = CStr(oTempDuration.Hours)
            txtMinutes.Text = CStr(oTempDuration.Minutes)
        End If

    End Sub

    Private Sub ToggleEndTimeEnabled(Enable As Boolean)
        dtTime.Enabled = Enable

        ' Need to trap for errors
        If Enable Then
            Try
                dtTime.Value = oTempEndTime
            Catch Ex As Exception
                ' Checking this radio raises rdoNoTimer_CheckedChanged, which clears both working
                ' values and disables all inputs.
                rdoNoTimer.Checked = True
            End Try
        End If
    End Sub

    Private Sub rdoDuration_CheckedChanged(sender As Object, e As EventArgs) Handles rdoDuration.CheckedChanged
        ' CheckedChanged also fires when a radio becomes unchecked because another in the group
        ' was picked, hence the test on Checked in each handler.
        If rdoDuration.Checked Then
            If oTempDuration = New TimeSpan Then
                oTempDuration = New TimeSpan(g_oSettings.TKHours, g_oSettings.TKMinutes, 0)
            End If
            oTempEndTime = Nothing

            ToggleDurationEnabled(True)
            ToggleEndTimeEnabled(False)
        End If
    End Sub

    Private Sub rdoEndTime_CheckedChanged(sender As Object, e As EventArgs) Handles rdoEndTime.CheckedChanged
        If rdoEndTime.Checked Then
            oTempDuration = New TimeSpan
            If oTempEndTime = Nothing Then
                Try
                    ' Dropping the milliseconds and adding one second puts the value after
                    ' MinDate, which was taken from Now earlier. At 23:59:59 the result passes
                    ' MaxDate, so the assignment in ToggleEndTimeEnabled throws and the dialog
                    ' falls back to no timer.
                    oTempEndTime = New Date(Now.Year, Now.Month, Now.Day, Now.Hour, Now.Minute, Now.Second)
                    oTempEndTime = oTempEndTime.AddSeconds(1)
                Catch ex As Exception
                    oTempEndTime = dtTime.MinDate
                End Try
            End If

            ToggleDurationEnabled(False)
            ToggleEndTimeEnabled(True)
        End If
    End Sub

    Private Sub rdoNoTimer_CheckedChanged(sender As Object, e As EventArgs) Handles rdoNoTimer.CheckedChanged
        If rdoNoTimer.Checked Then
            oTempDuration = New TimeSpan
            oTempEndTime = Nothing

            ToggleDurationEnabled(False)
            ToggleEndTimeEnabled(False)
        End If
    End Sub

    Private Sub frmTimer_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
    End Sub

    ' Determine which Timer to set
    Private Sub frmTimer_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' Load runs after the constructor, so its selection overrides SetControls. Checking a
        ' radio that is already checked raises no CheckedChanged, so the text set here stays.
        ' Checking a different radio lets ToggleDurationEnabled replace the text with the working
        ' duration. A TimeLimit outside the three cases keeps the constructor's choice.
        If bTimerSet Then
            txtHours.Text = CStr(m_LocalSettings.Hours)
            txtMinutes.Text = CStr(m_LocalSettings.Minutes)

            Select Case m_LocalSettings.TimeLimit
                Case ITTTKSettings.TimeLimit.NONE : rdoNoTimer.Checked = True
                Case ITTTKSettings.TimeLimit.DURATION : rdoDuration.Checked = True
                Case ITTTKSettings.TimeLimit.END_TIME : rdoEndTime.Checked = True
            End Select
        Else
            txtHours.Text = CStr(g_oSettings.TKHours)
            txtMinutes.Text = CStr(g_oSettings.TKMinutes)

            Select Case g_oSettings.TKTimeLimit
                Case ITTTKSettings.TimeLimit.NONE : rdoNoTimer.Checked = True
                Case ITTTKSettings.TimeLimit.DURATION : rdoDuration.Checked = True
                Case ITTTKSettings.TimeLimit.END_TIME : rdoEndTime.Checked = True
            End Select
        End If

    End Sub

End Class
