' The rest of ControlModule: the task panes per document window and the host application's events, which tell the
' add-in's slides (and, through the pipe, the main program) which slide is being edited or shown.
Imports Lorvonia.TTSessionLibrary
Imports Microsoft.Office.Interop
Imports TTMessage = Turning.TTNamedPipe.TTMessage
Imports ClientMessages = Turning.TTNamedPipe.Messages.ClientMessages

Partial Public Module ControlModule

    Friend WithEvents PPAppEvents As PowerPoint.Application
    Public g_oSession As TTSession
    Friend questionSettingsPanes As New SortedList(Of Int64, PPTAddinTaskPane)
    Friend preventDoublePresentationOpen As Boolean = False

    ''' <summary>Makes the settings pane of a document window and keeps it under the window's handle.</summary>
    Friend Function BuildCustomTaskPane(ByVal hwnd As Int64) As Microsoft.Office.Core.CustomTaskPane
        If myCTPFactoryInst Is Nothing Then Return Nothing
        Dim oCTP As Microsoft.Office.Core.CustomTaskPane = myCTPFactoryInst.CreateCTP("_DraleZa6.PPTAddinTaskPane", My.Application.Info.ProductName, PPApp.ActiveWindow)
        AddHandler oCTP.VisibleStateChange, AddressOf CTP_VisibleStateChange
        customTaskPanes(hwnd) = oCTP
        questionSettingsPanes(hwnd) = oCTP.ContentControl
        Return oCTP
    End Function

    Private Sub PPAppEvents_SlideShowBegin(ByVal Wn As PowerPoint.SlideShowWindow) Handles PPAppEvents.SlideShowBegin
        g_oCurrentShowTPSlide = Nothing
        m_BranchSlide = 0
        Dim oStart As TTMessage = g_oPipeClient.CreateMessage(ClientMessages.PowerPoint_StartPresentation)
        oStart.Value("Name") = Wn.Presentation.Name
        g_oPipeClient.SendMessage(oStart)
    End Sub

    ''' <summary>Leaves the slide that was shown, follows a pending branch, and opens the slide now shown: the showbar is told
    ''' of a plain slide (PowerPoint_StartSlide) or, before it opens, of a slide of the add-in's (PowerPoint_ExitSlide, which
    ''' makes it the showbar's displayed slide, whose polls it keeps for review).</summary>
    Private Sub PPAppEvents_SlideShowNextSlide(ByVal Wn As PowerPoint.SlideShowWindow) Handles PPAppEvents.SlideShowNextSlide
        Try
            If g_oCurrentShowTPSlide IsNot Nothing Then g_oCurrentShowTPSlide.HandleSlideClose()
            If m_BranchSlide > 0 Then
                Dim iBranch As Integer = m_BranchSlide
                m_BranchSlide = 0
                If iBranch <> Wn.View.Slide.SlideIndex Then
                    Wn.View.GotoSlide(iBranch)
                    Return
                End If
            End If
            g_oCurrentShowTPSlide = TPSlides.LoadSlide(Wn.View.Slide, True)
            If g_oCurrentShowTPSlide Is Nothing Then
                Dim oStart As TTMessage = g_oPipeClient.CreateMessage(ClientMessages.PowerPoint_StartSlide)
                oStart.Value("SlideIndex") = CStr(Wn.View.Slide.SlideIndex)
                ' With a web session, the picture of a plain slide goes to the web participants, unless the setting keeps
                ' slides without polling from them. A picture that can't be made leaves the slide without one.
                If g_oSettings.SendNonPollingSlides AndAlso RWWSessionID <> "" Then
                    Try
                        oStart.Value("ImageData") = Convert.ToBase64String(IO.File.ReadAllBytes(SlideShotManager.SlideShotImage(Wn.Presentation.Name & "." & Wn.View.Slide.SlideIndex, Wn.View.Slide)))
                    Catch ex As Exception
                    End Try
                End If
                g_oPipeClient.SendMessage(oStart)
            Else
                Dim oExit As TTMessage = g_oPipeClient.CreateMessage(ClientMessages.PowerPoint_ExitSlide)
                oExit.Value("SlideIndex") = CStr(Wn.View.Slide.SlideIndex)
                oExit.Value("SlideType") = CStr(CLng(g_oCurrentShowTPSlide.SlideType))
                oExit.Value("TPSlideID") = g_oCurrentShowTPSlide.SlideGUID.ToString
                g_oPipeClient.SendMessage(oExit)
                g_oCurrentShowTPSlide.HandleSlideOpen()
                g_oCurrentShowTPSlide.HandleSlideShowNextSlide()
            End If
        Catch ex As Exception
            TTLog.LogMessage(TTLog.LogEventType.ErrorEvent, "SlideShowNextSlide", ex)
        End Try
    End Sub

    Private Sub PPAppEvents_SlideShowOnNext(ByVal Wn As PowerPoint.SlideShowWindow) Handles PPAppEvents.SlideShowOnNext
        If g_oCurrentShowTPSlide IsNot Nothing Then g_oCurrentShowTPSlide.HandleNextAnimation()
    End Sub

    Private Sub PPAppEvents_SlideShowOnPrevious(ByVal Wn As PowerPoint.SlideShowWindow) Handles PPAppEvents.SlideShowOnPrevious
        If g_oCurrentShowTPSlide IsNot Nothing Then g_oCurrentShowTPSlide.HandlePreviousAnimation()
    End Sub

    Private Sub PPAppEvents_SlideShowEnd(ByVal Pres As PowerPoint.Presentation) Handles PPAppEvents.SlideShowEnd
        ' Closing the shown slide ends its poll, if it is polling (HandleSlideClose).
        If g_oCurrentShowTPSlide IsNot Nothing Then g_oCurrentShowTPSlide.HandleSlideClose()
        g_oCurrentShowTPSlide = Nothing
        Dim oEnd As TTMessage = g_oPipeClient.CreateMessage(ClientMessages.SlideShowEnded)
        oEnd.Value("Name") = Pres.Name
        g_oPipeClient.SendMessage(oEnd)
    End Sub

    ''' <summary>The slide being edited follows the selection; the settings pane shows it.</summary>
    Private Sub PPAppEvents_WindowSelectionChange(ByVal Sel As PowerPoint.Selection) Handles PPAppEvents.WindowSelectionChange
        If PPApp.SlideShowWindows.Count > 0 OrElse OnTheFlyInserting Then Return
        Try
            Dim oSlide As PowerPoint.Slide = Nothing
            If Sel IsNot Nothing AndAlso Sel.SlideRange.Count = 1 Then oSlide = Sel.SlideRange(1)
            If g_oCurrentEditTPSlide IsNot Nothing AndAlso (oSlide Is Nothing OrElse g_oCurrentEditTPSlide.PowerPointSlide IsNot oSlide) Then
                g_oCurrentEditTPSlide.HandleWindowSelectionChanged(Sel)
                g_oCurrentEditTPSlide = Nothing
            End If
            If oSlide IsNot Nothing AndAlso g_oCurrentEditTPSlide Is Nothing Then
                g_oCurrentEditTPSlide = TPSlides.LoadSlide(oSlide, True)
                If questionSettingsPane IsNot Nothing Then questionSettingsPane.ShowTPSlide(g_oCurrentEditTPSlide)
            ElseIf g_oCurrentEditTPSlide IsNot Nothing Then
                g_oCurrentEditTPSlide.HandleWindowSelectionChanged(Sel)
            End If
            If g_oTPRibbon IsNot Nothing Then g_oTPRibbon.Invalidate()
        Catch ex As Exception
            TTLog.LogMessage(TTLog.LogEventType.ErrorEvent, "WindowSelectionChange", ex)
        End Try
    End Sub

    Private Sub PPAppEvents_WindowBeforeRightClick(ByVal Sel As PowerPoint.Selection, ByRef Cancel As Boolean) Handles PPAppEvents.WindowBeforeRightClick
        TPRightClick.BuildRightClickItems()
        If g_oCurrentEditTPSlide IsNot Nothing Then g_oCurrentEditTPSlide.HandleWindowBeforeRightClick(Sel, Cancel)
    End Sub

    ''' <summary>A presentation made by an older version (slides with its SlideType tags) is converted when opened.</summary>
    Private Sub PPAppEvents_PresentationOpen(ByVal Pres As PowerPoint.Presentation) Handles PPAppEvents.PresentationOpen
        Try
            If Pres.Slides.Cast(Of PowerPoint.Slide).Any(Function(s) s.Tags("SlideType") <> "" AndAlso s.Tags("Type") = "") Then TPSlides.ConvertLegacyPresentation(Pres)
        Catch ex As Exception
            TTLog.LogMessage(TTLog.LogEventType.ErrorEvent, "PresentationOpen", ex)
        End Try
    End Sub

    Private Sub PPAppEvents_PresentationClose(ByVal Pres As PowerPoint.Presentation) Handles PPAppEvents.PresentationClose
        CheckPolledPresentation(Pres)
        If g_oCurrentEditTPSlide IsNot Nothing AndAlso g_oCurrentEditTPSlide.PowerPointSlide IsNot Nothing AndAlso g_oCurrentEditTPSlide.PowerPointSlide.Parent Is Pres Then g_oCurrentEditTPSlide = Nothing
    End Sub

End Module
