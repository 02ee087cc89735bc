' Holds the application-wide state shared by the forms (session, response source, settings, form
' references, shortcut objects) and the helpers that act on it. Initialize passes
' g_oResponseSource to ResponseDevices, restores its user data, registers the keyboard shortcuts
' from g_oSettings and picks a backup file name, so those globals are read at that point. Each
' shortcut event is routed to m_ofrmMain or the results form. SaveBackupFile writes the session
' into its working directory and zips that directory under the name chosen by SetBackupFile.
' Dispose tears down devices, shortcuts and recovery files.
Option Explicit On
Imports System.IO
Imports System.Text
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO
Imports System.Xml
Imports Lorvonia.TTSessionLibrary
Imports System.Threading
Imports Turning.TTResponseGrids
Imports System.Runtime.InteropServices
Imports Ionic.Zip

Module ControlModule

    Public Const APPNAME As String = "DraleZa"
    Public Const TTECHLLCNAME As String = "AlvaTra, LLC"
    Public Const TTECHNAME As String = "AlvaTra"

    ''' <summary>
    ''' The value starts with a space so it can be appended straight after an HTML tag name.
    ''' </summary>
    Public Const RTLHTMLTAG As String = " dir=""rtl"""

    Public m_oSession As Lorvonia.TTSessionLibrary.TTSession = Nothing

    Public g_oResponseSource As Lorvonia.TTResponseSources.TTResponseSource

    ''' <summary>
    ''' WithEvents lets this module handle the settings' property-change and shortcut-change events
    ''' below.
    ''' </summary>
    Public WithEvents g_oSettings As iTTTPAWSettings

    Public m_oTest As Lorvonia.TTSessionLibrary.TTSession = Nothing
    Public m_QuestionListFile As String
    Public m_ParticipantList As Lorvonia.TTSessionLibrary.TTParticipantList
    Public WithEvents m_oGrid As TTResponseGrids.frmResponseGrid
    Public m_ofrmCountdown As frmCountdown
    Public m_ofrmMain As frmMain
    Public m_bShowPresentation As Boolean = False
    Public m_bQListDisplayed As Boolean = True
    Public m_CourseInfo As Turning.Repository.TTCourseInfo

    Friend m_QuestionPath As String
    Public m_ofrmPresentation As frmPresentation
    ''' <summary>
    ''' This is the current question path.  It is used in the
    ''' results form to have the save as dialog automatically
    ''' navigate to the current question path 
    ''' </summary>
    ''' <remarks></remarks>
    Friend m_WorkingSessionPath As String
    Public m_Auto As Boolean

    Public m_Anonymous As Boolean
    ''' <summary>
    ''' This form is the extended results forms created when you hit show results.
    ''' </summary>
    ''' <remarks></remarks>
    Public oResultsForm As frmResults

    Public m_QuestionListName As String

    Public m_BackupFile As String

    Public m_oKeyStrokes As Repository.TTKeystrokes
    ''' <summary>
    ''' Each shortcut field is WithEvents, so assigning a new object moves the ShortCutPressed
    ''' handler onto it and off the old one.
    ''' </summary>
    Public WithEvents m_oCountdownShowHide As Repository.TTKeystrokes.TPKeyShortCuts
    Public WithEvents m_oCountdownPlayPause As Repository.TTKeystrokes.TPKeyShortCuts
    Public WithEvents m_oToggleResponseGrid As Repository.TTKeystrokes.TPKeyShortCuts
    Public WithEvents m_oToggleConnectionInfo As Repository.TTKeystrokes.TPKeyShortCuts
    Public WithEvents m_oToggleChart As Repository.TTKeystrokes.TPKeyShortCuts
    Public WithEvents m_oTogglePresentationWindow As Repository.TTKeystrokes.TPKeyShortCuts
    Public WithEvents m_oTogglePolling As Repository.TTKeystrokes.TPKeyShortCuts
    Public WithEvents m_oToggleResponses As Repository.TTKeystrokes.TPKeyShortCuts

    ''' <summary>
    ''' Layout passed by reference to the ANSI shell file-operation function declared below, so
    ''' field order and types matter.
    ''' </summary>
    Private Structure SHFILEOPSTRUCT
        Public hwnd As Integer
        Public wFunc As Integer
        Public pFrom As String
        Public pTo As String
        Public fFlags As Short
        Public fAnyOperationsAborted As Boolean
        Public hNameMappings As Integer
        Public lpszProgressTitle As String
    End Structure

    Private Declare Ansi Function SHFileOperation Lib "shell32.dll" Alias "SHFileOperationA" (ByRef lpFileOp As SHFILEOPSTRUCT) As Integer

    ''' <summary>
    ''' FO_DELETE together with FOF_ALLOWUNDO sends files to the Recycle Bin, and FOF_NOCONFIRMATION
    ''' suppresses the shell's prompts.
    ''' </summary>
    Private Const FO_DELETE As Short = &H3S
    Private Const FOF_ALLOWUNDO As Short = &H40S
    Private Const FOF_NOCONFIRMATION As Short = &H10S

    ''' <summary>
    ''' ResponseDevices is initialized before RWWRestoreUserData is called on the same source.
    ''' SetBackupFile runs once here, so every later SaveBackupFile overwrites the same archive.
    ''' </summary>
    Public Sub Initialize()
        ResponseDevices.Initialize(g_oResponseSource)
        g_oResponseSource.RWWRestoreUserData()
        IntializeShortcutKeys()
        SetBackupFile()
    End Sub

    ''' <summary>
    ''' Builds one shortcut object per configured key in g_oSettings and registers it with the
    ''' shared keystroke collection. Calling it again without clearing the collection first would
    ''' register a second set.
    ''' </summary>
    Private Sub IntializeShortcutKeys()
        m_oKeyStrokes = Repository.TTKeystrokes.Keystrokes
        m_oCountdownShowHide = New Repository.TTKeystrokes.TPKeyShortCuts(g_oSettings.ShortcutKey_ShowHideCountdownTimer)
        m_oKeyStrokes.AddShortCut(m_oCountdownShowHide)

        m_oCountdownPlayPause = New Repository.TTKeystrokes.TPKeyShortCuts(g_oSettings.ShortcutKey_PlayPauseCountdownTimer)
        m_oKeyStrokes.AddShortCut(m_oCountdownPlayPause)

        m_oToggleResponseGrid = New Repository.TTKeystrokes.TPKeyShortCuts(g_oSettings.ShortcutKey_ShowHideResponseGrid)
        m_oKeyStrokes.AddShortCut(m_oToggleResponseGrid)

        m_oToggleConnectionInfo = New Repository.TTKeystrokes.TPKeyShortCuts(g_oSettings.ShortcutKey_ShowHideConnectionInfo)
        m_oKeyStrokes.AddShortCut(m_oToggleConnectionInfo)

        m_oToggleChart = New Repository.TTKeystrokes.TPKeyShortCuts(g_oSettings.ShortcutKey_ShowHideChart)
        m_oKeyStrokes.AddShortCut(m_oToggleChart)

        m_oTogglePresentationWindow = New Repository.TTKeystrokes.TPKeyShortCuts(g_oSettings.ShortcutKey_ShowHidePresentationWindow)
        m_oKeyStrokes.AddShortCut(m_oTogglePresentationWindow)

        m_oTogglePolling = New Repository.TTKeystrokes.TPKeyShortCuts(g_oSettings.ShortcutKey_StartStopPolling)
        m_oKeyStrokes.AddShortCut(m_oTogglePolling)

        m_oToggleResponses = New Repository.TTKeystrokes.TPKeyShortCuts(g_oSettings.ShortcutKey_ToggleResponses)
        m_oKeyStrokes.AddShortCut(m_oToggleResponses)

    End Sub

    ''' <summary>
    ''' Matching is case-insensitive through ToUpper. CBool and CInt throw if the value can't be
    ''' converted, and changes are ignored until a response source exists.
    ''' </summary>
    Private Sub g_oSettings_PW_PropertyChanged(ByVal PropertyName As String, ByVal PropertyValue As String) Handles g_oSettings.PW_PropertyChanged
        If ResponseDevices.m_oResponseSource Is Nothing Then Exit Sub
        Select Case PropertyName.ToUpper
            Case "ENABLEIPADPRESENTER"
                ResponseDevices.m_oResponseSource.PresenterWare.AcceptData = CBool(PropertyValue)
            Case "IPADPRESENTERPORT"
                ResponseDevices.m_oResponseSource.PresenterWare.LocalPort = CInt(PropertyValue)
            Case "BONJOURNAME"
                ResponseDevices.m_oResponseSource.PresenterWare.BonjourName = PropertyValue
        End Select
    End Sub

    ''' <summary>
    ''' Clearing first drops the old key bindings, so a changed setting replaces its shortcut
    ''' instead of adding to it.
    ''' </summary>
    Private Sub ShortcutKeyChangedHandler() Handles g_oSettings.ShortcutKeyChanged
        Call m_oKeyStrokes.Clear()
        Call IntializeShortcutKeys()
    End Sub

    ''' <summary>
    ''' Order is devices, then shortcuts, then recovery files, and m_oKeyStrokes must already have
    ''' been set by Initialize.
    ''' </summary>
    Public Sub Dispose()
        ResponseDevices.Terminate()
        m_oKeyStrokes.Clear()
        Turning.Repository.Recovery.DeleteRecoveryFiles()
    End Sub

    ''' <summary>
    ''' Displays a warning message to the user
    ''' </summary>
    ''' <param name="Prompt">The primary warning message</param>
    ''' <param name="Buttons">The buttons symbols to display on the warning dialog</param>
    ''' <param name="Title">The title of the warning dialog. Defaults to APPNAME.</param>
    ''' <returns>the pressed button as a DialogResult value</returns>
    Public Function DisplayWarning(ByVal Prompt As String,
                                     Optional ByVal Buttons As MessageBoxButtons = MessageBoxButtons.OK,
                                     Optional ByVal Title As String = APPNAME) As DialogResult

        ' Static, so the flag persists across calls. While one warning dialog is open, a nested
        ' call (for example from an event handled during the modal loop) returns Cancel without
        ' showing a second dialog.
        Static bShowing As Boolean = False

        If Not bShowing Then
            bShowing = True
            DisplayWarning = CType(TPMessageBox(Prompt, Title, Buttons, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1), DialogResult)
            bShowing = False
        Else
            DisplayWarning = DialogResult.Cancel
        End If

    End Function

    ''' <summary>
    ''' Displays an error message to the user
    ''' </summary>
    ''' <param name="Prompt">The primary error message</param>
    ''' <param name="Details">The secondary error message (optional)</param>
    ''' <param name="Buttons">The buttons symbols to display on the error dialog</param>
    ''' <param name="Title">The title of the error dialog. Defaults to APPNAME.</param>
    ''' <returns>the pressed button as a DialogResult value</returns>
    Public Function DisplayError(ByVal Prompt As String,
                                 Optional ByVal Details As String = "",
                                 Optional ByVal Buttons As MessageBoxButtons = MessageBoxButtons.OK,
                                 Optional ByVal Title As String = APPNAME) As DialogResult

        ' Details are added after a blank line only when non-empty, e.g. "Save failed" plus "Disk
        ' full" shows both lines separated by an empty one.
        DisplayError = CType(TPMessageBox(Prompt & If(String.IsNullOrEmpty(Details), "", vbCrLf & vbCrLf & Details), Title, Buttons, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1), DialogResult)


    End Function

    Private Sub m_oCountdownPlayPause_ShortCutPressed() Handles m_oCountdownPlayPause.ShortCutPressed
        ' Each shortcut handler returns early when the main form can't take focus, so keys do
        ' nothing while it is unavailable.
        If Not m_ofrmMain.CanFocus Then Exit Sub
        If ResponseDevices.IsPolling Then
            If m_ofrmCountdown IsNot Nothing Then
                m_ofrmCountdown.ToggleTimer()
            Else
                m_ofrmMain.ChangeCountdownMenuCheck()
                'If countdown timer has never been shown, ChangeCountdownMenuCheck will create and show the countdown timer.
                'Then we call ToggleCountdown to restart it.
            End If
        End If
        ' Focus returns to the main form even when not polling.
        m_ofrmMain.Focus()
    End Sub

    Private Sub m_oCountdownShowHide_ShortCutPressed() Handles m_oCountdownShowHide.ShortCutPressed
        If Not m_ofrmMain.CanFocus Then Exit Sub
        If ResponseDevices.IsPolling Then
            ' Unlike the other handlers, this one does not refocus the main form afterwards.
            m_ofrmMain.ToggleCountdown(False)
        End If


    End Sub

    Private Sub m_oToggleResponseGrid_ShortCutPressed() Handles m_oToggleResponseGrid.ShortCutPressed
        If Not m_ofrmMain.CanFocus Then Exit Sub
        m_ofrmMain.ToggleResponseGrid(False)
        m_ofrmMain.Focus()
    End Sub

    Private Sub m_oToggleConnectionInfo_ShortCutPressed() Handles m_oToggleConnectionInfo.ShortCutPressed
        If Not m_ofrmMain.CanFocus Then Exit Sub
        ' Passes the opposite of the button's current selection, so each press flips the
        ' connection-info display.
        m_ofrmMain.ToggleLoginInfo(Not m_ofrmMain.btnConnInfo.Selected)
        m_ofrmMain.Focus()
    End Sub

    Private Sub m_oToggleChart_ShortCutPressed() Handles m_oToggleChart.ShortCutPressed
        If Not m_ofrmMain.CanFocus Then Exit Sub
        If m_ofrmMain.IsChartVisible Then
            m_ofrmMain.HideChart(True)
        Else
            m_ofrmMain.ShowChart(True)
        End If
        m_ofrmMain.Focus()
    End Sub

    Private Sub m_oTogglePresentationWindow_ShortCutPressed() Handles m_oTogglePresentationWindow.ShortCutPressed
        If Not m_ofrmMain.CanFocus Then Exit Sub
        m_ofrmMain.TogglePresWindowVisibility()

    End Sub

    Private Sub m_oTogglePolling_ShortCutPressed() Handles m_oTogglePolling.ShortCutPressed
        If Not m_ofrmMain.CanFocus Then Exit Sub
        m_ofrmMain.TogglePolling()
    End Sub

    Private Sub m_oToggleResponses_ShortCutPressed() Handles m_oToggleResponses.ShortCutPressed
        If Not m_ofrmMain.CanFocus Then Exit Sub
        ' Acts only when a results form exists, is not disposed and is visible, and otherwise the
        ' key is ignored.
        If Not IsNothing(oResultsForm) Then
            If oResultsForm.IsDisposed Then Exit Sub
            If Not oResultsForm.Visible Then Exit Sub
            oResultsForm.TogglePercentCount()
        End If

    End Sub

    ''' <summary>
    ''' Both Nothing and "" compare equal to Nothing in VB and return "". Each control character
    ''' becomes a single space, so "a&lt;tab&gt;b" yields "a b" with the length unchanged.
    ''' </summary>
    Public Function ReplaceSpecialChars(ByVal SpecialCharString As String) As String
        If SpecialCharString = Nothing Then Return ""
        ReplaceSpecialChars = ""
        Dim I As Integer
        Dim sb As New System.Text.StringBuilder

        For I = 0 To SpecialCharString.Length - 1
            If Char.IsControl(SpecialCharString.Chars(I)) = False Then
                sb.Append(SpecialCharString.Chars(I).ToString)
            Else
                sb.Append(" ")
            End If
        Next
        ReplaceSpecialChars = sb.ToString

    End Function

    Public Function TrimAnswerValZeros(ByVal AnswerVal As String) As String
        'Trim off the trailing zeros when the answer value is a whole number
        If CDbl(AnswerVal) Then
            Return CDbl(AnswerVal).ToString
        Else
            Return "0"
        End If
    End Function

    Public Sub SetAnonymous(ByVal bState As Boolean)

        ' Anonymous mode hides the per-participant grid and disables its button. Leaving it
        ' re-enables the button only while polling.
        If bState Then
            m_ofrmMain.HideResponseGrid()
            m_ofrmMain.btnResponseGrid.Enabled = False
        Else
            m_ofrmMain.btnResponseGrid.Enabled = ResponseDevices.IsPolling

        End If

    End Sub

    Private Sub m_oGrid_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles m_oGrid.FormClosing
        ' Keeps the main form's grid button in step when the grid window is closed directly.
        m_ofrmMain.btnResponseGrid.Selected = False
    End Sub

    Public Function TPMessageBox(ByVal text As String, Optional ByVal caption As String = APPNAME, Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.OK, Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.Information, Optional ByVal defaultButton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1, Optional ByVal oParent As IWin32Window = Nothing) As DialogResult
        ' The owner defaults to the main form, but when the main form is missing or disposed the
        ' owner-less overloads are used and any passed owner is ignored.
        If oParent Is Nothing Then
            oParent = m_ofrmMain
        End If
        ' Common.m_bRightToLeft selects RtlReading. Otherwise options are zero, and the trailing
        ' False in the owner-less overloads hides the Help button.
        If Common.m_bRightToLeft Then
            If m_ofrmMain IsNot Nothing AndAlso Not m_ofrmMain.IsDisposed Then
                TPMessageBox = MessageBox.Show(oParent, text, caption, buttons, icon, defaultButton, MessageBoxOptions.RtlReading)
            Else
                TPMessageBox = MessageBox.Show(text, caption, buttons, icon, defaultButton, MessageBoxOptions.RtlReading, False)
            End If
        Else
            If m_ofrmMain IsNot Nothing AndAlso Not m_ofrmMain.IsDisposed Then
                TPMessageBox = MessageBox.Show(oParent, text, caption, buttons, icon, defaultButton, CType(0, MessageBoxOptions))
            Else
                TPMessageBox = MessageBox.Show(text, caption, buttons, icon, defaultButton, CType(0, MessageBoxOptions), False)
            End If
        End If
        ' Brings the main form back in front after the dialog closes.
        If m_ofrmMain IsNot Nothing AndAlso Not m_ofrmMain.IsDisposed Then
            m_ofrmMain.BringToFront()
        End If
    End Function

    Public Const MAX_FILEPATH_LENGTH As Integer = 255

    Public Function ValidateFilePathLength(ByVal SavePath As String) As Boolean

        ' A path of exactly 255 characters passes, and a Nothing path throws.
        If SavePath.Length > MAX_FILEPATH_LENGTH Then
            Return False
        End If
        Return True

    End Function

    ''' <summary>
    ''' directory must end with a separator because parts are concatenated directly. If "x.tpzx"
    ''' exists it tries "x (2)", then "x (3)", and so on, returning the free name without the
    ''' extension.
    ''' </summary>
    Private Function HandleDuplicateNames(ByVal name As String, ByVal directory As String, ByVal extension As String) As String

        Dim fileName As String = name
        Dim count As Integer = 2
        While File.Exists(directory & fileName & extension)
            fileName = name & " (" & count & ")"
            count += 1
        End While
        Return fileName

    End Function

    Public Sub SetBackupFile()

        ' The name uses the culture's short date and time with "/" and ":" replaced by "-", e.g.
        ' "tpaw_3-4-2020 10-15 AM". Other separators are left unchanged. The extension is passed
        ' for the existence check and then appended to the returned name.
        m_BackupFile = HandleDuplicateNames("tpaw_" & Now.ToShortDateString.Replace("/", "-") & " " & Now.ToShortTimeString.Replace(":", "-"), Repository.Repository.RepositoryBackupDirectory, ".tpzx") & ".tpzx"

    End Sub

    Public Sub SaveBackupFile()

        Dim sData As Byte()
        Dim m As MemoryStream
        Dim oZip As ZipFile = Nothing
        Dim bAdded As Boolean = False
        ' Nothing is saved until a session exists and SetBackupFile has chosen a name.
        If m_oSession Is Nothing OrElse m_BackupFile = "" Then Exit Sub
        Try
            'save session data to dir
            m = m_oSession.Save()
            ' The array is sized from the stream's position, so Save is expected to leave the
            ' stream positioned at the end of its data. The stream is then rewound and read from
            ' the start.
            ReDim sData(CType(m.Position - 1, Integer))
            m.Position = 0
            m.Read(sData, 0, sData.Length)
            File.WriteAllBytes(m_oSession.WorkingDirectory & "TTSession.xml", sData)
            m.Close()
            ' Older files are removed so the archive holds only the freshly written XML.
            ' TTSession.dat is deleted and rewritten with the repository ID as ASCII text.
            Repository.TTDirectory.DeleteIfExists(m_oSession.WorkingDirectory & "TPSession.xml")
            Repository.TTDirectory.DeleteIfExists(m_oSession.WorkingDirectory & "TTSession.dat")
            Repository.TTDirectory.DeleteIfExists(m_oSession.WorkingDirectory & "Metadata.xml")
            File.WriteAllBytes(m_oSession.WorkingDirectory & "TTSession.dat", Encoding.ASCII.GetBytes(m_oSession.RepositoryID.ToString))

            'Zip the directory into the repository backup directory
            oZip = New ZipFile()
            ' Skip leaves out files that can't be read instead of failing the whole archive.
            oZip.ZipErrorAction = ZipErrorAction.Skip
            oZip.AddDirectory(m_oSession.WorkingDirectory)
            ' Entries are walked backwards so removing one doesn't shift the indices still to be
            ' visited. Screenshots are kept out of the backup.
            For i As Integer = oZip.Entries.Count - 1 To 0 Step -1
                If oZip.Item(i).FileName.StartsWith("Screenshots/") Then oZip.RemoveEntry(oZip.Item(i))
            Next
            oZip.Save(Repository.Repository.RepositoryBackupDirectory & m_BackupFile)
            oZip.Dispose()
        Catch ex As Exception
            If oZip IsNot Nothing Then oZip.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Created when the module loads, so it is never Nothing.
    ''' </summary>
    Public m_oScreenshots As New Dictionary(Of String, MemoryStream)

    ''' <summary>
    ''' Specifies if the current question is read-only or not. This is not stored in the database.
    ''' This is used for navigating between adhoc and non-adhoc questions not performed in polling mode.
    ''' </summary>
    ''' <remarks>(Adhoc questions that have been performed once are read-only.)</remarks>
    Public _isCurrentQuestionReadOnly As Boolean = False

End Module
