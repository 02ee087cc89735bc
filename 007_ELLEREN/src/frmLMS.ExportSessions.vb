' Drives the part of the LMS dialog where the user either refreshes the participant list or picks
' sessions and course totals to send as grades to the chosen LMS, plus the select-all and
' import-button logic of the course-import checklist. Choosing the session option lays out the
' session controls according to oDescriptor.ChkOverriding and calls BindSessions. BindSessions
' fills chklstboxexportsession from oCourse.Sessions and pre-checks rows found in
' TTSessionInfo.AllSelected and, with overriding on, in the saved session names. Every change to a
' list's checks goes through one _events helper, which clears the select-all box on any unchecked
' row and recomputes whether the action button is enabled. The export button walks the checked
' rows in list order, builds and sends one payload per row, counts failures and reports them, then
' saves the selection and closes the form.
#Region " Imports "

Imports D2L.Extensibility.AuthSdk
Imports Newtonsoft
Imports Newtonsoft.Json
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml.XPath
Imports Turning
Imports Turning.Repository
Imports Turning.TasksServiceReference
Imports ELLEREN.LMSDescriptor
Imports CYVIRO
Imports TurningControls
Imports TurningControls.TTDataGridView
Imports TurningUI
Imports TurningUI.DataGridView

#End Region


Partial Public Class frmLMS
    Inherits Form

#Region " Declarations "

#Region " For load Export Session "
#End Region

#Region " Load Control Values "
#End Region

#End Region


#Region "rdbSession_CheckedChanged/rdbUpdateList_CheckedChanged"
    ''' <summary>
    ''' Lays out the session-export mode. Without overriding, a label naming the selected LMS sits
    ''' above the group, so the group starts lower (y 100, height 100). With overriding, the label
    ''' is hidden and the group moves up and grows (y 70, height 120). lblNote and the select-all
    ''' box shift by the same amounts so they stay just below the group. All positions are
    ''' design-time values multiplied by _scaleFactor.
    ''' </summary>
    Private Sub rdbSessionCheckedChanged()

        btnUpdateParticipant.Text = My.Resources.Localization.LMS_Export

        If oDescriptor.ChkOverriding = False Then

            lblExportSessionOverridable.Location = New Point(45 * _scaleFactor.Width, 65 * _scaleFactor.Height)
            lblExportSessionOverridable.Size = New Point(400 * _scaleFactor.Width, 35 * _scaleFactor.Height)
            lblExportSessionOverridable.Visible = True
            ' Needs an LMS selected in cboLMS, because SelectedItem.ToString is called on it
            ' directly.
            lblExportSessionOverridable.Text = Language.DisplayString(My.Resources.Localization.SESSION_EXPORT_OVERRIDABLE, cboLMS.SelectedItem.ToString)

            GrpSessionList.Location = New Point(35 * _scaleFactor.Width, 100 * _scaleFactor.Height)
            GrpSessionList.Size = New Point(420 * _scaleFactor.Width, 100 * _scaleFactor.Height)
            GrpSessionList.Visible = True
            GrpSessionList.BringToFront()
            lblNote.Visible = True
            lblNote.BringToFront()
            lblNote.Location = New Point(45 * _scaleFactor.Width, 205 * _scaleFactor.Height)

            chklstboxexportsession.Location = New Point(10 * _scaleFactor.Width, 20 * _scaleFactor.Height)
            chklstboxexportsession.Size = New Point(400 * _scaleFactor.Width, 80 * _scaleFactor.Height)
            chklstboxexportsession.Visible = True
            chklstboxexportsession.BringToFront()

            chksessionselectall.Visible = True
            chksessionselectall.BringToFront()
            chksessionselectall.Location = New Point(45 * _scaleFactor.Width, 225 * _scaleFactor.Height)

        Else
            lblExportSessionOverridable.Visible = False
            GrpSessionList.Location = New Point(35 * _scaleFactor.Width, 70 * _scaleFactor.Height)
            GrpSessionList.Size = New Point(420 * _scaleFactor.Width, 120 * _scaleFactor.Height)
            GrpSessionList.Visible = True
            GrpSessionList.BringToFront()
            lblNote.Visible = True
            lblNote.BringToFront()
            lblNote.Location = New Point(45 * _scaleFactor.Width, 195 * _scaleFactor.Height)

            chklstboxexportsession.Location = New Point(10 * _scaleFactor.Width, 20 * _scaleFactor.Height)
            chklstboxexportsession.Size = New Point(400 * _scaleFactor.Width, 100 * _scaleFactor.Height)
            chklstboxexportsession.Visible = True
            chklstboxexportsession.BringToFront()

            chksessionselectall.Visible = True
            chksessionselectall.BringToFront()
            chksessionselectall.Location = New Point(45 * _scaleFactor.Width, 215 * _scaleFactor.Height)

            ' Hidden here but positioned below the select-all box; whether it shows is decided
            ' afterwards from the checks, when BindSessions calls
            ' EnableDisable_btnUpdateParticipant.
            chkActiveOnly.Visible = False
            chkActiveOnly.BringToFront()
            chkActiveOnly.Location = New Point(45 * _scaleFactor.Width, 230 * _scaleFactor.Height)

        End If
        ' Binding comes after the layout, so the visibility that BindSessions and its helpers set
        ' on chkActiveOnly and the update button is not overwritten by the layout code above.
        BindSessions()
        ' Setting Checked from code raises no Click event, so chksessionselectall_Click does not
        ' run and the checks that BindSessions restored stay in place.
        chksessionselectall.Checked = False
        lblUserMessage.Visible = False
        BtnUpdateCancel.Text = My.Resources.Localization.LMS_Cancel
    End Sub
    ''' <summary>
    ''' CheckedChanged fires both when the button becomes checked and when it is cleared, so this
    ''' runs on either change.
    ''' </summary>
    Private Sub RDBUpdateList_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RDBUpdateList.CheckedChanged
        rdbUpdateListCheckedChanged()
        SetTabPnlUpdateParticipantList()

    End Sub
    ''' <summary>
    ''' Hides and sends back every session-export control so the user message and the update button
    ''' own the panel; the button is enabled here before CheckUpdateParticipatntStatus runs.
    ''' </summary>
    Private Sub rdbUpdateListCheckedChanged()
        btnUpdateParticipant.Text = My.Resources.Localization.LMS_UpdateList
        GrpSessionList.Visible = False
        GrpSessionList.SendToBack()
        lblNote.Visible = False
        chklstboxexportsession.Visible = False
        chklstboxexportsession.SendToBack()
        chksessionselectall.Visible = False
        chksessionselectall.SendToBack()
        lblExportSessionOverridable.Visible = False
        lblExportSessionOverridable.SendToBack()
        chkActiveOnly.Visible = False

        lblUserMessage.Location = New Point(50 * _scaleFactor.Width, 120 * _scaleFactor.Height)
        lblUserMessage.Size = New Point(400 * _scaleFactor.Width, 100 * _scaleFactor.Height)
        lblUserMessage.Visible = True
        btnUpdateParticipant.Enabled = True
        CheckUpdateParticipatntStatus()
    End Sub

#End Region

    ''' <summary>
    ''' Gives chkcourseImport_ChangeFlag a selected index to work on when Space is the first key
    ''' pressed after the list gains focus.
    ''' </summary>
    Private Sub chkCourseImport_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles chkCourseImport.GotFocus
        ' Index 0 exists only when the list has items.
        If chkCourseImport.Items.Count > 0 Then
            chkCourseImport.SelectedIndex = 0
        End If
    End Sub

    Private Sub chkCourseImport_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles chkCourseImport.KeyDown
        ' Space toggles the selected item after this event, so the buttons are set for its checks
        ' as they will be then; other keys leave the checks as they are.
        If e.KeyCode = Keys.Space Then chkcourseImport_ChangeFlag()
        chkCourseImport_events()
        ' The second toggle undoes the first, so the list's own Space handling still flips the
        ' item exactly once. For an unchecked item: it is checked, scanned (btnImport enabled),
        ' unchecked again, and then checked by the list itself.
        If e.KeyCode = Keys.Space Then chkcourseImport_ChangeFlag()

    End Sub
    Private Sub chkCourseImport_MouseDoubleClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles chkCourseImport.MouseDoubleClick

        chkCourseImport_events()

    End Sub
    Private Sub chkCourseImport_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkCourseImport.SelectedIndexChanged
        chkCourseImport_events()
    End Sub

    ''' <summary>
    ''' Makes two passes over the same checks. The first pass only ever clears chkSelectDeselctAll
    ''' and never sets it; the second enables btnImport if any item is checked. On an empty list
    ''' neither loop runs, and both controls keep their state. Example with checks F,T,F: index 0
    ''' disables the button, then index 1 re-enables it and stops, so it ends enabled.
    ''' </summary>
    Private Sub chkCourseImport_events()
        Dim icount As Integer = chkCourseImport.Items.Count

        For index As Integer = 0 To icount - 1
            If chkCourseImport.GetItemChecked(index) = False Then
                chkSelectDeselctAll.Checked = False
                Exit For
            End If
        Next

        For index As Integer = 0 To icount - 1
            If chkCourseImport.GetItemChecked(index) = True Then
                btnImport.Enabled = True
                Exit For
            Else
                btnImport.Enabled = False
            End If
        Next
    End Sub


    ''' <summary>
    ''' Flips the check of the selected item. The index is converted to text and back to an Integer,
    ''' which leaves it unchanged; a SelectedIndex of -1 (nothing selected) makes GetItemChecked
    ''' throw.
    ''' </summary>
    Private Sub chkcourseImport_ChangeFlag()
        If chkCourseImport.GetItemChecked(Convert.ToInt32(chkCourseImport.SelectedIndex.ToString)) Then
            chkCourseImport.SetItemChecked(Convert.ToInt32(chkCourseImport.SelectedIndex.ToString), False)
        ElseIf (chkCourseImport.GetItemChecked(Convert.ToInt32(chkCourseImport.SelectedIndex.ToString)) = False) Then
            chkCourseImport.SetItemChecked(Convert.ToInt32(chkCourseImport.SelectedIndex.ToString), True)
        End If
    End Sub
    ''' <summary>
    ''' Copies the select-all box's new state onto every item, then sets btnImport from that state
    ''' alone. With an empty list the loop is skipped, but the button still follows the box.
    ''' </summary>
    Private Sub chkSelectDeselctAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles chkSelectDeselctAll.Click
        Try
            If chkCourseImport.Items.Count >= 1 Then
                For i As Integer = 0 To chkCourseImport.Items.Count - 1
                    chkCourseImport.SetItemChecked(i, (chkSelectDeselctAll.Checked))
                Next
            End If

            'enable the import button only when everything is selected

            If (chkSelectDeselctAll.Checked) = False Then
                btnImport.Enabled = False

            Else
                btnImport.Enabled = True

            End If

        Catch ex As Exception
            TTMsgBox.ShowForm(ex.Message, MsgBoxStyle.Critical, My.Application.Info.ProductName, Nothing, "OK")
        End Try
    End Sub

#Region "Export Sessions"

    ''' <summary>
    ''' Returns from the export panel to the update panel. Checking RDBSession raises its
    ''' CheckedChanged only if it was not already checked; the tab order is then rebuilt for the
    ''' panel now in front.
    ''' </summary>
    Private Sub btnBackExportSession_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBackExportSession.Click
        Me.Text = My.Resources.Localization.LMS_UpdateWithIntegration
        pnlExportSession.Visible = False
        pnlExportSession.SendToBack()
        PnlUpdateParticipantList.Visible = True
        PnlUpdateParticipantList.BringToFront()

        RDBSession.Checked = True
        SetTabPnlUpdateParticipantList()
    End Sub

    Private Sub btnCancelExportSession_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancelExportSession.Click
        ' On a form shown with ShowDialog, assigning DialogResult closes it and hands Cancel back
        ' to the caller.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Focuses whichever radio button is checked before SetTabOrder runs on the update panel; the
    ''' login panel is hidden first.
    ''' </summary>
    Private Sub SetTabPnlUpdateParticipantList()
        pnlLogin.Hide()
        If RDBUpdateList.Checked = True Then
            RDBUpdateList.Focus()
        End If

        If RDBSession.Checked = True Then
            RDBSession.Focus()
        End If
        SetTabOrder(PnlUpdateParticipantList)
    End Sub

    Private Sub SetTabExportSession()
        SetTabOrder(pnlExportSession)
    End Sub

    ''' <summary>
    ''' Applies the select-all state to every session and total row. The update button is touched
    ''' only while GrpSessionList is visible, which is the export mode; in update-list mode
    ''' rdbUpdateListCheckedChanged sets that button.
    ''' </summary>
    Private Sub chksessionselectall_Click(ByVal sender As Object, ByVal e As EventArgs) Handles chksessionselectall.Click
        Try

            If (chklstboxexportsession.Items.Count >= 1) Then
                For i As Integer = 0 To chklstboxexportsession.Items.Count - 1
                    chklstboxexportsession.SetItemChecked(i, (chksessionselectall.Checked))
                Next
            End If

            If GrpSessionList.Visible Then
                If (chksessionselectall.Checked) = False Then
                    btnUpdateParticipant.Enabled = False
                Else
                    btnUpdateParticipant.Enabled = True
                End If
            End If


        Catch ex As Exception
            TTMsgBox.ShowForm(ex.Message, MsgBoxStyle.Critical, My.Application.Info.ProductName, Nothing, "OK")
        End Try
    End Sub

    Private Sub chklstboxexportsession_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles chklstboxexportsession.KeyPress
        chklstboxexportsession_events()
    End Sub

    Private Sub chklstboxexportsession_MouseDoubleClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles chklstboxexportsession.MouseDoubleClick
        chklstboxexportsession_events()
    End Sub

    Private Sub chklstboxexportsession_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chklstboxexportsession.SelectedIndexChanged
        chklstboxexportsession_events()
    End Sub
    ''' <summary>
    ''' Runs the same scan as chkCourseImport_events: any unchecked row clears the select-all box.
    ''' The update button is recomputed only in export mode, because in update-list mode the group
    ''' is hidden.
    ''' </summary>
    Private Sub chklstboxexportsession_events()
        Dim iCount As Integer = chklstboxexportsession.Items.Count

        For index As Integer = 0 To iCount - 1
            If chklstboxexportsession.GetItemChecked(index) = False Then
                chksessionselectall.Checked = False
                Exit For
            End If
        Next
        If (GrpSessionList.Visible) Then
            EnableDisable_btnUpdateParticipant(iCount)
        End If
    End Sub
    ''' <summary>
    ''' Starts from disabled and hidden, then turns these on from the current checks. For
    ''' Performance Matters, any checked row enables the button and chkActiveOnly stays hidden.
    ''' Otherwise the first checked row enables the button, and the scan continues until it finds a
    ''' checked row of COL_TYPE_SESSION, which shows chkActiveOnly. Example: only the Total Points
    ''' row checked gives an enabled button with chkActiveOnly hidden; checking one session as well
    ''' also shows it.
    ''' </summary>
    Private Sub EnableDisable_btnUpdateParticipant(ByVal count As Integer)
        btnUpdateParticipant.Enabled = False
        chkActiveOnly.Visible = False
        If oDescriptor.LMSDescription = kPerformanceMattersDescription Then
            If chklstboxexportsession.CheckedItems.Count > 0 Then
                btnUpdateParticipant.Enabled = True
                Exit Sub
            End If
        Else
            For i As Integer = 0 To count - 1
                If oDescriptor.LMSDescription <> kPerformanceMattersDescription Then
                    If chklstboxexportsession.GetItemChecked(i) Then
                        btnUpdateParticipant.Enabled = True
                        ' TryCast yields Nothing for anything that is not a CCBoxItem, so this
                        ' relies on BindSessions adding only CCBoxItem rows.
                        If TryCast(chklstboxexportsession.Items(i), CCBoxItem).Value = COL_TYPE_SESSION Then
                            chkActiveOnly.Visible = True
                            Exit For
                        End If
                    End If
                End If

            Next
        End If


    End Sub
    ''' <summary>
    ''' Rebuilds the export list from scratch on each call. Checks therefore come only from
    ''' TTSessionInfo.AllSelected and, with overriding on, from the saved session info, never from
    ''' what was checked before.
    ''' </summary>
    Sub BindSessions()
        Try
            Me.chklstboxexportsession.Items.Clear()

            'bind sessions
            Dim iCount As Integer = 0

            Dim IsAdd As Boolean = False
            Dim BinderInfo As TTSessionInfo = Nothing
            For Each binderData As Lorvonia.TTSessionLibrary.TTSessionMetaData In oCourse.Sessions

                ' Excluded sessions never appear. For Performance Matters, a session is also
                ' dropped when it has no entry in oCourse.Info, is manual, or its file is missing
                ' on disk.
                If Not binderData.IsExcluded Then
                    IsAdd = True

                    If (oDescriptor.LMSDescription = kPerformanceMattersDescription) Then
                        ' BinderInfo is reused below as the For Each variable over
                        ' TTSessionInfo.AllSelected, so once a row is added it no longer holds
                        ' this session's info.
                        BinderInfo = oCourse.Info.Session(binderData.RepositoryGUID)
                        If IsNothing(BinderInfo) Then
                            IsAdd = False
                            Continue For
                        End If
                        If binderData.IsManual OrElse Not File.Exists(BinderInfo.FilePath) Then
                            IsAdd = False
                            Continue For
                        End If
                    End If
                    If IsAdd Then

                        Dim SessionItem As CCBoxItem

                        ' A trailing " *" marks sessions whose UpdateableScores is above zero; for
                        ' example, a session "Quiz 1" with 2 such scores is listed as "Quiz 1 *".
                        If binderData.UpdateableScores > 0 Then
                            SessionItem = New CCBoxItem(binderData.Name & " *", COL_TYPE_SESSION)
                        Else
                            SessionItem = New CCBoxItem(binderData.Name, COL_TYPE_SESSION)
                        End If

                        Dim chkVal As Boolean = False
                        ' Pre-checks the row when its RepositoryGUID equals the RepositoryID of
                        ' any selected session; the first match ends the search.
                        For Each BinderInfo In TTSessionInfo.AllSelected
                            If binderData.RepositoryGUID = BinderInfo.RepositoryID Then
                                chkVal = True
                                Exit For
                            End If
                        Next
                        Me.chklstboxexportsession.Items.Add(
                            SessionItem,
                            chkVal)

                        iCount += 1
                    End If
                End If
            Next
            ' Totals are added only when at least one session row exists, and never for
            ' Performance Matters. They are added as COL_TYPE_NONSESSION and unchecked, so
            ' checking only totals leaves chkActiveOnly hidden.
            If iCount > 0 Then
                If (oDescriptor.LMSDescription <> kPerformanceMattersDescription) Then
                    Dim overallPerformance As New CCBoxItem(Language.DisplayString(My.Resources.Localization.TotalPerformance, My.Application.Info.ProductName), COL_TYPE_NONSESSION)
                    Dim totalParticipation As New CCBoxItem(Language.DisplayString(My.Resources.Localization.TotalParticipation, My.Application.Info.ProductName), COL_TYPE_NONSESSION)
                    Dim totalPoint As New CCBoxItem(Language.DisplayString(My.Resources.Localization.TotalPoints, My.Application.Info.ProductName), COL_TYPE_NONSESSION)

                    chklstboxexportsession.Items.Add(overallPerformance)
                    chklstboxexportsession.Items.Add(totalParticipation)
                    chklstboxexportsession.Items.Add(totalPoint)
                End If
                ' Saved session names are applied only after all rows, totals included, exist.
                ' EnableDisable_btnUpdateParticipant runs last, so the button reflects those
                ' restored checks.
                If oDescriptor.ChkOverriding Then
                    getsessioninfo()
                End If
                EnableDisable_btnUpdateParticipant(chklstboxexportsession.Items.Count)
                chksessionselectall.Enabled = True
            Else
                ' With no eligible sessions there is nothing to export or select, so both controls
                ' are turned off.
                btnUpdateParticipant.Enabled = False
                chksessionselectall.Enabled = False
            End If

        Catch ex As Exception
            TTMsgBox.ShowForm(ex.Message, MsgBoxStyle.Critical, My.Application.Info.ProductName, Nothing, "OK")
        End Try
    End Sub

    ''' <summary>
    ''' Re-checks rows whose text equals a name in the saved comma-separated SessionNames, but only
    ''' when the saved course name matches oCourse.Name ignoring case and surrounding spaces. Names
    ''' are split without trimming: "Quiz 1, Quiz 2" yields " Quiz 2" with a leading space, which
    ''' does not match a row "Quiz 2". Rows are never unchecked here.
    ''' </summary>
    Private Sub getsessioninfo()
        Try
            oSessDescriptor = help.getsessionsvalue

            chkActiveOnly.Visible = False
            If Not oSessDescriptor Is Nothing Then
                If oSessDescriptor.CourseName.ToUpper.Trim.ToString = oCourse.Name.ToUpper.Trim.ToString Then
                    Dim sname() As String
                    sname = oSessDescriptor.SessionNames.Split(","c)
                    Dim iCount As Integer = chklstboxexportsession.Items.Count
                    For i As Integer = 0 To sname.Count - 1
                        ' Set for every name, including the single empty element that Split
                        ' returns for an empty SessionNames string.
                        chkActiveOnly.Visible = True
                        For j As Integer = 0 To iCount - 1

                            If chklstboxexportsession.Items(j).ToString = sname(i).ToString Then

                                chklstboxexportsession.SetItemChecked(j, True)

                            End If
                        Next

                    Next
                End If
            End If
        Catch ex As Exception
            TTMsgBox.ShowForm(ex.Message, MsgBoxStyle.Critical, My.Application.Info.ProductName, Nothing, "OK")
        End Try
    End Sub
    ''' <summary>
    ''' Sends each checked row to the LMS one at a time, in list order. Failures (no payload, or a
    ''' status that is neither success nor permission) are counted, and their row names are joined
    ''' with commas, e.g. "Quiz 1,Quiz 3", for the report after the loop. A missing course link or a
    ''' permission status closes the form at once, after the rows before it have already been sent.
    ''' </summary>
    Private Sub btnExportSession_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnExportSession.Click
        Try
            Dim strGradeStatus As String
            Dim b_todisplay As Boolean = True
            Dim strErrorcourselist As String = ""
            Dim LongDescription As String = ""
            Dim iFailCount As Integer = 0

            If chklstboxexportsession.Items.Count >= 1 Then
                ExportControlsEnableDisable(False)

                ' The license-status and inactive-participant checks apply to every LMS except
                ' Performance Matters; if either fails, the controls and load image are restored
                ' and nothing is sent.
                If (oDescriptor.LMSDescription <> kPerformanceMattersDescription) Then
                    If Not LMSRegServerMerges.UpdateActiveLicenseStatusOnly(oCourse, oDescriptor.LMSUrl) Then
                        ExportControlsEnableDisable(True)
                        loadImage.Location = _standardLoadImageLocation
                        Exit Sub
                    End If
                    If LMSRegServerMerges.CheckUnactive(oCourse.MasterList, True) = False Then
                        ExportControlsEnableDisable(True)
                        loadImage.Location = _standardLoadImageLocation
                        Exit Sub
                    End If
                End If


                For n As Integer = 0 To chklstboxexportsession.Items.Count - 1

                    Dim binderItem As CCBoxItem = TryCast(chklstboxexportsession.Items(n), CCBoxItem)
                    If chklstboxexportsession.GetItemChecked(n) Then
                        ' The course must be linked, meaning the part of LMSSource before the
                        ' first "¶" must not be empty. The check runs on the first checked row, so
                        ' the form closes before that row is exported.
                        If Split(oCourse.LMSSource, "¶")(0) = "" Then
                            TTMsgBox.ShowForm(My.Resources.Localization.NO_COURSE, MsgBoxStyle.Critical, My.Application.Info.ProductName, Nothing, "OK")
                            Me.Close()
                            Exit Sub
                        End If
                        ' A new list is made for each row, so values gathered while building one
                        ' payload never reach another row's UpdateGradeUploads; the Performance
                        ' Matters builder is not given it.
                        Dim sorted_datas As New SortedList(Of String, Double)
                        ' JSON takes precedence over the per-LMS XML builders whenever the service
                        ' asks for it; otherwise Sakai and Performance Matters have their own XML,
                        ' and every other system shares the generic builder.
                        If (objILMSService.UseJsonData = True) Then
                            LongDescription = Create_ExportSessionJsonData(binderItem, sorted_datas)
                        Else
                            If oDescriptor.LMSDescription = "Sakai" Then
                                LongDescription = Create_ExportSessionXmlData_Sakai(binderItem, sorted_datas)
                            ElseIf oDescriptor.LMSDescription = kPerformanceMattersDescription Then
                                LongDescription = Create_ExportSessionXmlData_PerformanceMatters(binderItem)
                            Else
                                LongDescription = Create_ExportSessionXmlData_New(binderItem, sorted_datas)
                            End If
                        End If

                        ' A Nothing payload counts as a failure without contacting the LMS.
                        If (LongDescription Is Nothing) Then
                            b_todisplay = False
                            iFailCount += 1
                            If strErrorcourselist = "" Then
                                strErrorcourselist = binderItem.Name
                            Else
                                strErrorcourselist = strErrorcourselist & "," & binderItem.Name
                            End If
                        Else
                            strGradeStatus = ExportSessionToLMS(oDescriptor, LongDescription)
                            ' "0" is the only success status, and only then are uploads recorded
                            ' and the export logged.
                            If strGradeStatus = "0" Then
                                ' All Good
                                UpdateGradeUploads(binderItem, sorted_datas)
                                Analytics.LMSExport(Analytics.GetLMSType(UCase(Me.cboLMS.Text)))

                            Else
                                ' These three statuses lead to the no-permission message and close
                                ' the form, skipping the summary below and the saving of session
                                ' info.
                                If strGradeStatus = "EG1002" Or strGradeStatus = "EG300" Or strGradeStatus = "5003" Then
                                    TTMsgBox.ShowForm(Language.DisplayString(My.Resources.Localization.NO_PERMISSION_FOR_EXPORT, cboLMS.SelectedItem.ToString), MsgBoxStyle.Information, My.Application.Info.ProductName, Nothing, "OK")
                                    Me.Close()
                                    Exit Sub
                                Else
                                    b_todisplay = False
                                    iFailCount += 1
                                    If strErrorcourselist = "" Then
                                        strErrorcourselist = binderItem.Name
                                    Else
                                        strErrorcourselist = strErrorcourselist & "," & binderItem.Name
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next

                ' The load image is hidden and returned to its standard position before any
                ' summary message appears.
                loadImage.Visible = False
                loadImage.Location = _standardLoadImageLocation

                Dim num_errorcourse As Integer = 0

                ' b_todisplay stays True only when no row failed.
                If b_todisplay = True Then

                    TTMsgBox.ShowForm(Language.DisplayString(My.Resources.Localization.EXPORT_SESSION_SUCCESSFUL, My.Application.Info.ProductName, CStr(chkExportSessioncount), cboLMS.SelectedItem.ToString), MsgBoxStyle.Information, My.Application.Info.ProductName, Nothing, "OK")
                    ExportControlsEnableDisable(True)
                Else
                    If strErrorcourselist <> "" Then

                        ' The failure count is the number of items that failed to export.
                        num_errorcourse = iFailCount
                    End If

                    ' Compares failures with chkExportSessioncount. When they are equal, the
                    ' generic failure message is shown; otherwise the partial message gives the
                    ' difference and the failed names, e.g. a count of 3 with one failure reports
                    ' 2 sent.
                    If num_errorcourse = chkExportSessioncount Then
                        TTMsgBox.ShowForm(My.Resources.Localization.LMSServices_UnableToExport, MsgBoxStyle.Information, My.Application.Info.ProductName, Nothing, "OK")
                    Else
                        TTMsgBox.ShowForm(Language.DisplayString(My.Resources.Localization.EXPORT_SESSION_SUCCESSFUL_EXCEPT, My.Application.Info.ProductName, CStr(chkExportSessioncount - num_errorcourse), cboLMS.SelectedItem.ToString, strErrorcourselist), MsgBoxStyle.Information, My.Application.Info.ProductName, Nothing, "OK")
                    End If
                End If

                If oDescriptor.LMSDescription = "Canvas" Then
                    ' The Canvas delay notice appears unless the failure count equals
                    ' chkExportSessioncount.
                    If b_todisplay = True OrElse (b_todisplay = False AndAlso num_errorcourse <> chkExportSessioncount) Then
                        TTMsgBox.ShowForm(My.Resources.Localization.CANVAS_DELAY_NOTIFICATION, MsgBoxStyle.Information, My.Application.Info.ProductName, Nothing, "OK")
                    End If
                End If

                ExportControlsEnableDisable(True)
                ' Reached only when the loop ends normally; the early exits above close the form
                ' without saving.
                help.SaveExportSessionInfo(oCourse.Name.ToString.Trim(), str_sessions.ToString.Trim())
                Me.Close()
            End If

        Catch ex As Exception
            ' Any exception while building, sending or reporting lands here; the controls are
            ' re-enabled and the form is left open.
            TTExceptionForm.DisplayError(ex, ex.Message, Nothing)
            ExportControlsEnableDisable(True)
            loadImage.Location = _standardLoadImageLocation
        End Try
    End Sub

    Public Shared Function isEmail(ByVal inputEmail As String) As Boolean
        ' The "."c is concatenated into the string, so that part of the pattern reads as an
        ' escaped dot after each domain label.
        Dim strRegex As String = "^([a-zA-Z0-9_\-\.]+)@((\[[0-9]{1,3}\.[0-9]{1,3}\.[0-9]{1,3}\.)|(([a-zA-Z0-9\-]+\" + "."c + ")+))([a-zA-Z]{2,4}|[0-9]{1,3})(\]?)$"
        Dim re As New Regex(strRegex)
        If re.IsMatch(inputEmail) Then
            Return True
        Else
            Return False
        End If
    End Function
#End Region

#Region " Helper Variables "
#End Region


End Class
