' Entry points for the add-in's menu and ribbon actions. Most of them build a pipe message, show
' it through frmTPActivity.ShowPhoenixForm and then apply what comes back, such as reloaded
' settings, course data or opened presentations. Others open a local dialog and insert slides from
' the user's choices. The standards flow runs in order: BuildQuestionListForStandards copies the
' editable questions into a session, DisplayStandards sends it out and loads the returned session,
' and SaveStandards writes only the changed questions back to their slides.
Option Explicit On

Imports System.IO
Imports Microsoft.Office
Imports Microsoft.Office.Interop
Imports Turning.TTNamedPipe
Imports TTMessage = Turning.TTNamedPipe.TTMessage
Imports Turning.TTNamedPipe.Messages
Imports Lorvonia.TTSessionLibrary
Imports PPTAddin.ParticpantListUtilities
Imports Turning.TTUserControls.DockPanel
Imports CYVIRO.TTMsgBox
Imports CYVIRO.frmProgress
Imports Turning.TTUserControls

Module PowerPointInterface

    ''' <summary>
    ''' Asks for the list of previously polled files and reopens each one. It then takes the
    ''' participant list type and name from the reply and refreshes the ribbon and course
    ''' information.
    ''' </summary>
    Public Sub ContinueSession()
        Dim oMessage As TTMessage
        Dim oNewMessage As TTMessage

        oMessage = g_oPipeClient.CreateMessage(ClientMessages.INF_GetPolledFileList)
        PrepPolledPresentations(oMessage)

        oNewMessage = frmTPActivity.ShowPhoenixForm(oMessage, True)
        If oNewMessage.Value("Files").Length > 0 Then
            'AddPolledPresentation will only not be called if the activity is not successful, ShowPhoenixForm handles this
            Dim oPresentation As Microsoft.Office.Interop.PowerPoint.Presentation
            ' The reply lists files separated by CR-LF. Each file is tried on its own, so a
            ' failure on one does not stop the rest.
            Dim files() As String = Split(oNewMessage.Value("Files"), vbCrLf)
            For Each sFile As String In files
                oPresentation = Nothing
                Try
                    sFile = LCase(sFile)
                    ' Names are lower-cased before matching extensions. A .ppt file is opened on
                    ' any version, but .pptx and .pptm files only on versions after
                    ' POWERPOINT2003.
                    If sFile.EndsWith(".ppt") Then
                        If PPApp.Presentations.Count = 0 AndAlso PowerPointVersion = POWERPOINT2003 Then
                            'this is here solely to fix a PPT2003 bug where opening a second PPT the client
                            'gets a com excpt and stops responding
                            PPApp.Presentations.Add(Microsoft.Office.Core.MsoTriState.msoTrue)
                            PPApp.Presentations.Item(1).Close()
                        End If
                        ' The arguments open the file editable, not untitled, and in its own
                        ' window.
                        oPresentation = PPApp.Presentations.Open(sFile, Core.MsoTriState.msoFalse, Core.MsoTriState.msoFalse, Core.MsoTriState.msoTrue)
                    ElseIf sFile.EndsWith(".pptx") OrElse sFile.EndsWith(".pptm") Then
                        If PowerPointVersion > POWERPOINT2003 Then
                            oPresentation = PPApp.Presentations.Open(sFile, Core.MsoTriState.msoFalse, Core.MsoTriState.msoFalse, Core.MsoTriState.msoTrue)
                        End If
                    End If
                    If oPresentation IsNot Nothing Then
                        AddPolledPresentation(oPresentation)
                    End If
                Catch ex As Exception
                    'most likely the presentation is the active presentaion
                    'this can happen if you activate something besides the
                    'active pres which would open it again
                End Try
            Next
        End If
        ParticpantListType = oNewMessage.Value("participantlisttype")
        ' The names are saved twice: as the current participant list and as the values belonging
        ' to the continued session.
        _continuedSessionPListType = ParticpantListType
        ParticpantListName = oNewMessage.Value("participantlist")
        _continuedSessionPListName = ParticpantListName
        If g_oTPRibbon IsNot Nothing Then
            ' Invalidating these ribbon controls makes them fetch their labels and state again.
            g_oTPRibbon.InvalidateControl("ParticipantList")
            g_oTPRibbon.InvalidateControl("RTR")
        End If
        FetchCourseInfo()
    End Sub

    Public Sub DisplayResponseWare()
        Dim oArgsMessage As TTMessage
        Dim oMessage As TTMessage
        oArgsMessage = g_oPipeClient.CreateMessage(ClientMessages.DLG_ShowResponseWare)
        ' Waits a limited time for the reply. When it returns a nonzero window handle, that window
        ' is brought to the front, and the returned settings are reloaded.
        oMessage = g_oPipeClient.GetData(oArgsMessage, 2000)
        If oMessage IsNot Nothing AndAlso CInt(oMessage.Value("Handle")) <> 0 Then
            frmTPActivity.SetForegroundWindow(CInt(oMessage.Value("Handle")))
        End If
        If oMessage IsNot Nothing Then
            g_oSettings.Load(oMessage.Value("Settings"))
        End If
    End Sub


    Public Sub DisplayConditionalBranching()
        Dim oOptions As New frmBranchingRules
        oOptions.ShowDialog()
        'if string format is changed get string representations changed
        questionSettingsPane.ShowTPSlide(g_oCurrentEditTPSlide)


    End Sub

    Public Sub DisplayLoadList()
        Dim oMessage As TTMessage

        oMessage = frmTPActivity.ShowPhoenixForm(g_oPipeClient.CreateMessage(ClientMessages.DLG_LoadList), True)
        ' The dialog's reply goes to UpdateCourses.
        UpdateCourses(oMessage)
    End Sub

    Public Sub DisplayEditList()
        Dim oMessage As TTMessage

        oMessage = frmTPActivity.ShowPhoenixForm(g_oPipeClient.CreateMessage(ClientMessages.DLG_EditList), True)
        UpdateCourses(oMessage)
    End Sub

    Public Sub DisplayRankingWizard()
        Dim oOptions As New frmRankingWizard

        oOptions.ShowDialog()

    End Sub
    Public Sub DisplayDemoComparison()
        Dim oForm As New frmAddDemographicComparison

        If oForm.ShowDialog = Windows.Forms.DialogResult.OK Then
            InsertDemographicComparisonSlide(oForm.Demographic, oForm.Question, False)
        End If

    End Sub

    Public Sub DisplayInsertResultSlide()
        Dim oForm As New frmAddResultSlide

        If oForm.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' When "hide results" is checked, the chosen question's results are hidden and that
            ' setting is applied to it. The same choice is saved as the default, but only when it
            ' differs from the stored value.
            InsertResultSlide(oForm.Question, oForm.ChartType)
            If oForm.chkHideResults.Checked Then
                oForm.Question.Question.ShowResults = False
                oForm.Question.ApplySetting("tpshowresults", "")
            End If
            If oForm.chkHideResults.Checked <> g_oSettings.ResultSlide_HidePollingSlideResults Then
                g_oSettings.ResultSlide_HidePollingSlideResults = oForm.chkHideResults.Checked
                g_oSettings.SaveSettings()
            End If
        End If
    End Sub

    Public Sub DisplayComparativeLinks()
        Dim oAnswerLink As New frmAddComparativeLink

        If oAnswerLink.ShowDialog = Windows.Forms.DialogResult.OK Then
            InsertComparativeLinkSlide(oAnswerLink.Primary, oAnswerLink.Secondary, False)
        End If

    End Sub

    Public Sub DisplayWordCloud()
        Dim oWordCloud As New frmAddWordCloud

        If oWordCloud.ShowDialog = Windows.Forms.DialogResult.OK Then
            InsertWordCloudSlide(oWordCloud.Primary, False)
        End If

    End Sub

    Public Sub DisplayReceivers()
        Dim oMessage As TTMessage

        ' The reply carries the current settings, which replace the local copy.
        oMessage = frmTPActivity.ShowPhoenixForm(g_oPipeClient.CreateMessage(ClientMessages.DLG_SelectReceivers), True)
        If oMessage IsNot Nothing Then
            'need to grab the upto date settings from the server here
            g_oSettings.Load(oMessage.Value("Settings"))
        End If
    End Sub


    Public Sub DisplaySettings()
        Dim oMessage As TTMessage

        ' Settings can only be changed when no slide show window is open; otherwise a message is
        ' shown.
        If PPApp.SlideShowWindows.Count = 0 Then
            oMessage = frmTPActivity.ShowPhoenixForm(g_oPipeClient.CreateMessage(ClientMessages.DLG_Settings), True)
            If oMessage IsNot Nothing Then
                g_oSettings.Load(oMessage.Value("Settings"))
            End If
        Else
            ShowForm(My.Resources.Localization.CannotChangeSettingsDuringSlideShow, MsgBoxStyle.OkOnly, "", Nothing, "OK")
        End If
    End Sub


    Public Sub DisplayAbout()
        frmTPActivity.ShowPhoenixForm(g_oPipeClient.CreateMessage(ClientMessages.DLG_About), True)
    End Sub

    Public Sub DisplayHelp()
        Dim oMessage As TTMessage
        frmTPActivity.ShowPhoenixForm(g_oPipeClient.CreateMessage(ClientMessages.DLG_TPHelp), True)
    End Sub

    Public Sub DisplayOnlineTutorials()
        Dim oMessage As TTMessage
        frmTPActivity.ShowPhoenixForm(g_oPipeClient.CreateMessage(ClientMessages.DLG_Tutorials), True)
    End Sub

    Public Sub DisplayPowerPointContextHelp()
        Dim oMessage As TTMessage
        frmTPActivity.ShowPhoenixForm(g_oPipeClient.CreateMessage(ClientMessages.DLG_PowerPointHelp), True)
    End Sub

    Public Sub DisplayStandards()
        Dim oSession As TTSession
        Dim oLocalSession As TTSession
        Dim oMessage As TTMessage
        Dim oNewMessage As TTMessage
        Dim oStream As MemoryStream

        ' Returns early when no presentation is open.
        oSession = BuildQuestionListForStandards()
        If oSession Is Nothing Then
            Return
        End If

        oMessage = g_oPipeClient.CreateMessage(ClientMessages.DLG_Standards)
        ' The question list is sent as XML. The reply's UpdatedSession text is read back as UTF-8
        ' into a new session.
        oMessage.Value("Session") = oSession.GetXMLString

        oNewMessage = frmTPActivity.ShowPhoenixForm(oMessage, True)

        oStream = New MemoryStream(System.Text.Encoding.UTF8.GetBytes(oNewMessage.Value("UpdatedSession")))

        Dim oProgress As CYVIRO.frmProgress
        Dim iProgressID As Integer

        oProgress = CYVIRO.frmProgress.GetForm
        ' A progress form stays up while the returned session is loaded and compared.
        iProgressID = oProgress.StartProgress(My.Resources.Localization.UpdatingStandards, False, False, False)

        oLocalSession = New TTSession(TTSessionType.DraleZa)
        oLocalSession.Load(oStream, Nothing)

        SaveStandards(oSession, oLocalSession)

        oProgress.StopProgress(iProgressID)

    End Sub
    ''' <summary>
    ''' Copies the questions of the active presentation's editable polling slides into a new session
    ''' and returns it. It returns Nothing when no presentation is open.
    ''' </summary>
    Private Function BuildQuestionListForStandards() As TTSession
        Dim oSession As TTSession = Nothing
        Dim oQuestion As TTQuestion
        Dim oPresentation As PowerPoint.Presentation
        Dim oSlide As ITPSlide
        Dim oPollingSlide As TPPollingSlide

        If PPApp.Presentations.Count = 0 Then
            Return Nothing
        End If

        oSession = New TTSession(TTSessionType.DraleZa * -1000)
        oPresentation = PPApp.ActivePresentation

        oSession.Name = oPresentation.Name


        For i As Integer = 1 To oPresentation.Slides.Count
            ' Slides tagged IsReadOnly TRUE (in any letter case) are skipped before loading, and
            ' polling slides that report themselves read-only are skipped after.
            If oPresentation.Slides.Item(i).Tags("IsReadOnly").ToUpper <> "TRUE" Then
                oSlide = TPSlides.LoadSlide(oPresentation.Slides.Item(i), False)
                If oSlide IsNot Nothing AndAlso oSlide.IsQuestionSlide Then
                    oPollingSlide = oSlide
                    If Not oPollingSlide.IsReadOnly Then
                        oQuestion = oSession.ExactCopyQuestion(oPollingSlide.Question)
                        ' The copy keeps the slide question's GUID so SaveStandards can match
                        ' returned questions to the same slide.
                        oQuestion.GUID = oPollingSlide.Question.GUID
                    End If
                End If
            End If
        Next

        Return oSession

    End Function
    ''' <summary>
    ''' Compares each returned question with the original of the same GUID and rewrites only the
    ''' slides whose standards differ.
    ''' </summary>
    Private Sub SaveStandards(ByRef OldSession As TTSession, NewSession As TTSession)
        Dim oOldQuestion As TTQuestion
        Dim oNewQuestion As TTQuestion
        Dim bHasChanged As Boolean = True
        Dim oSlide As ITPSlide
        Dim oPollingSlide As TPPollingSlide

        If NewSession IsNot Nothing Then
            For Each oNewQuestion In NewSession.Questions
                oOldQuestion = OldSession.FindQuestionByID(oNewQuestion.GUID)
                bHasChanged = False

                If oOldQuestion IsNot Nothing Then
                    ' A question counts as changed if no original has its GUID, if the number of
                    ' standards differs, or if any position differs in ID or text. The check
                    ' depends on order: an old list [A, B] against a new [B, A] counts as changed.
                    If oOldQuestion.Standards.Count = oNewQuestion.Standards.Count = True Then
                        For i As Integer = 0 To oOldQuestion.Standards.Count - 1
                            If oOldQuestion.Standards.Item(i).ID <> oNewQuestion.Standards.Item(i).ID OrElse oOldQuestion.Standards.Item(i).Text <> oNewQuestion.Standards.Item(i).Text Then
                                bHasChanged = True
                                Exit For
                            End If
                        Next
                    Else
                        bHasChanged = True
                    End If
                Else
                    bHasChanged = True
                End If

                If bHasChanged Then
                    'the slide has changed let us find the actual slide and update 
                    oSlide = FindSlideBySlideGUID(oNewQuestion.GUID)
                    If oSlide IsNot Nothing AndAlso oSlide.IsPollingSlide Then
                        oPollingSlide = oSlide
                        oPollingSlide.SetQuestion(oNewQuestion)
                        oPollingSlide.SaveSlide()
                    End If

                End If
            Next
        End If
    End Sub
    Public Sub DisplayReports()
        Dim oMessage As TTMessage

        frmTPActivity.ShowPhoenixForm(g_oPipeClient.CreateMessage(ClientMessages.DLG_Reports), True)
    End Sub

End Module
