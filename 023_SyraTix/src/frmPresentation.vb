' Shows the current polling question as HTML in an embedded web browser, zoomed to fit the window
' width. The shared DisplayQuestion writes into the form instance that
' AnyWhereObject.PresentationForm returns, then shows and raises it. The polling-state callback
' decides whether a new question is shown or only loaded in the background. WriteQuestion sets the
' browser's DocumentText and clears a completion flag; DocumentCompleted applies the zoom and sets
' the flag again, so the next write waits for the previous page. Closing the window hides it
' instead, so the same instance is reused for every question.
Imports Lorvonia.TTSessionLibrary
Imports System.Runtime.InteropServices
Imports TTPollingController

Public Class frmPresentation
    Implements ITTPollingViewer, TTPollingController.ITTSessionViewer


#Region "Variables"

    'Constants retrieved from the user32.dll
    Private Const SM_CXSCREEN As Integer = 0
    Private Const SM_CYSCREEN As Integer = 1
    Private Declare Function SetWindowPos Lib "user32.dll" (
                               ByVal hWnd As IntPtr, 
                               ByVal hWndIntertAfter As IntPtr,
                                ByVal X As Integer,
                                ByVal Y As Integer,
                          ByVal cx As Integer,
                          ByVal cy As Integer,
                          ByVal uFlags As Integer) As Boolean
    Private Declare Function GetSystemMetrics Lib "user32.dll" (
                                              ByVal Which As Integer) As Integer
    Private Const SWP_SHOWWINDOW As Integer = &H40
    Dim oLoc As Point
    Dim oSize As Size

    ''' <summary>
    ''' Command and option passed to ExecWB in Zoom; the option asks the browser to apply the zoom
    ''' without showing the user a prompt.
    ''' </summary>
    Private Const OLECMDID_OPTICAL_ZOOM As Integer = 63
    Private Const OLECMDEXECOPT_DONTPROMPTUSER = 2
    Private Shared HWND_TOP As IntPtr = New IntPtr(0)

    Private oLastPosition As New System.Drawing.Point(-123456, 0)

    ''' <summary>
    ''' Starts True so the first WriteQuestion does not wait. WriteQuestion clears it after
    ''' assigning DocumentText, and wbPresentation_DocumentCompleted sets it again.
    ''' </summary>
    Private _questionDocumentComplete As Boolean = True

    Private hWnd As Long
    Private Declare Function GetWindowLong Lib "user32" _
        Alias "GetWindowLongA" (ByVal hWnd As IntPtr, ByVal nIndex As Integer) As Long
    Const GWL_EXSTYLE As Integer = -20
    Const WS_EX_APPWINDOW As Integer = &H40000
    Private Declare Function SetWindowLong Lib "user32" _
        Alias "SetWindowLongA" (ByVal hWnd As IntPtr, ByVal nIndex As Integer, ByVal dwNewLong As Integer) As Long

#End Region

    ''' <summary>
    ''' Writes a question to the Presentation Window and brings the window to the front.
    ''' </summary>
    ''' <param name="oQuestion">The <see cref="TTQuestion">DraleZa question</see> to display.</param>
    ''' <param name="ShowCorrect">If true, the correct answer indicator (green checks) will be shown.</param>
    Public Shared Sub DisplayQuestion(oQuestion As TTQuestion, Optional ShowCorrect As Boolean = False)
        ' A shared method has no Me, so it works through the instance held by AnyWhereObject. The
        ' main form is raised last so it stays above the presentation window, but only when it is
        ' not minimized.
        AnyWhereObject.PresentationForm.WriteQuestion(oQuestion, ShowCorrect)
        AnyWhereObject.PresentationForm.Show()
        AnyWhereObject.PresentationForm.BringToFront()
        If AnyWhereObject.MainForm.WindowState <> FormWindowState.Minimized Then AnyWhereObject.MainForm.BringToFront()
    End Sub

#Region "Constructor"
    Friend Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        'Set the title for the form
        SetFormText()

        'Align the Form components
        CYVIRO.Common.RTLAlignForm(Me)

    End Sub
#End Region

    ''' <summary>
    ''' Writes the question to the web browser.
    ''' </summary>
    ''' <param name="oQuestion">the question to display.</param>
    Private Sub WriteQuestion(ByVal oQuestion As TTQuestion, Optional ByVal bShowCorrect As Boolean = False)

        ' While polling is open the check marks are forced off, so the correct answer is not
        ' revealed while responses are still being collected.
        If AnyWhereObject.CurrentPollingState = ITTPollingController.PollingState.Open Then
            bShowCorrect = False
        End If

        ' The analytics flag is set only when the indicator is actually shown.
        If bShowCorrect Then
            'Analytics
            Turning.Repository.Analytics.PollingSession.used_correct_answer_indicator = True
        End If

        ' Waits for the previous document to finish loading, for at most 2000 ms. DoEvents pumps
        ' messages so DocumentCompleted can run on this same UI thread and end the loop. After a
        ' timeout the new text is written anyway. Other UI handlers may also run during the wait.
        Dim start As DateTime = Now

        While Not _questionDocumentComplete AndAlso
                               (Now - start).TotalMilliseconds < 2000
            Application.DoEvents()
        End While

        wbPresentation.DocumentText = oQuestion.GetPresentationHTML(bShowCorrect)
        ' The flag is cleared after the assignment, so the next call waits for this page. DoEvents
        ' gives the browser a chance to start loading it.
        _questionDocumentComplete = False
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Returns either an inline style block built from the default question and answer fonts, or a
    ''' link to "Custom Presentation.css" in the program folder when that file exists. For example,
    ''' a bold 12 pt Arial question font produces "font-family: Arial; font-size: 12pt; font-weight:
    ''' bold;" inside the .TTQuestion rule.
    ''' </summary>
    Private Function GetStyleSheet() As String
        Dim sb As New System.Text.StringBuilder
        Dim css As String = AnyWhereObject.Settings.EXECPATH & "\Custom Presentation.css"

        If Not IO.File.Exists(css) Then
            sb.AppendLine("<style type=""text/css"">")
            Dim oFont As System.Drawing.Font = AnyWhereObject.Settings.DefaultQuestionFont
            sb.AppendLine("body {")
            sb.AppendLine("padding-top: 4%;")
            sb.AppendLine("padding-left: 2%;")
            sb.AppendLine("}")
            sb.AppendLine(".TTQuestion  {")
            sb.AppendLine("font-family:  " & oFont.Name & ";")
            ' InvariantCulture keeps the decimal point, so a 10.5 pt font is written as "10.5pt"
            ' and not "10,5pt" under cultures that use a comma.
            sb.AppendLine("font-size:  " & oFont.Size.ToString(Globalization.CultureInfo.InvariantCulture) & "pt;")

            If oFont.Bold Then
                sb.AppendLine("font-weight:  bold;")
            End If

            If oFont.Italic Then
                sb.AppendLine("font-style:  italic;")
            End If

            If oFont.Underline Then
                sb.AppendLine("text-decoration:  underline;")
            End If

            sb.AppendLine("padding-bottom: 2%;")
            sb.AppendLine("}" & vbCrLf)
            sb.AppendLine(".TPAnswerBullet {")
            sb.AppendLine("text-align: right;")
            sb.AppendLine("padding-right: 0.5em;")
            sb.AppendLine("}" & vbCrLf)

            Dim oAFont As System.Drawing.Font = AnyWhereObject.Settings.DefaultAnswerFont

            sb.AppendLine(".TPAnswer {")
            sb.AppendLine("padding-left: 2%;")
            sb.AppendLine("font-family:  " & oAFont.Name & ";")
            sb.AppendLine("font-size:  " & oAFont.Size.ToString(Globalization.CultureInfo.InvariantCulture) & "pt;")

            If oAFont.Bold Then
                sb.AppendLine("font-weight:  bold;")
            End If

            If oAFont.Italic Then
                sb.AppendLine("font-style:  italic;")
            End If

            If oAFont.Underline Then
                sb.AppendLine("text-decoration:  underline;")
            End If
            sb.AppendLine("}" & vbCrLf)

            ' The check-mark column uses the answer font size but resets weight, style and
            ' decoration. Each mark is then plain green whatever the answer font looks like.
            sb.AppendLine(".TPCorrectAnswerIndicator {")
            sb.AppendLine("font-family:  " & oAFont.Name & ";")
            sb.AppendLine("font-size:  " & oAFont.Size.ToString(Globalization.CultureInfo.InvariantCulture) & "pt;")
            sb.AppendLine("font-weight: normal;")
            sb.AppendLine("font-style: normal;")
            sb.AppendLine("text-decoration: none;")
            sb.AppendLine("color: #00A100;")
            sb.AppendLine("width: 1.5em;")
            sb.AppendLine("}")

            sb.AppendLine("</style>")
        Else
            ' The href is the full local file path, exactly as built above.
            sb.AppendLine("<link rel=""stylesheet"" type=""text/css"" href=""" & css & """ />")
        End If


        Return sb.ToString
    End Function

#Region "ITTPollingViewer"
    ''' <summary>
    ''' Gives the origin of the monitor that contains the browser control, not the position of the
    ''' form itself.
    ''' </summary>
    Public ReadOnly Property ScreenX As Integer
        Get
            Return Screen.FromControl(wbPresentation).Bounds.X
        End Get
    End Property

    Public ReadOnly Property ScreenY As Integer
        Get
            Return Screen.FromControl(wbPresentation).Bounds.Y
        End Get
    End Property

    ''' <summary>
    ''' Escape is handled here and also in the browser's PreviewKeyDown, because the browser usually
    ''' has the keyboard focus. In both cases Close is turned into a hide by FormClosing.
    ''' </summary>
    Private Sub frmPresentation_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Zoom only acts once the browser's ReadyState is Complete, so the zoom is applied here for
    ''' each newly loaded page. Setting the flag then releases any WriteQuestion that is waiting.
    ''' </summary>
    Private Sub wbPresentation_DocumentCompleted(sender As Object, e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles wbPresentation.DocumentCompleted
        Zoom()
        _questionDocumentComplete = True
    End Sub

    Private Sub wbPresentation_PreviewKeyDown(sender As Object, e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles wbPresentation.PreviewKeyDown
        If e.KeyCode = Keys.Escape Then
            Close()
        End If
    End Sub

    ''' <summary>
    ''' Restores the saved window location from settings.
    ''' </summary>
    Private Sub frmPresentation_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        AnyWhereObject.Settings.LoadFormLocation(Me)
    End Sub

    ''' <summary>
    ''' The zoom percentage depends on the form width, so it is recalculated whenever the browser
    ''' control is resized.
    ''' </summary>
    Private Sub wbPresentationw_Resize(sender As Object, e As System.EventArgs) Handles wbPresentation.Resize
        Zoom()
    End Sub

#End Region

#Region "Set Form Text"
    ''' <summary>
    ''' Sets the text for the string resource.
    ''' </summary>
    Public Sub SetFormText()
        ''Set the text
        Me.Text = My.Application.Info.ProductName & " - " & My.Resources.Localization.Presentation
    End Sub
#End Region

#Region "Visible Changed"
    ''' <summary>
    ''' Reports every show and hide to AnyWhereObject.
    ''' </summary>
    Private Sub frmPresentation_VisibleChanged(sender As Object, e As System.EventArgs) Handles Me.VisibleChanged
        AnyWhereObject.FormVisibilityChanged(Me, Me.Visible)
    End Sub
#End Region

#Region "Form Closing"

    Private Sub frmPresentation_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Closing, including by Escape, becomes a hide (except at Windows shutdown or application
        ' exit), so the same instance stays available to DisplayQuestion.
        If e.CloseReason = CloseReason.WindowsShutDown OrElse e.CloseReason = CloseReason.ApplicationExitCall Then Exit Sub
        Me.Hide()

        ' Cancelling keeps the form and its browser alive after it has been hidden.
        e.Cancel = True
    End Sub

#End Region

#Region "Resize form"
    Private Sub frmPresentation_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize
        ' The size is recorded only while the form has a border, so a borderless layout does not
        ' overwrite the stored normal size. The Size-to-Point-to-Size conversion keeps the same
        ' width and height.
        If Not FormBorderStyle = Windows.Forms.FormBorderStyle.None Then oSize = New Size(CType(Size, Point))
    End Sub
#End Region

#Region "Zoom"
    Private Sub ZoomInToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ZoomInToolStripMenuItem.Click
        ZoomIn()
    End Sub
    ' reduce zoom
    Private Sub ZoomOutToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ZoomOutToolStripMenuItem.Click
        ZoomOut()
    End Sub
    ''' <summary>
    ''' Zoom steps in percent. Index 7 is 100. Both fields are shared, so every instance uses the
    ''' same zoom level.
    ''' </summary>
    Private Shared ReadOnly _zoomIncrements() As Integer = {10, 15, 20, 30, 40, 50, 75, 100, 150, 200, 300, 400, 600, 800, 1000}
    Private Shared _currentZoomIndex As Integer = 7
    ' increase zoom
    Private Sub ZoomIn()
        ' Clamped at the last entry, so repeated zoom-ins stay at 1000.
        Dim iNewIndex As Integer = _currentZoomIndex + 1
        If iNewIndex > _zoomIncrements.Length - 1 Then iNewIndex = _zoomIncrements.Length - 1
        _currentZoomIndex = iNewIndex
        Zoom()
    End Sub

    Private Sub ZoomOut()
        ' Clamped at index 0, so repeated zoom-outs stay at 10.
        Dim iNewIndex As Integer = _currentZoomIndex - 1
        If iNewIndex < 0 Then iNewIndex = 0
        _currentZoomIndex = iNewIndex
        Zoom()
    End Sub

    Private Function Zoom() As Boolean
        Dim ret As Boolean = False
        Dim nPercent As Integer
        ' The table value is scaled by the form width relative to 600 pixels, and VB's / does
        ' floating-point division before CInt rounds. At index 7 and width 600 this gives 100%. At
        ' width 1000 it gives 166.67, which rounds to 167%. At index 8 and width 900 it gives
        ' 225%.
        nPercent = CInt(_zoomIncrements(_currentZoomIndex) * Width / 600)
        ' Returns True only if the command was sent. If the page is still loading, or ExecWB
        ' throws, the result is False and nothing else happens.
        Try
            If wbPresentation.ReadyState = WebBrowserReadyState.Complete Then
                wbPresentation.ActiveXInstance.ExecWB(OLECMDID_OPTICAL_ZOOM, OLECMDEXECOPT_DONTPROMPTUSER, nPercent, IntPtr.Zero)

                ret = True
            End If
        Catch ex As Exception
        End Try
        Return ret
    End Function


    Private Sub cmsRightClick_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles cmsRightClick.Opening
        ' The menu items are greyed out at each end of the zoom table.
        ZoomInToolStripMenuItem.Enabled = (_currentZoomIndex < _zoomIncrements.Length - 1)
        ZoomOutToolStripMenuItem.Enabled = (_currentZoomIndex > 0)
    End Sub
#End Region

#Region "State Changed"
    ''' <summary>
    ''' Only presentation-type polling changes are handled here.
    ''' </summary>
    Public Sub OnPollingStateChanged(newType As TTPollingController.ITTPollingController.PollingType, newState As TTPollingController.ITTPollingController.PollingState) Implements TTPollingController.ITTPollingViewer.OnPollingStateChanged
        If newType <> ITTPollingController.PollingType.Presentation Then Exit Sub
        Select Case newState
            Case ITTPollingController.PollingState.Closed

                ' When polling closes, the question still on screen is redrawn with check marks if
                ' that question enables the indicator. This happens only while the window is
                ' visible.
                If Me.Visible AndAlso 'Show the correct answer indicator for the previous question if new one is about to be asked
                        AnyWhereObject.CurrentQuestion IsNot Nothing Then
                    DisplayQuestion(AnyWhereObject.CurrentQuestion, AnyWhereObject.CurrentQuestion.Base.UseCorrectAnswerIndicator)
                End If
            Case ITTPollingController.PollingState.Open
                ' The window is brought up if it is already visible, or if settings ask for it and
                ' a question source is set. Otherwise the HTML is only written in the background,
                ' ready for a later DisplayQuestion.
                If Me.Visible OrElse (AnyWhereObject.Settings.ShowPresentationWindow AndAlso AnyWhereObject.QuestionSource <> ITTPollingController.QuestionSource.None) Then
                    DisplayQuestion(AnyWhereObject.CurrentQuestion)
                Else
                    WriteQuestion(AnyWhereObject.CurrentQuestion)
                End If
        End Select
    End Sub
#End Region

#Region "ITTSessionViewer"
    ''' <summary>
    ''' Left empty: the form does not react to response, device, participant, question-list or
    ''' version notifications.
    ''' </summary>
    Public Sub OnResponseCleared(response As Lorvonia.TTSessionLibrary.TTResponse) Implements TTPollingController.ITTPollingViewer.OnResponseCleared

    End Sub

    Public Sub OnResponseReceived(response As Lorvonia.TTSessionLibrary.TTResponse) Implements TTPollingController.ITTPollingViewer.OnResponseReceived

    End Sub

    Public Sub OnDevicesChanged() Implements TTPollingController.ITTPollingViewer.OnDevicesChanged

    End Sub

    Public Sub OnFilterChanged() Implements TTPollingController.ITTSessionViewer.OnFilterChanged

    End Sub

    Public Sub OnParticipantInserted(newParticipant As Lorvonia.TTSessionLibrary.TTParticipant) Implements TTPollingController.ITTSessionViewer.OnParticipantInserted

    End Sub

    Public Sub OnParticipantListChanged() Implements TTPollingController.ITTSessionViewer.OnParticipantListChanged

    End Sub

    Public Sub OnParticipantMoved(participant As Lorvonia.TTSessionLibrary.TTParticipant, oldPosition As Integer, newPosition As Integer) Implements TTPollingController.ITTSessionViewer.OnParticipantMoved

    End Sub

    Public Sub OnParticipantRemoved(oldParticipant As Lorvonia.TTSessionLibrary.TTParticipant) Implements TTPollingController.ITTSessionViewer.OnParticipantRemoved

    End Sub

    Public Sub OnQuestionInserted(newQuestion As Lorvonia.TTSessionLibrary.ITTQuestion) Implements TTPollingController.ITTSessionViewer.OnQuestionInserted

    End Sub

    Public Sub OnQuestionListChanged() Implements TTPollingController.ITTSessionViewer.OnQuestionListChanged

    End Sub

    Public Sub OnQuestionMoved(question As Lorvonia.TTSessionLibrary.ITTQuestion, oldIndex As Integer, newIndex As Integer) Implements TTPollingController.ITTSessionViewer.OnQuestionMoved

    End Sub

    Public Sub OnQuestionRemoved(oldQuestion As Lorvonia.TTSessionLibrary.ITTQuestion) Implements TTPollingController.ITTSessionViewer.OnQuestionRemoved

    End Sub

    Public Sub OnVersionInserted(newVersion As Lorvonia.TTSessionLibrary.TTVersion) Implements TTPollingController.ITTSessionViewer.OnVersionInserted

    End Sub

    Public Sub OnVersionRemoved(newVersion As Lorvonia.TTSessionLibrary.TTVersion) Implements TTPollingController.ITTSessionViewer.OnVersionRemoved

    End Sub
    Public Sub OnQuestionPollingCompleted(question As Lorvonia.TTSessionLibrary.TTQuestion) Implements TTPollingController.ITTSessionViewer.OnQuestionPollingCompleted

    End Sub


    ''' <summary>
    ''' The window is hidden when the session changes, because the question it shows came from the
    ''' previous session.
    ''' </summary>
    Public Sub OnSessionChanged() Implements TTPollingController.ITTSessionViewer.OnSessionChanged
        Me.Hide()
    End Sub

    Public Sub OnSessionSaved() Implements TTPollingController.ITTSessionViewer.OnSessionSaved

    End Sub

    Public Sub OnParticipantInfoChanged(participant As Lorvonia.TTSessionLibrary.TTParticipant) Implements TTPollingController.ITTSessionViewer.OnParticipantInfoChanged

    End Sub
#End Region

End Class
