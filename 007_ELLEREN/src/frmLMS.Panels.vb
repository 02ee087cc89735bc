' Drives a multi-panel wizard dialog for connecting to a learning management system, picking
' courses to import participant lists, updating a course's participants, and choosing sessions to
' export. The LMS combo list is filled from descriptors parsed from an XML settings file, and
' changing its selection sets the form-level descriptor and service adapter that the login, course
' and export steps later read. Three login styles are handled by name: the "Web Registration
' Tool", SSO-capable adapters together with "Brightspace" and "Canvas" (server field only), and
' every other LMS (server, user name and password). Back navigation funnels through
' Btnback_method, which hides whichever panel is showing and restores the login screen. Shared
' flags such as flagUpdate, checkauthentication and updateWorking carry state between these
' handlers.
#Region "Imports"
Imports ELLEREN.My.Resources
Imports ELLEREN.LMS.Services
Imports Newtonsoft.Json
Imports System.Xml.Linq
Imports System.Linq
Imports CYVIRO
Imports Lorvonia.TTSessionLibrary
Imports Turning.Repository
#End Region

Partial Public Class frmLMS
    Inherits System.Windows.Forms.Form


#Region "Methods"

    ''' <summary>
    ''' Courses are fetched first because coursecount is only known after BindCourse; with zero
    ''' courses BindCourse has already returned the user to the login screen, so nothing here runs.
    ''' </summary>
    Sub ShowImportPanel()

        BindCourse()
        If coursecount <> 0 Then
            ' Brightspace and Canvas log in through the alternate panel, so that is the one hidden
            ' for them; every other LMS hides the standard login panel.
            If cboLMS.SelectedItem.ToString() <> "Brightspace" AndAlso cboLMS.SelectedItem.ToString() <> "Canvas" Then
                pnlLogin.Hide()
            Else
                pnlAltLogin.Hide()
            End If


            pnlselectcourse.BringToFront()
            Me.Text = Localization.LMS_ImportParticipantList
            ' Positions and sizes are design-time pixel values multiplied by the DPI scale factor,
            ' e.g. a width factor of 1.5 gives an x offset of 18 and a panel width of 732.
            pnlselectcourse.Location = New Point(CInt(12 * _scaleFactor.Width), CInt(12 * _scaleFactor.Height))
            pnlselectcourse.Size = New Drawing.Point(CInt(488 * _scaleFactor.Width), CInt(320 * _scaleFactor.Height))
            Me.AcceptButton = Me.btnImport
            pnlselectcourse.Visible = True
            pnlAltLogin.Visible = False
            ' Import stays disabled until a course is checked, and the select-all box starts
            ' unchecked to match the freshly cleared course list.
            btnImport.Enabled = False
            BtnImportCancel.Visible = True
            btnImport.Visible = True
            btnImportback.Visible = True
            chkSelectDeselctAll.Checked = False
            settaborder(pnlselectcourse)

        End If
    End Sub

    Private Sub BindLMS()
        Try

            ' Index 0 of the combo is the placeholder prompt, so combo index i maps to arrlst(i -
            ' 1); the loop below keeps that offset.
            arrlst = XmlPars.XmlParseforLMS(help.GetXMlPathforLMSSetting(), help) 'Arraylist for storing XmlparseLMS informatio
            cboLMS.Items.Add(Localization.LMS_PleaseSelectLMS) 'Added item to combo
            For index = 1 To arrlst.Count
                Dim oLmsDescriptor As New LMSDescriptor.LMSDescriptor
                oLmsDescriptor = CType(arrlst.Item(index - 1), LMSDescriptor.LMSDescriptor)
                cboLMS.Items.Add(oLmsDescriptor.LmsName) 'Pull data from LMSPath and add here
            Next
            cboLMS.SelectedIndex = 0
        Catch ExeLms As LMSException
            TTMsgBox.ShowForm(ExeLms.Message, MsgBoxStyle.Critical, My.Application.Info.ProductName, Nothing, "OK")
            Return

        End Try
    End Sub
    ''' <summary>
    ''' When the alternate login panel is hidden it is pinned to the top-left corner so the resize
    ''' does not move or stretch it; the form is resized only when the requested size differs from
    ''' the remembered one.
    ''' </summary>
    Public Sub ChangeSize(ByVal newSize As Drawing.Size)
        If Not pnlAltLogin.Visible Then
            pnlAltLogin.Anchor = AnchorStyles.Left Or AnchorStyles.Top
        End If
        If _rememberedSize <> newSize Then
            Me.Size = newSize
        End If
    End Sub
    ''' <summary>
    ''' Returns the form to its remembered size and fixed dialog border before it closes or goes
    ''' back.
    ''' </summary>
    Public Sub RestoreSize()
        pnlAltLogin.Anchor = AnchorStyles.Left Or AnchorStyles.Top
        Me.Size = _rememberedSize
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
    End Sub

#End Region


#Region "Events"

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click, btnaltloginCancel.Click
        RestoreSize()
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Index 0 is the placeholder, so only a real LMS selection loads a descriptor and adapter; the
    ''' placeholder branch disables and clears the login fields.
    ''' </summary>
    Private Sub cboLMS_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboLMS.SelectedIndexChanged
        selectedLms = cboLMS.SelectedItem.ToString

        Try
            If cboLMS.SelectedIndex <> 0 Then

                If cboLMS.SelectedItem.ToString <> "Web Registration Tool" Then 'LMS dropdown is not web registration tool
                    ' The descriptor list must hold exactly one entry with the chosen name,
                    ' because Single throws otherwise and only LMSException is caught here.
                    oDescriptor = arrlst.Cast(Of LMSDescriptor.LMSDescriptor).Where(Function(d) d.LmsName.Equals(cboLMS.SelectedItem.ToString)).Single()
                    Dim IntegrationType As String = arrlst.Cast(Of LMSDescriptor.LMSDescriptor).Where(Function(d) d.LmsName.Equals(cboLMS.SelectedItem.ToString)).Single().LMSService
                    objILMSService = objLMSMangerClass.GetLMSAdapter(cboLMS.SelectedItem.ToString)
                    ' A descriptor with no service name is treated as not integrated; resetting
                    ' the index to 0 re-raises this event, which then takes the placeholder branch
                    ' and clears the fields.
                    If IntegrationType = "" Or String.IsNullOrEmpty(IntegrationType) Then
                        TTMsgBox.ShowForm(Localization.LMS_NOT_INTEGRATED, MsgBoxStyle.Exclamation, My.Application.Info.ProductName, Nothing, "OK")
                        cboLMS.SelectedIndex = 0
                        Return
                    End If
                    ' SSO adapters and Brightspace/Canvas need only a server address, so they use
                    ' the _WRT variants that disable the user name and password boxes.
                    If objILMSService.UseSSOLogin Then
                        EnableConnect_WRT()
                        ResetControls_WRT()

                    ElseIf (cboLMS.SelectedItem.ToString() = "Brightspace" Or cboLMS.SelectedItem.ToString() = "Canvas") Then
                        EnableConnect_WRT()
                        ResetControls_WRT()
                    Else
                        EnableConnect()
                        ResetControls()
                        If cboLMS.SelectedItem.ToString() = "Performance Matters" Then
                            txtServerName.Text = "https://api.performancematters.com"
                        End If
                    End If

                Else

                    ' The Web Registration Tool gets a fixed server address; ResetControls_WRT
                    ' keeps it because that method clears the server field only for Brightspace
                    ' and Canvas.
                    Me.txtServerName.Text = "http://registration.example/".ToString
                    EnableConnect_WRT()
                    ResetControls_WRT()
                End If
                ' A new LMS choice starts with no finished update, so the update button is
                ' re-enabled and the cancel button reads Cancel.
                flagUpdate = False
                CheckUpdateParticipatntStatus()
            Else

                txtServerName.Enabled = False
                txtUname.Enabled = False
                txtPwd.Enabled = False

                txtServerName.Text = ""
                txtUname.Text = ""
                txtPwd.Text = ""
            End If
        Catch ExeLms As LMSException
            TTMsgBox.ShowForm(ExeLms.Message, MsgBoxStyle.Critical, My.Application.Info.ProductName, Nothing, "OK")
            Return
        End Try
    End Sub

    ''' <summary>
    ''' flagUpdate true means an update just succeeded: the update button is disabled, the cancel
    ''' button becomes Close, and the course's last LMS update time is stamped with the current
    ''' time.
    ''' </summary>
    Private Sub CheckUpdateParticipatntStatus()
        If flagUpdate = True Then
            btnUpdateParticipant.Enabled = False
            BtnUpdateCancel.Text = Localization.LMS_Close
            oCourse.LastLmsUpdate = DateTime.Now
        Else
            btnUpdateParticipant.Enabled = True
            BtnUpdateCancel.Text = Localization.LMS_Cancel
        End If
    End Sub

    ''' <summary>
    ''' Re-evaluates the Connect button on every edit of the three login fields, routing to the same
    ''' server-only or full-credential rule used when the LMS was chosen.
    ''' </summary>
    Private Sub ControlsTextChanged(sender As Object, e As EventArgs) Handles txtServerName.TextChanged, txtUname.TextChanged, txtPwd.TextChanged

        'code updated to handle web reg tool implementation
        If cboLMS.SelectedItem.ToString <> "Web Registration Tool" Then 'LMS dropdown is not web registration tool
            If (cboLMS.SelectedItem.ToString() = "Brightspace" Or cboLMS.SelectedItem.ToString() = "Canvas") OrElse (objILMSService IsNot Nothing AndAlso objILMSService.UseSSOLogin) Then
                EnableConnect_WRT()
            Else
                EnableConnect()
            End If
        Else
            EnableConnect()
        End If
    End Sub

    ''' <summary>
    ''' In VB a string compared to Nothing is compared as an empty string, so each test is true only
    ''' for non-empty text; the Web Registration Tool needs only a server, every other LMS needs all
    ''' three fields.
    ''' </summary>
    Private Sub EnableConnect()
        If cboLMS.SelectedIndex > 0 Then
            If cboLMS.SelectedItem.ToString = "Web Registration Tool" Then
                btnConnect.Enabled = (txtServerName.Text <> Nothing)
            Else
                btnConnect.Enabled = (txtUname.Text <> Nothing AndAlso txtPwd.Text <> Nothing AndAlso txtServerName.Text <> Nothing)
            End If

        Else
            btnConnect.Enabled = False
        End If

    End Sub
    ''' <summary>
    ''' Server-only rule: Connect is enabled when an LMS other than the placeholder is selected and
    ''' the server field has text.
    ''' </summary>
    Private Sub EnableConnect_WRT()
        If cboLMS.SelectedIndex > 0 Then
            btnConnect.Enabled = (txtServerName.Text <> Nothing)
        Else
            btnConnect.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Full-credential reset: clears the fields and the institution list and enables every login
    ''' input.
    ''' </summary>
    Private Sub ResetControls()
        txtServerName.Text = ""
        txtServerName.Enabled = True
        txtUname.Text = ""
        txtPwd.Text = ""
        cboInstitution.Items.Clear()
        txtUname.Enabled = True
        txtPwd.Enabled = True
        chkRemInfo.Enabled = True
    End Sub

    ''' <summary>
    ''' Server-only reset: credentials are cleared and locked, while the server address is kept
    ''' unless the LMS is Brightspace or Canvas.
    ''' </summary>
    Private Sub ResetControls_WRT()
        txtUname.Text = ""
        txtPwd.Text = ""
        If cboLMS.SelectedItem.ToString() = "Brightspace" Or cboLMS.SelectedItem.ToString() = "Canvas" Then
            txtServerName.Text = ""
        End If
        cboInstitution.Items.Clear()
        txtUname.Enabled = False
        txtPwd.Enabled = False
        txtServerName.Enabled = True
        chkRemInfo.Enabled = True
    End Sub

    ''' <summary>
    ''' Restores remembered login details; the local oDescriptor shadows the form-level field, so
    ''' the form's current descriptor is not changed here.
    ''' </summary>
    Private Sub GetUserInfo()
        Try
            Dim oDescriptor As LMSDescriptor.LMSDescriptor = New LMSDescriptor.LMSDescriptor()
            oDescriptor = help.GetUserInfo()
            If oDescriptor IsNot Nothing Then
                Try
                    txtServerName.Enabled = True
                    txtUname.Enabled = True
                    txtPwd.Enabled = True

                    If oDescriptor.ChkRemInfo = True Then

                        ' Selecting the LMS first lets its SelectedIndexChanged handler reset the
                        ' fields before the remembered user name, institution and server address
                        ' are written below.
                        cboLMS.SelectedItem = oDescriptor.LmsName
                        If oDescriptor.LmsName = "Web Registration Tool" Then
                            txtUname.Text = ""
                        Else
                            ' Only non-SSO-style LMSs restore a user name; Connect stays disabled
                            ' for them until the password is typed, while Brightspace and Canvas
                            ' can connect at once.
                            If Not oDescriptor.LmsName = "Brightspace" And Not oDescriptor.LmsName = "Canvas" Then

                                txtUname.Text = oDescriptor.UserName
                                Me.btnConnect.Enabled = False
                            Else
                                txtUname.Text = ""
                                Me.btnConnect.Enabled = True
                            End If
                        End If

                        cboInstitution.Items.Add(oDescriptor.InstitutionName)
                        cboInstitution.SelectedItem = oDescriptor.InstitutionName

                        ' The Web Registration Tool never restores as remembered: the checkbox is
                        ' cleared and all inputs and Connect are locked.
                        If oDescriptor.LmsName = "Web Registration Tool" Then
                            chkRemInfo.Checked = False
                            txtServerName.Enabled = False
                            txtUname.Enabled = False
                            txtPwd.Enabled = False
                            btnConnect.Enabled = False
                        Else
                            txtServerName.Text = oDescriptor.LMSUrl
                            chkRemInfo.Checked = True
                        End If


                    Else
                        ' Without remembered info, or with none stored, every login input is
                        ' disabled until an LMS is picked.
                        chkRemInfo.Checked = False
                        txtServerName.Enabled = False
                        txtUname.Enabled = False
                        txtPwd.Enabled = False
                        btnConnect.Enabled = False
                    End If
                Catch exLMS As LMSException
                    cboLMS.SelectedIndex = -1 'no item selected 
                End Try
            Else
                chkRemInfo.Checked = False
                txtServerName.Enabled = False
                txtUname.Enabled = False
                txtPwd.Enabled = False
                btnConnect.Enabled = False
            End If
        Catch excp As LMSException
            TTMsgBox.ShowForm(excp.Message, MsgBoxStyle.Critical, My.Application.Info.ProductName, Nothing, "OK")
            Return
        End Try
    End Sub
    ''' <summary>
    ''' Any exception from the adapter is logged and treated the same as an empty course list, and
    ''' coursecount becomes 0 in both cases; this value is what ShowImportPanel checks.
    ''' </summary>
    Public Sub BindCourse()
        Dim lstCourse As List(Of ILMSCourse)
        Try
            lstCourse = objILMSService.GetCourse(oDescriptor, cboInstitution.SelectedItem.ToString())
        Catch ex As Exception
            TTLog.LogMessage(TTLog.LogEventType.Error, ex.Message, ex.StackTrace)
            lstCourse = Nothing
        End Try
        chkCourseImport.Items.Clear()
        If lstCourse IsNot Nothing Then
            coursecount = lstCourse.Count
            If lstCourse.Count > 0 Then
                For index = 1 To lstCourse.Count
                    Dim objCourse As ILMSCourse = lstCourse(index - 1)
                    ' Each entry shows the course name and carries the course id for the later
                    ' import.
                    Dim item As CCBoxItem = New CCBoxItem(objCourse.Name, objCourse.Id)
                    chkCourseImport.Items.Add(item)
                Next
            Else
                ' No courses sends the user back to login, clears the password and requires a
                ' fresh authentication before Connect can be used again.
                Btnback_method()
                BrowserToLogin()
                TTMsgBox.ShowForm(Localization.NO_COURSES, MsgBoxStyle.Critical, My.Application.Info.ProductName, Nothing, "OK")
                btnConnect.Enabled = False
                checkauthentication = False
                txtPwd.Text = ""
            End If

        Else
            coursecount = 0
            Btnback_method()
            BrowserToLogin()
            TTMsgBox.ShowForm(Localization.NO_COURSES, MsgBoxStyle.Critical, My.Application.Info.ProductName, Nothing, "OK")
            btnConnect.Enabled = False
            checkauthentication = False
            txtPwd.Text = ""
        End If
    End Sub
    Private Sub BtnBack_Click(sender As Object, e As EventArgs) Handles btnImportback.Click, BtnBack.Click, btnaltloginback.Click
        RestoreSize()
        Btnback_method()
    End Sub

    ''' <summary>
    ''' Strips the folder and extension, e.g. "C:\lists\class.txt" gives "class"; a name with no dot
    ''' makes Remove throw on index -1, and the catch then returns the input unchanged.
    ''' </summary>
    Private Function GetPListNameFromFilename(sFilename As String) As String
        Dim sName As String = sFilename
        Try
            sName = sName.Substring(sName.LastIndexOf("\") + 1)
            sName = sName.Remove(sName.LastIndexOf("."))
        Catch
            Return sFilename
        End Try
        Return sName
    End Function

    ''' <summary>
    ''' The panel checks run in order: the first block hides btnImport, so when the update panel was
    ''' showing the import block is skipped.
    ''' </summary>
    Private Sub Btnback_method()
        Try
            If btnUpdateParticipant.Visible = True Then
                btnConnect.Visible = True
                BtnBack.Visible = False
                loadImage.Visible = False
                txtPwd.Text = ""
                btnUpdateParticipant.Visible = False
                btnImport.Visible = False
                Me.AcceptButton = Me.btnConnect
                PnlUpdateParticipantList.Visible = False
                pnlLogin.Visible = True
                pnlLogin.BringToFront()

            End If

            If btnImport.Visible = True Then
                btnConnect.Visible = True
                BtnBack.Visible = False
                loadImage.Visible = False
                txtPwd.Text = ""
                btnUpdateParticipant.Visible = False
                btnImport.Visible = False
                Me.AcceptButton = Me.btnConnect
                pnlselectcourse.Visible = False
                pnlLogin.Visible = True
                pnlLogin.BringToFront()
            End If
            ' The alternate login panel is dropped and the standard login panel is brought back to
            ' the front.
            If pnlAltLogin.Visible = True Then  'for simplysign alternate login
                pnlAltLogin.Visible = False
                pnlAltLogin.SendToBack()
                loadImage.Visible = False
                txtPwd.Text = ""
                Me.AcceptButton = Me.btnConnect
                pnlLogin.Visible = True
                pnlLogin.BringToFront()
            End If

            ' Whatever panel was left, authentication state is cleared and Connect is disabled, so
            ' the user must reconnect.
            flagUpdate = False
            CheckUpdateParticipatntStatus()
            EnableDisableControlsWhilelogin(True)
            Me.Text = Localization.LMS_ConnectToIntegration
            checkauthentication = False
            _flag_d2l_auth = False
            btnConnect.Enabled = False

            'code updated to handle web reg tool implementation
            If cboLMS.SelectedItem.ToString = "Web Registration Tool" Then
                ResetControls_WRT()
                EnableConnect_WRT()
            ElseIf (cboLMS.SelectedItem.ToString() = "Brightspace" Or cboLMS.SelectedItem.ToString() = "Canvas") OrElse (objILMSService IsNot Nothing AndAlso objILMSService.UseSSOLogin) Then
                pnlAltLogin.Hide()
                EnableConnect_WRT()
                txtUname.Enabled = False
                txtPwd.Enabled = False
            End If
            SetLogInScreenTabIndex()
        Catch ex As Exception
            TTMsgBox.ShowForm(ex.Message, MsgBoxStyle.Critical, My.Application.Info.ProductName, Nothing, "OK")
            Return
        End Try

    End Sub
    ''' <summary>
    ''' Fixed tab order for the login panel, reapplied after each return to it.
    ''' </summary>
    Private Sub SetLogInScreenTabIndex()
        cboLMS.TabIndex = 1
        txtServerName.TabIndex = 2
        txtUname.TabIndex = 3
        txtPwd.TabIndex = 4
        chkRemInfo.TabIndex = 5
        btnConnect.TabIndex = 6
        btnCancel.TabIndex = 7
    End Sub

    ''' <summary>
    ''' Zero updates uses its own message instead of a formatted count; the update is also reported
    ''' to analytics under the upper-cased LMS name.
    ''' </summary>
    Private Sub DisplayUpdateSuccess(updatedCount As Integer)
        If updatedCount = 0 Then
            lblUserMessage.Text = Localization.Update_Participant_Success_NoUpdate
        Else
            lblUserMessage.Text = Language.DisplayString(Localization.Update_Participant_Success, updatedCount)
        End If
        Global.Turning.Repository.Analytics.LMSUpdate(Analytics.GetLMSType(UCase(Me.cboLMS.Text)))
    End Sub

    Private Sub btnUpdateParticipant_Click(sender As Object, e As EventArgs) Handles btnUpdateParticipant.Click
        Dim uCount As Integer = 0
        ' disable button click in case double clicked -> gnerates mulitple threads which causes issues when uploading sessions
        If updateWorking = True Then Return
        updateWorking = True
        If RDBUpdateList.Checked Then
            If cboLMS.SelectedItem.ToString() <> "Web Registration Tool" Then
                selected_institute = cboInstitution.SelectedItem.ToString()
                If (UpdateParticipant(oCourse.LMSSource, oCourse.Name, selected_institute.ToString(), uCount) = True) Then
                    DisplayUpdateSuccess(uCount)
                    flagUpdate = True
                    CheckUpdateParticipatntStatus()
                    BtnUpdateCancel.Select()
                Else
                    lblUserMessage.Text = Localization.Update_Participant_Fail
                End If
            Else
                ' The participant list string is built before the count check; with no unassigned
                ' participants nothing is sent and a zero-update success is shown.
                Dim sAddList As String = WRT.WRT_ServiceAdapter.CreatePartListWRT(oCourse)
                If oCourse.Unassigned.Count = 0 Then
                    DisplayUpdateSuccess(0)
                ElseIf (UpdateParticipantWRT(sAddList, oCourse, uCount) = True) Then
                    DisplayUpdateSuccess(uCount)
                    flagUpdate = True
                    CheckUpdateParticipatntStatus()
                Else
                    lblUserMessage.Text = Localization.Update_Participant_Fail
                End If
            End If

            lblUserMessage.TextAlign = ContentAlignment.TopCenter
        End If
        ' The export branch counts checked sessions and joins their names with commas, e.g.
        ' checked items A and C give "A,C" and a count of 2.
        If RDBSession.Checked Then
            PnlUpdateParticipantList.Visible = False
            PnlUpdateParticipantList.SendToBack()
            pnlExportSession.Visible = True
            pnlExportSession.BringToFront()
            pnlExportSession.Location = New Point(CInt(12 * _scaleFactor.Width), 0)
            Me.Text = Localization.ExportToIntegration
            chkExportSessioncount = 0 'intialize session count
            Dim uCheckCountSession As Integer = chklstboxexportsession.Items.Count
            ' Test selection and the per-session info grid appear only for the Performance Matters
            ' description; otherwise the message label is moved up to fill the space.
            If oDescriptor.LMSDescription <> kPerformanceMattersDescription Then
                btnSelectTest.Visible = False
            Else
                btnSelectTest.Visible = True
            End If
            str_sessions = ""
            For index = 0 To uCheckCountSession - 1
                If chklstboxexportsession.GetItemChecked(index) Then
                    chkExportSessioncount = chkExportSessioncount + 1
                    If str_sessions = "" Then
                        str_sessions = chklstboxexportsession.Items(index).ToString
                    Else
                        str_sessions = str_sessions & "," & chklstboxexportsession.Items(index).ToString
                    End If
                End If
            Next
            lblExportSessionMessage.Text = (Language.DisplayString(Localization.SESSION_EXPORT_MESSAGE, My.Application.Info.ProductName, chkExportSessioncount, cboLMS.SelectedItem.ToString))
            If oDescriptor.LMSDescription = kPerformanceMattersDescription Then
                ToggleAdditionalExportInfo(True)
            Else
                lblExportSessionMessage.Location = New Point(CInt(8 * _scaleFactor.Width), CInt(90 * _scaleFactor.Height))
                ToggleAdditionalExportInfo(False)
            End If
            SetTabExportSession()

        End If
        updateWorking = False
    End Sub

    ''' <summary>
    ''' Shows or hides the extra export grid and moves the three export buttons to the low or high
    ''' row so they stay below whatever is visible.
    ''' </summary>
    Private Sub ToggleAdditionalExportInfo(display As Boolean)
        If display Then
            pnlAdditionalExportInfo.Visible = True
            PopulateExportInfoGrid()
            btnBackExportSession.Top = lowExportButtons
            btnCancelExportSession.Top = lowExportButtons
            btnExportSession.Top = lowExportButtons
        Else
            pnlAdditionalExportInfo.Visible = False
            btnBackExportSession.Top = highExportButtons
            btnCancelExportSession.Top = highExportButtons
            btnExportSession.Top = highExportButtons
        End If
    End Sub
    Private Sub PopulateExportInfoGrid()
        dgvExportInfo.Rows.Clear()

        Dim sessionMeta As TTSessionMetaData = Nothing
        Dim session As TTSession = Nothing
        Dim sessionname As String = Nothing
        Dim totalQues As Integer = 0
        Dim totalParticipant As Integer = 0

        ' Each checked session is matched by name to the first course metadata entry, then its
        ' session is looked up by repository GUID; unmatched items add no row.
        For Each item As CCBoxItem In chklstboxexportsession.CheckedItems
            sessionname = item.Name
            sessionMeta = Nothing
            session = Nothing

            For Each meta As TTSessionMetaData In oCourse.Sessions
                If meta.Name = sessionname Then
                    sessionMeta = meta
                    Exit For
                End If
            Next
            If Not IsNothing(sessionMeta) Then
                Dim courseInfo = oCourse.Info.Session(sessionMeta.RepositoryGUID)
                If Not IsNothing(courseInfo) Then
                    session = courseInfo.Session
                End If

            End If
            If Not IsNothing(session) Then
                totalQues = 0
                For Each ques As TTQuestion In session.Questions
                    If (IsValidPMQuestion(ques)) Then totalQues += 1
                Next
                totalParticipant = 0
                For Each participant As TTParticipant In session.Participants
                    If (IsValidPMParticipant(participant)) Then totalParticipant += 1
                Next

                'add row with valid number of questions and participants
                dgvExportInfo.ColumnHeadersDefaultCellStyle.Font = New Font(dgvExportInfo.ColumnHeadersDefaultCellStyle.Font, FontStyle.Regular)
                ' Every found session gets a row, but only rows with at least one valid question
                ' and one valid participant carry the session in Tag, e.g. a session with 5 valid
                ' questions and 0 participants shows a row with no session attached.
                Dim rowIndex = dgvExportInfo.Rows.Add(sessionname, totalQues, totalParticipant, "")
                If totalQues > 0 AndAlso totalParticipant > 0 Then
                    dgvExportInfo.Rows(rowIndex).Tag = session
                End If
            End If
        Next
        ' Called with Nothing arguments to refresh whatever the selection handler derives from the
        ' rebuilt rows.
        dgvExportInfo_SelectionChanged(Nothing, Nothing)
    End Sub

    Private Sub btnImport_Click(sender As Object, e As EventArgs) Handles btnImport.Click

        ' The import runs only when at least one course is checked; the Back button is shown in
        ' both cases.
        CoursesCheckedCount = chkCourseImport.CheckedItems.Count

        If CoursesCheckedCount <> 0 Then
            ImportParticipantList()
        Else
            TTMsgBox.ShowForm(Localization.NO_COURSE_SELECTED, MsgBoxStyle.Critical, My.Application.Info.ProductName, Nothing, "OK")
        End If
        BtnBack.Visible = True
    End Sub

    Private Sub BtnImportCancel_Click(sender As Object, e As EventArgs) Handles BtnImportCancel.Click

        Me.DialogResult = Windows.Forms.DialogResult.Cancel

    End Sub

    Private Sub BtnUpdateCancel_Click(sender As Object, e As EventArgs) Handles BtnUpdateCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Forwards the radio change to rdbSessionCheckedChanged.
    ''' </summary>
    Private Sub RDBSession_CheckedChanged(sender As Object, e As EventArgs) Handles RDBSession.CheckedChanged
        rdbSessionCheckedChanged()
    End Sub

#End Region

End Class
