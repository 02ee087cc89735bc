' A wizard-style dialog connects to a learning management system and then imports participant
' lists and tests from it or exports a session's results to it. An LMSServiceAdapter, created from
' the combo box selection, holds the credentials and the current step. The form reacts to the
' adapter's events and reads its CurrentStep after each call, keeping one panel visible at a time
' through HidePanels and ShowPanel. Authentication and export run on an LMSWorker with the form
' disabled until WorkCompleted. Import results are left in public fields for the caller to read
' once the form closes.
#Region "Imports"

Imports System.ComponentModel
Imports Turning
Imports Lorvonia.TTSessionLibrary
Imports TorleVia.LMS
Imports TorleVia.LMS.API
Imports TorleVia.LMS.Services
Imports TorleVia.LMS.Services.Accuity
Imports TorleVia.LMS.Services.Igor
Imports TorleVia.Util

#End Region

Friend Class frmNewLMS

    ''' <summary>
    ''' Lets oService_Authenticated re-enter itself on the UI thread through Me.Invoke when the
    ''' adapter raises the event from the worker thread.
    ''' </summary>
    Private Delegate Sub RememberMe()

    ''' <summary>
    ''' Wraps any parameterless method so the Worker base class can run it off the UI thread;
    ''' completion is reported through the WorkCompleted event, which the form handles.
    ''' </summary>
    Public Class LMSWorker
        Inherits Worker

        Public Delegate Sub WorkHandler()
        Protected oWorker As WorkHandler

        ''' <summary>
        ''' Only stores the handler; nothing runs until the caller calls Start on the returned
        ''' worker.
        ''' </summary>
        Public Shared Function DoWork(oHandler As WorkHandler) As LMSWorker
            Dim oRet As New LMSWorker()
            oRet.oWorker = oHandler
            Return oRet
        End Function

        Protected Overrides Sub Work()
            ' Runs on the worker's thread, so the handler passed in must not touch form controls
            ' directly.
            oWorker.Invoke()
        End Sub
    End Class

    ''' <summary>
    ''' The form opens at login-panel size, with the panel at the origin. Back and Cancel are
    ''' brought to the front so they stay above whichever panel ShowPanel later makes visible.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        pnlLogin.Top = 0
        pnlLogin.Left = 0
        ClientSize = pnlLogin.Size

        CenterToParent()

        btnBack.BringToFront()
        btnBack.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom
        btnCancel.BringToFront()
        btnCancel.Anchor = AnchorStyles.Right Or AnchorStyles.Bottom
    End Sub

#Region "Private Variables"

    ''' <summary>
    ''' WithEvents re-wires the Authenticated and DisplayStep handlers each time
    ''' cboLMS_SelectedIndexChanged assigns a new adapter.
    ''' </summary>
    Private WithEvents oService As LMSServiceAdapter
    ''' <summary>
    ''' Replaced for every background call; WithEvents moves the WorkCompleted handler to the new
    ''' instance.
    ''' </summary>
    Private WithEvents oWorker As LMSWorker
    ''' <summary>
    ''' The session the caller has open, set through CurrentSession. oExportSession is what the
    ''' preview shows and what Export hands to the adapter: either this session or a file picked
    ''' with Browse.
    ''' </summary>
    Private oCurrentSession As TTSession
    Private oExportSession As TTSession

#End Region

    ''' <summary>
    ''' Results for the caller. Both import buttons fill these and set Task to ImportTests on
    ''' success, and clear all three on failure.
    ''' </summary>
    Public ParticipantList As TTParticipantList = Nothing
    Public QuestionList As TTSession = Nothing
    Public Property Task As LMSTask = Nothing

#Region "Public Properties"

    Friend Property CurrentSession() As TTSession
        Get
            Return oCurrentSession
        End Get
        Set(ByVal value As TTSession)
            oCurrentSession = value
        End Set
    End Property

#End Region

#Region "Support Functions"

    Private Sub frmLMS_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Drops the shared reference LMSCommon keeps to the open LMS form.
        LMSCommon.m_ofrmLMS = Nothing
    End Sub

    Private Sub frmLMS_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Add LMS List in combobox
        cboLMS.Items.Clear()
        ' The selected item is passed unchanged to LMSServiceAdapter.Create, so these strings must
        ' be names that factory recognises.
        cboLMS.Items.Add("Acuity")
        cboLMS.Items.Add("IGOR")

        ' Remember last logged in LMS selection & credentials
        ' and zap 'em into the form if available
        If Not String.IsNullOrEmpty(Repository.Repository.Settings.SelfPacedLMSName) Then
            ' A saved name is restored only while it is still listed. Setting SelectedItem fires
            ' cboLMS_SelectedIndexChanged, which creates the adapter and prefills the boxes from
            ' it. The saved server and username are written afterwards, so they replace those
            ' defaults, and their TextChanged handlers push them into the adapter.
            If cboLMS.Items.Contains(Repository.Repository.Settings.SelfPacedLMSName) Then
                cboLMS.SelectedItem = Repository.Repository.Settings.SelfPacedLMSName
                Application.DoEvents()
                txtServerName.Text = Repository.Repository.Settings.SelfPacedLMSServer
                txtUname.Text = Repository.Repository.Settings.SelfPacedLMSUsername
                chkRemInfo.Checked = True
            End If
        End If

        ' The login panel is shown whether or not saved values were found.
        DisplayLMSSelection()
    End Sub

    ''' <summary>
    ''' Latest factor the framework applied when scaling the form. It starts at 1,1 for an unscaled
    ''' form, and ShowPanel multiplies its fixed button margins by it.
    ''' </summary>
    Private _scaleFactor As New SizeF(1, 1)

    Protected Overrides Sub ScaleControl(factor As SizeF, specified As BoundsSpecified)
        _scaleFactor = factor
        MyBase.ScaleControl(factor, specified)
    End Sub

    Private Sub HidePanels()
        pnlLogin.Visible = False
        pnlExport.Visible = False
        pnlSelectAction.Visible = False
        pnlselectcourse.Visible = False
        pnlAcuityAssignment.Visible = False
        pnlIgorAssignement.Visible = False

    End Sub

    ''' <summary>
    ''' Moves the panel to the origin, sizes the window to it, and pins Back at bottom-left and
    ''' Cancel at bottom-right with 13 and 18 pixel margins scaled. Example: client height 300,
    ''' button height 23, scale 1.5 gives Top = 300 - 23 - 19.5 = 257.5, stored as 258.
    ''' </summary>
    Private Sub ShowPanel(active As Panel)
        active.Visible = True
        active.Top = 0
        active.Left = 0
        ClientSize = active.Size
        btnBack.Top = ClientRectangle.Height - btnBack.Height - 13 * _scaleFactor.Height
        btnCancel.Top = ClientRectangle.Height - btnCancel.Height - 13 * _scaleFactor.Height
        btnCancel.Left = ClientRectangle.Width - btnCancel.Width - 18 * _scaleFactor.Width
    End Sub

    ''' <summary>
    ''' Maps each adapter step to its panel; Login and SelectLMS share the login panel. SelectCourse
    ''' changes nothing, so the current panel stays.
    ''' </summary>
    Public Sub DisplayStep(oStep As LMSStep)
        Select Case oStep
            Case LMS.API.LMSStep.Login,
                    LMS.API.LMSStep.SelectLMS
                DisplayLMSSelection()
            Case LMS.API.LMSStep.SelectLMSTask
                DisplaySelectTask()
            Case LMS.API.LMSStep.ExportTest
                DisplayExportPreview()
            Case LMS.API.LMSStep.Acuity_SelectTest
                DisplayAcuityAssignment()
            Case LMS.API.LMSStep.Igor_SelectTest
                DisplayIgorAssignment()
            Case LMS.API.LMSStep.TestExported
                ' TestExported logs the export, shows the adapter's ErrorMessage text under a
                ' success title, and closes the form.
                Repository.Analytics.LMSExport(Repository.Analytics.GetLMSType(oService.Name))
                CYVIRO.TTMsgBox.ShowForm(oService.ErrorMessage, MsgBoxStyle.OkOnly, My.Resources.Localization.Success, Nothing, "OK")
                Me.Close()
            Case LMS.API.LMSStep.SelectCourse

        End Select
    End Sub

    Public Sub DisplayLMSSelection()
        HidePanels()
        ShowPanel(pnlLogin)

        btnBack.Visible = False
        ' Enter now triggers Connect; UpdateDefaultButton refreshes the form's default-button
        ' state after AcceptButton changes.
        AcceptButton = btnConnect
        UpdateDefaultButton()
    End Sub

    Public Sub DisplayExportPreview()
        HidePanels()
        ShowPanel(pnlExport)

        btnBack.Visible = True

        ' The current-session option is offered only when the adapter accepts that session;
        ' otherwise Other is checked and the preview stays empty until a file is browsed.
        rdoCurrentSession.Enabled = oService.IsValidSession(oCurrentSession)
        rdoCurrentSession.Checked = rdoCurrentSession.Enabled
        rdoOther.Checked = Not rdoCurrentSession.Checked

        AcceptButton = btnExport
        UpdateDefaultButton()
        ' The CheckedChanged handlers have already set oExportSession, but setting it again here
        ' gives the same result whichever handler fired.
        If rdoCurrentSession.Checked Then
            oExportSession = oCurrentSession
            ShowExportSession()
        Else
            oExportSession = Nothing
            ShowExportSession()
        End If
    End Sub

    Public Sub DisplayAcuityAssignment()
        HidePanels()
        ShowPanel(pnlAcuityAssignment)

        btnBack.Visible = True

        AcceptButton = btnAcuityImport
        UpdateDefaultButton()

        Dim oAccuityService As AccuityServiceAdapter
        ' Casts the base adapter down to the specific adapter type, relying on this panel being
        ' reached from that kind of adapter's step; any other adapter type raises
        ' InvalidCastException here.
        oAccuityService = oService
        AcuityImportControl.Setup(oAccuityService)

    End Sub

    Public Sub DisplayIgorAssignment()
        HidePanels()
        ShowPanel(pnlIgorAssignement)

        btnBack.Visible = True

        AcceptButton = btnIgorImport
        UpdateDefaultButton()

        Dim oIgorService As IgorServiceAdapter
        ' Same down-cast as the other assignment panel, for the second adapter type.
        oIgorService = oService
        IgorImportControl.Setup(oIgorService)

    End Sub

    ''' <summary>
    ''' Shows only the task options the adapter supports, unchecks them, and spaces them evenly in
    ''' the group box. Perform stays disabled until an option becomes checked.
    ''' </summary>
    Public Sub DisplaySelectTask()
        HidePanels()
        ShowPanel(pnlSelectAction)

        btnBack.Visible = True
        btnPerformAction.Enabled = False

        AcceptButton = btnPerformAction
        UpdateDefaultButton()

        Dim lstImportExport As New List(Of RadioButton)

        If oService.SupportsTask(LMSTask.ImportParticipantList) Then
            lstImportExport.Add(rdoImport)
            rdoImport.Visible = True
            rdoImport.Checked = False
        Else
            rdoImport.Visible = False
        End If

        If oService.SupportsTask(LMSTask.ExportGrades) Then
            lstImportExport.Add(rdoExport)
            rdoExport.Visible = True
            rdoExport.Checked = False
        Else
            rdoExport.Visible = False
        End If

        If oService.SupportsTask(LMSTask.ImportTests) Then
            ' The option's label is built from a localized format that includes the adapter's
            ' name.
            rdoSelectAssessment.Text = DisplayString(My.Resources.Localization.ImportPListAndXQList, oService.Name)
            lstImportExport.Add(rdoSelectAssessment)
            rdoSelectAssessment.Visible = True
            rdoSelectAssessment.Checked = False
        Else
            rdoSelectAssessment.Visible = False
        End If

        If oService.SupportsTask(LMSTask.ExportTests) Then
            lstImportExport.Add(rdoExportTest)
            rdoExportTest.Visible = True
            rdoExportTest.Checked = False
        Else
            rdoExportTest.Visible = False
        End If


        ' Figure out button layout
        Dim nLeftoverSpace As Integer
        Dim nPadding As Integer = 10
        ' Uses the first listed button's height for all of them, so at least one task must be
        ' supported. Example: client height 200 and two 24-pixel buttons give (200 - 48) / 3 =
        ' 50.67, stored as 51. The tops come out as 51 and 51 + 24 + 51 = 126.
        nLeftoverSpace = gbSelectAction.ClientSize.Height - lstImportExport(0).Height * lstImportExport.Count
        nLeftoverSpace = nLeftoverSpace / (lstImportExport.Count + 1)
        nPadding = nLeftoverSpace
        For Each btn As RadioButton In lstImportExport
            btn.Top = nPadding
            nPadding = nPadding + btn.Height + nLeftoverSpace

        Next
        ' A lone option is checked automatically, which fires TaskSelected and enables Perform.
        If lstImportExport.Count = 1 Then
            lstImportExport(0).Checked = True
        End If

        pnlSelectAction.Top = 0
        pnlSelectAction.Left = 0
        Me.ClientSize = pnlSelectAction.Size
    End Sub

#End Region

#Region "Control Events"

    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        If oService IsNot Nothing Then
            ' Only the adapter changes step here; the panel switch comes from its DisplayStep
            ' event or a later CurrentStep read.
            oService.StepBack()
        End If
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

#Region "Notifications"

    Private Sub oService_Authenticated() Handles oService.Authenticated
        ' Invoke blocks until the UI-thread call returns, so settings are read from controls only
        ' on the UI thread.
        If Threading.Thread.CurrentThread.IsBackground Then
            Dim oAuthenticatedInvoke As New RememberMe(AddressOf oService_Authenticated)
            Me.Invoke(oAuthenticatedInvoke)
            Return
        End If

        ' These are the values frmLMS_Load restores next time; only the name, server and username
        ' are saved, never the password.
        If chkRemInfo.Checked Then
            ' save what they used to login in the settings so it prepopulates next time this is done.
            Repository.Repository.Settings.SelfPacedLMSName = cboLMS.SelectedItem
            Repository.Repository.Settings.SelfPacedLMSServer = txtServerName.Text
            Repository.Repository.Settings.SelfPacedLMSUsername = txtUname.Text
        Else
            ' clear out what they used to log in so it doesn't prepopulate.
            Repository.Repository.Settings.SelfPacedLMSName = ""
            Repository.Repository.Settings.SelfPacedLMSServer = ""
            Repository.Repository.Settings.SelfPacedLMSUsername = ""
        End If

    End Sub

    Private Sub oService_DisplayStep(CurrentStep As LMSStep) Handles oService.DisplayStep
        ' Steps raised during a worker call are ignored here. oWorker_WorkCompleted displays
        ' CurrentStep once the call ends.
        If Not Threading.Thread.CurrentThread.IsBackground Then
            DisplayStep(CurrentStep)
        End If
    End Sub

#End Region

#Region "Login"

    ''' <summary>
    ''' Controls that must be filled before Connect is enabled; rebuilt on every LMS selection.
    ''' </summary>
    Private ReadOnly oRequired As New List(Of Control)

    ''' <summary>
    ''' Nothing from the adapter marks a field this LMS does not use: it is disabled, blanked and
    ''' not required. RemoveHandler before AddHandler keeps RequiredCheck attached once, however
    ''' often the LMS is reselected.
    ''' </summary>
    Private Sub SetTextBoxValue(oTextBox As TextBox, oValue As String)
        If oValue Is Nothing Then
            oTextBox.Enabled = False
            oTextBox.Text = ""
        Else
            oTextBox.Enabled = True
            oTextBox.Text = oValue
            oRequired.Add(oTextBox)
            RemoveHandler oTextBox.TextChanged, AddressOf RequiredCheck
            AddHandler oTextBox.TextChanged, AddressOf RequiredCheck
        End If
    End Sub

    ''' <summary>
    ''' Connect is enabled only when every required text box has non-blank text and every required
    ''' combo box has a selection; an empty list enables it.
    ''' </summary>
    Private Sub RequiredCheck(sender As Object, e As EventArgs)
        For Each oControl In oRequired
            If TypeOf oControl Is TextBox Then
                If Trim(CType(oControl, TextBox).Text).Length = 0 Then
                    btnConnect.Enabled = False
                    Return
                End If
            ElseIf TypeOf oControl Is ComboBox Then
                If CType(oControl, ComboBox).SelectedIndex = -1 Then
                    btnConnect.Enabled = False
                    Return
                End If
            End If
        Next
        btnConnect.Enabled = True
    End Sub

    Private Sub cboLMS_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboLMS.SelectedIndexChanged
        ' Each selection discards the previous adapter and rebuilds the required list and
        ' prefilled fields from the new one.
        oService = LMSServiceAdapter.Create(cboLMS.SelectedItem)
        If oService IsNot Nothing Then
            oRequired.Clear()

            SetTextBoxValue(txtServerName, oService.URL)
            SetTextBoxValue(txtUname, oService.Username)
            SetTextBoxValue(txtPwd, oService.Password)

            If oService.Institutions.Count = 0 Then
                cboInstitution.Enabled = False
            Else
                cboInstitution.Enabled = True
                cboInstitution.DataSource = oService.Institutions
                cboInstitution.DisplayMember = "Name"
                cboInstitution.ValueMember = "Id"
                ' A single institution is chosen on the adapter automatically; with none, the
                ' combo box stays disabled.
                If oService.Institutions.Count = 1 Then
                    oService.Institution = oService.Institutions(0)
                End If
            End If

            ' Runs once now, because prefilled values may leave a required box empty without any
            ' later text change.
            RequiredCheck(Nothing, Nothing)
        End If

    End Sub

    Private Sub btnConnect_Click(sender As Object, e As EventArgs) Handles btnConnect.Click
        Try
            If Not oService.URL.StartsWith("http://", StringComparison.CurrentCultureIgnoreCase) AndAlso Not oService.URL.StartsWith("https://", StringComparison.CurrentCultureIgnoreCase) Then
                oService.URL = "https://" & oService.URL
            End If
            Dim test = New Uri(oService.URL)
        Catch ex As Exception
            CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.ServerAddressInvalid, MsgBoxStyle.OkOnly, "", Nothing, "OK")
            Exit Sub
        End Try

        ' The form stays disabled while authenticate runs on the worker; oWorker_WorkCompleted
        ' re-enables it.
        Me.Enabled = False
        oWorker = LMSWorker.DoWork(AddressOf oService.authenticate)
        oWorker.Start()
    End Sub

    ''' <summary>
    ''' Shared by authenticate and addResponses. It re-enables the form, shows whatever step the
    ''' adapter reached, then reports ErrorMessage if the call failed.
    ''' </summary>
    Private Sub oWorker_WorkCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles oWorker.WorkCompleted
        Me.Enabled = True
        DisplayStep(oService.CurrentStep)
        If Not oService.Success Then
            CYVIRO.TTMsgBox.ShowForm(oService.ErrorMessage, MsgBoxStyle.OkOnly, My.Resources.Localization._Error, Nothing, "OK")
        End If
    End Sub

#End Region

#Region "Select Action"

    ''' <summary>
    ''' Maps the checked option to a task. StartTask runs on the UI thread, so the resulting step is
    ''' displayed directly.
    ''' </summary>
    Private Sub btnPerformAction_Click(sender As Object, e As EventArgs) Handles btnPerformAction.Click
        Dim oTaskSelected As LMSTask = Nothing
        If rdoImport.Checked Then
            oTaskSelected = LMSTask.ImportParticipantList
        ElseIf rdoExport.Checked Then
            oTaskSelected = LMSTask.ExportGrades
        ElseIf rdoSelectAssessment.Checked Then
            oTaskSelected = LMSTask.ImportTests
        ElseIf rdoExportTest.Checked Then
            oTaskSelected = LMSTask.ExportTests

        End If

        oService.StartTask(oTaskSelected)
        DisplayStep(oService.CurrentStep)
    End Sub

    Private Sub TaskSelected(sender As RadioButton, e As EventArgs) Handles rdoExport.CheckedChanged, rdoImport.CheckedChanged, rdoSelectAssessment.CheckedChanged, rdoExportTest.CheckedChanged
        ' Perform is enabled exactly while the radio button that raised the event is checked.
        If sender.Checked Then
            btnPerformAction.Enabled = True
        Else
            btnPerformAction.Enabled = False
        End If
    End Sub
#End Region

#End Region

#Region "Import (Download)"
    Private Sub AcuityImportControl_DownloadEnded() Handles AcuityImportControl.DownloadEnded
        Me.Enabled = True
    End Sub

    ''' <summary>
    ''' Both download events disable the whole form for the duration of the control's download.
    ''' </summary>
    Private Sub AcuityImportControl_DownloadStarted() Handles AcuityImportControl.DownloadStarted
        Me.Enabled = False
    End Sub

    Private Sub AcuityImportControl_ReadyStateChanged(State As Boolean) Handles AcuityImportControl.ReadyStateChanged
        btnAcuityImport.Enabled = State
    End Sub

#End Region

#Region "Export"

    ''' <summary>
    ''' Browse is usable only in Other mode. Each participant becomes a row with the ID as item text
    ''' and first and last names as sub-items. Export is enabled only when a session is chosen.
    ''' </summary>
    Private Sub ShowExportSession()
        btnBrowse.Enabled = rdoOther.Checked
        lvPreview.Items.Clear()

        If oExportSession IsNot Nothing Then
            lblSession.Text = oExportSession.FileName & vbNewLine & oExportSession.Description
            For Each oRow As TTParticipant In oExportSession.ParticipantList.Participants
                Dim oItem As ListViewItem = lvPreview.Items.Add(oRow.ID, "")
                oItem.SubItems.Add(New ListViewItem.ListViewSubItem(oItem, oRow.FirstName))
                oItem.SubItems.Add(New ListViewItem.ListViewSubItem(oItem, oRow.LastName))
            Next
            btnExport.Enabled = True
        Else
            lblSession.Text = My.Resources.Localization.NoSessionSelected
            btnExport.Enabled = False
        End If
    End Sub

    Private Sub btnBrowse_Click(sender As Object, e As EventArgs) Handles btnBrowse.Click
        Dim oPicker As New OpenFileDialog()

        ' Cleared first, so a cancelled pick or a rejected file leaves no session and Export
        ' disabled.
        oExportSession = Nothing

        oPicker.Filter = "Session File|*.tpzx"
        Dim oResult As DialogResult = oPicker.ShowDialog
        If oResult <> Windows.Forms.DialogResult.Cancel Then
            ' Loads the chosen .tpzx file into the working session path, then keeps it only if the
            ' adapter accepts it.
            Dim oSessionFile As TTSession = Repository.TurningFileIO.LoadSessionFile(oPicker.FileName, Repository.Repository.WorkingSessionPath, Nothing)
            If oService.IsValidSession(oSessionFile) Then
                oExportSession = oSessionFile
            Else

                CYVIRO.TTMsgBox.ShowForm(DisplayString(My.Resources.Localization.SessionNotValidXSession, oService.Name), MsgBoxStyle.OkOnly, My.Resources.Localization.InvalidSession, Nothing, "OK")

            End If
        End If

        ShowExportSession()
    End Sub

    Private Sub rdoOther_CheckedChanged(sender As Object, e As EventArgs) Handles rdoOther.CheckedChanged
        ' Switching to Other drops the session until a file is browsed. The refresh runs in both
        ' directions so Browse enablement follows the option.
        If rdoOther.Checked Then
            oExportSession = Nothing
        End If
        ShowExportSession()
    End Sub

    Private Sub rdoCurrentSession_CheckedChanged(sender As Object, e As EventArgs) Handles rdoCurrentSession.CheckedChanged
        If rdoCurrentSession.Checked Then
            oExportSession = oCurrentSession
            ShowExportSession()
        End If
    End Sub

    Private Sub btnExport_Click(sender As Object, e As EventArgs) Handles btnExport.Click
        Me.Enabled = False
        ' Export proceeds only at the ExportTest step. The session is handed to the adapter and
        ' addResponses runs on the worker; WorkCompleted then shows TestExported, which closes the
        ' form.
        If oService.CurrentStep = LMSStep.ExportTest Then
            oService.Session = oExportSession
            oWorker = LMSWorker.DoWork(AddressOf oService.addResponses)
        Else
            CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.InvalidSelection, MsgBoxStyle.OkOnly, oService.Name, Nothing, "OK")
            Me.Enabled = True
            Exit Sub
        End If
        oWorker.Start()
    End Sub

    Private Sub btnImport_Click(sender As Object, e As EventArgs) Handles btnImport.Click
    End Sub

    Private Sub btnAcuityImport_Click(sender As Object, e As EventArgs) Handles btnAcuityImport.Click
        Me.Enabled = False

        ' CreateTest builds the test from the control's selections; success fills the result
        ' fields and closes, and failure clears them.
        If AcuityImportControl.CreateTest() Then
            ParticipantList = AcuityImportControl.PartList
            QuestionList = AcuityImportControl.Test
            Task = LMSTask.ImportTests
            CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.ImportSuccess, MsgBoxStyle.OkOnly, My.Resources.Localization.Success, Nothing, "OK")

            Me.Close()
        Else
            CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.FailedDownload, MsgBoxStyle.OkOnly, My.Resources.Localization.Failure, Nothing, "OK")
            ParticipantList = Nothing
            QuestionList = Nothing
            Task = Nothing
        End If

        Me.Enabled = True
    End Sub


    Private Sub TaskSelected(sender As Object, e As EventArgs) Handles rdoExport.CheckedChanged, rdoImport.CheckedChanged, rdoSelectAssessment.CheckedChanged, rdoExportTest.CheckedChanged

    End Sub

#End Region

#Region "Credentials TextBox Changed"

    Private Sub txtServerName_TextChanged(sender As Object, e As EventArgs) Handles txtServerName.TextChanged
        ' Every keystroke updates the adapter. Server and username are trimmed, while the password
        ' is kept exactly as typed.
        oService.URL = Trim(txtServerName.Text)
    End Sub

    Private Sub txtUname_TextChanged(sender As Object, e As EventArgs) Handles txtUname.TextChanged
        oService.Username = Trim(txtUname.Text)
    End Sub

    Private Sub txtPwd_TextChanged(sender As Object, e As EventArgs) Handles txtPwd.TextChanged
        oService.Password = txtPwd.Text
    End Sub

#End Region

#Region "Import Igor Functions"

    Private Sub IgorImportControl_DownloadEnded() Handles IgorImportControl.DownloadEnded
        Me.Enabled = True
    End Sub

    Private Sub IgorImportControl_DownloadStarted() Handles IgorImportControl.DownloadStarted
        Me.Enabled = False
    End Sub

    Private Sub IgorImportControl_ReadyStateChanged(State As Boolean) Handles IgorImportControl.ReadyStateChanged
        btnIgorImport.Enabled = State
    End Sub

    Private Sub btnIgorImport_Click(sender As Object, e As EventArgs) Handles btnIgorImport.Click
        Me.Enabled = False

        ' Same flow as the other import button, reading the results from the second import
        ' control.
        If IgorImportControl.CreateTest() Then
            ParticipantList = IgorImportControl.PartList
            QuestionList = IgorImportControl.Test
            Task = LMSTask.ImportTests
            CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.ImportSuccess, MsgBoxStyle.OkOnly, My.Resources.Localization.Success, Nothing, "OK")

            Me.Close()
        Else
            CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.FailedDownload, MsgBoxStyle.OkOnly, My.Resources.Localization.Failure, Nothing, "OK")
            ParticipantList = Nothing
            QuestionList = Nothing
            Task = Nothing
        End If

        Me.Enabled = True
    End Sub


#End Region

End Class
