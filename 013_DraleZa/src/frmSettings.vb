' Settings dialog that shows one of five section editors, each a user control docked into pnlMain.
' Picking an item in lbxSections maps its index to a SettingSection, swaps the hosted control and
' relabels the restore-current button. The SelectedSection setter goes through the same path by
' changing the list index. Section controls are kept in fields, recreated if disposed, and
' released when the form is disposed. Closing the form saves g_oSettings, and the two restore
' buttons reset either the shown section or all five.
Imports CYVIRO

Public Class frmSettings
    ''' <summary>
    ''' The values 0 to 4 double as lbxSections indexes, so this order must match the list items and
    ''' the Select Case in lbxSections_SelectedIndexChanged.
    ''' </summary>
    Public Enum SettingSection As UInteger
        SOFTWARE
        CONNECTIONS
        POWER_POINT
        ANYWHERE
        SELF_PACED
    End Enum

    Private _currentSection As SettingSection
    Private _isLoaded As Boolean = False

    Private _currentSettings As UserControl = Nothing
    Private _softwareSettings As New TTSoftwareSettings
    Private _connectionSettings As New TTConnectionSettings
    Private _ppSettings As New TTTPSettings
    Private _awSettings As New TTTPAWSettings
    Private _spSettings As New TTTKSettings

    Public Property SelectedSection As SettingSection
        Get
            ' Only DisplaySettings updates this, so it holds the section most recently requested
            ' for display.
            Return _currentSection
        End Get
        Set(value As SettingSection)
            ' Setting the index raises SelectedIndexChanged, which displays the section; ANYWHERE
            ' gives index 3 and the Anywhere panel.
            Me.lbxSections.SelectedIndex = CInt(CUInt(value))
        End Set
    End Property

    ' -------------------------------------------------------------------------
    '                               Form Events
    ' -------------------------------------------------------------------------
    Private Sub frmSettings_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Runs however the form is closed, including through btnClose.
        g_oSettings.Save()
    End Sub

    Private Sub frmSettings_Load(sender As Object, e As EventArgs) Handles Me.Load
        _isLoaded = True
    End Sub

    Private Sub frmSettings_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        ' Section controls outside pnlMain are not disposed with the form, so they are released here.
        For Each ctrl As UserControl In New UserControl() {_softwareSettings, _connectionSettings, _ppSettings, _awSettings, _spSettings}
            If Not IsNothing(ctrl) Then ctrl.Dispose()
        Next
    End Sub

    ' -------------------------------------------------------------------------
    '                               Private Methods
    ' -------------------------------------------------------------------------
    Private Sub DisplaySettings(section As SettingSection)
        ' The current control is removed first, so the panel is left empty if the section is not
        ' matched below; _currentSection is still set to the requested value.
        Me.pnlMain.Controls.Remove(_currentSettings)
        _currentSettings = Nothing
        _currentSection = section

        Select Case section
            Case SettingSection.SOFTWARE
                ' A section's control may already have been disposed, so any section
                ' may need a new instance.
                If IsNothing(_softwareSettings) OrElse _softwareSettings.IsDisposed Then _softwareSettings = New TTSoftwareSettings
                _currentSettings = _softwareSettings
            Case SettingSection.CONNECTIONS
                If (IsNothing(_connectionSettings) OrElse _connectionSettings.IsDisposed) Then _connectionSettings = New TTConnectionSettings
                _currentSettings = _connectionSettings
            Case SettingSection.POWER_POINT
                If (IsNothing(_ppSettings) OrElse _ppSettings.IsDisposed) Then _ppSettings = New TTTPSettings
                _currentSettings = _ppSettings
            Case SettingSection.ANYWHERE
                If (IsNothing(_awSettings) OrElse _awSettings.IsDisposed) Then _awSettings = New TTTPAWSettings
                _currentSettings = _awSettings
            Case SettingSection.SELF_PACED
                If (IsNothing(_spSettings) OrElse _spSettings.IsDisposed) Then _spSettings = New TTTKSettings
                _currentSettings = _spSettings
            ' An unknown value leaves _currentSettings as Nothing, so the method returns at the
            ' check below without hosting anything.
            Case Else

        End Select

        If IsNothing(_currentSettings) Then Return
        _currentSettings.Dock = DockStyle.Fill
        Me.pnlMain.Controls.Add(_currentSettings)

        ' Starting from the control itself and moving forward yields its first child in tab order,
        ' which gets focus; a control with no children gets none.
        Dim nextCntrl = _currentSettings.GetNextControl(_currentSettings, True)
        If Not IsNothing(nextCntrl) Then nextCntrl.Select()
    End Sub

    Private Sub UpdateRestoreButton(ByVal sectionName As String)
        Me.btnRestoreCurrentDefaults.ButtonText = Common.DisplayString(My.Resources.Localization.ResetX, sectionName)
    End Sub

    Private Sub btnRestoreAllDefaults_Click(sender As Object, e As EventArgs) Handles btnRestoreAllDefaults.Click
        ResetDefaults()
    End Sub

    Public Sub ResetDefaults()
        ' Any answer but OK, including closing the prompt, leaves every setting unchanged.
        Dim result = TTMsgBox.ShowForm(My.Resources.Localization.ResetAllPrompt, MsgBoxStyle.OkCancel, My.Resources.Localization.ResetPreferences, Me, My.Resources.Localization.Reset)
        If result <> Windows.Forms.DialogResult.OK Then Exit Sub
        Dim savedSection = Me._currentSection

        ' Showing each section in turn makes every field hold a live instance, recreating any that
        ' were disposed, before RestoreDefaults is called on it below.
        DisplaySettings(SettingSection.SOFTWARE)
        DisplaySettings(SettingSection.CONNECTIONS)
        DisplaySettings(SettingSection.POWER_POINT)
        DisplaySettings(SettingSection.ANYWHERE)
        DisplaySettings(SettingSection.SELF_PACED)

        ' The section the user was on is shown again, so _currentSection ends at the saved value;
        ' DoEvents then lets pending window messages from the swaps run before the resets.
        DisplaySettings(savedSection)
        System.Windows.Forms.Application.DoEvents()

        ' All five controls are reset, not only the one hosted, even though four of them are out
        ' of pnlMain at this point.
        Me._softwareSettings.RestoreDefaults()
        Me._connectionSettings.RestoreDefaults()
        Me._ppSettings.RestoreDefaults()
        Me._awSettings.RestoreDefaults()
        Me._spSettings.RestoreDefaults()
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub lbxSections_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lbxSections.SelectedIndexChanged
        ' Index -1 (no selection) and any index past 4 return without changing the panel or the
        ' button text.
        Select Case Me.lbxSections.SelectedIndex
            Case 0
                DisplaySettings(SettingSection.SOFTWARE)
                UpdateRestoreButton(My.Resources.Localization.Software)
            Case 1
                DisplaySettings(SettingSection.CONNECTIONS)
                UpdateRestoreButton(My.Resources.Localization.Connections)
            Case 2
                DisplaySettings(SettingSection.POWER_POINT)
                ' The PowerPoint and Anywhere labels are literals; the other sections use
                ' localized names.
                UpdateRestoreButton("PowerPoint")
            Case 3
                DisplaySettings(SettingSection.ANYWHERE)
                UpdateRestoreButton("Anywhere")
            Case 4
                DisplaySettings(SettingSection.SELF_PACED)
                UpdateRestoreButton(My.Resources.Localization.SelfPaced)
            Case Else
                Return
        End Select
    End Sub

    Private Sub lbxSections_DrawItem(sender As Object, e As DrawItemEventArgs) Handles lbxSections.DrawItem
        ' A negative index arrives when there is no item to draw, for example with an empty list.
        If e.Index < 0 Then Return
        Dim brsh = New SolidBrush(Me.lbxSections.ForeColor)
        ' Text is inset 8 pixels from the left and 1 from the top, and the StringFormat centres it
        ' vertically in the row.
        Dim rect = New Rectangle(e.Bounds.X + 8, e.Bounds.Y + 1, e.Bounds.Width - 8, e.Bounds.Height - 1)
        Dim sf = New StringFormat
        sf.Alignment = StringAlignment.Near
        sf.LineAlignment = StringAlignment.Center

        e.DrawBackground()
        e.Graphics.DrawString(Me.lbxSections.Items(e.Index).ToString, e.Font, brsh, rect, sf)

        ' The brush and format are created for each item drawn, so they are disposed here each
        ' time.
        brsh.Dispose()
        sf.Dispose()
    End Sub

    Private Sub btnRestoreCurrentDefaults_Click(sender As Object, e As EventArgs) Handles btnRestoreCurrentDefaults.Click
        ' Resets only the section now hosted; the cast requires every section control to implement
        ' iTTSettingsControl.
        CType(_currentSettings, iTTSettingsControl).RestoreDefaults()
    End Sub
End Class
