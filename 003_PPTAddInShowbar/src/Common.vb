' Shared helpers for the add-in: saving the current session, choosing a screen, simple string
' formatting and cleanup, a message box wrapper, and right-to-left mirroring of forms, controls
' and HTML. SaveSession works on the module-level m_oSession and m_oPresentations. It copies or
' removes PowerPoint files in the session's working directory, then either saves to the known file
' name or hands over to SaveSessionPrompt to choose one. m_bRightToLeft is the shared switch read
' by TPMessageBox and the RTL helpers; RTLAlignForm and RTLAlignContainer pass each control to
' RTLAlignContainer_Internal, which recurses through child controls.
Option Explicit On

Imports System.Runtime.InteropServices
Imports Turning.Repository
Imports Turning.Repository.TTLog
Imports Lorvonia.TTSessionLibrary
Imports Turning.Repository.TurningFileIO
Imports CYVIRO.TTMsgBox
Imports System.Text
Imports PPTAddInShowbar.My.Resources
Imports ELLEREN.TurningGradeUpload
Imports System.Reflection
Imports Microsoft.VisualBasic.CallType

Module Common

    ''' <summary>
    ''' Global layout direction; when True, message boxes use RTL reading and the RTL helpers mirror
    ''' controls and HTML.
    ''' </summary>
    Public m_bRightToLeft As Boolean = False
    ''' <summary>
    ''' Strips leading zeros and upper-cases the rest: "00120" gives "120" and "0e5" gives "E5",
    ''' while an all-zero numeric string such as "000" is returned whole; Nothing returns Nothing.
    ''' </summary>
    Public Function LTrimZeros(ByVal CurString As String) As String
        If CurString Is Nothing Then
            Return Nothing
        End If

        Dim i As Int32

        'Check to see if string is numeric and consists only of zeros
        If IsNumeric(CurString) = True AndAlso CurString.IndexOf("e", StringComparison.OrdinalIgnoreCase) = -1 AndAlso Replace(CurString, "0", "") = "" Then
            Return CurString.ToUpper() 'Return string if its zeroes
        Else

            For i = 0 To CurString.Length - 1
                If CurString.Substring(i, 1) <> "0" Then
                    Return CurString.Substring(i).ToUpper()
                End If
            Next
        End If

        ' Reached for an empty string, which fails IsNumeric and has no characters to scan.
        Return ""
    End Function
    ''' <summary>
    ''' Gives the 32 hex digits without hyphens, in upper case.
    ''' </summary>
    Public Function ShowGUID(ByVal oGUID As Guid) As String
        Return oGUID.ToString.Replace("-", "").ToUpper()
    End Function

    ''' <summary>
    ''' Loops until the session is saved or a step returns. It returns False with no session or when
    ''' the save is refused, and True when there are no responses, after a message. An exception
    ''' anywhere in the attempt is logged and shown, and then the whole attempt repeats.
    ''' </summary>
    Public Function SaveSession(Optional ByVal SaveAs As Boolean = False, Optional ByVal noCancel As Boolean = False, Optional ByVal isAuto As Boolean = False, Optional ByVal upload As Boolean = False) As Boolean
        LogMessage(TTLog.LogEventType.Debug, "Sessions", Join(m_oPresentations, vbCrLf))
        Dim bSaved As Boolean = False
        Dim DR As System.Windows.Forms.DialogResult

        While bSaved = False
            Try
                If m_oSession Is Nothing Then
                    Return False
                End If

                Dim bIsEmpty As Boolean = Not m_oSession.HasResponses
                If bIsEmpty Then
                    ShowForm(Localization.NoSessionData, MsgBoxStyle.OkOnly, My.Application.Info.ProductName, Nothing, "OK")
                    Return True
                End If

                Try
                    ' With the setting on, each existing presentation is copied into the working
                    ' directory; otherwise PowerPoint files already there are deleted so they are
                    ' not kept with the session.
                    If g_oSettings.IncludePPPresentation AndAlso Not m_oPresentations Is Nothing AndAlso m_oPresentations.Length > 0 Then

                        For Each sPresentation As String In m_oPresentations
                            If IO.File.Exists(sPresentation) Then

                                ' WorkingDirectory is joined to the bare file name without a
                                ' separator, so it must already end with one.
                                Dim sPPName As String = sPresentation.Substring(sPresentation.LastIndexOf("\") + 1)
                                sPPName = m_oSession.WorkingDirectory + sPPName
                                ' File.Copy without overwrite fails on an existing target, so the
                                ' old copy is removed first; a file over the limit therefore
                                ' leaves no copy at all.
                                TTDirectory.DeleteIfExists(sPPName)

                                'Save ppt session file if its less than 100 MB.
                                Dim pFile As New System.IO.FileInfo(sPresentation)

                                ' The limit is 104,857,600 bytes; a presentation exactly that size
                                ' is still copied.
                                If pFile.Length <= 1024 * 1024 * 100 Then
                                    IO.File.Copy(sPresentation, sPPName)
                                End If
                            End If
                        Next
                    Else
                        ' A three-letter extension pattern in Directory.GetFiles also matches
                        ' longer extensions such as .pptx.
                        Dim sPowerpointFiles() As String = IO.Directory.GetFiles(m_oSession.WorkingDirectory, "*.ppt")

                        For Each pptfile In sPowerpointFiles
                            TTDirectory.DeleteIfExists(pptfile)
                        Next
                    End If
                Catch ex As Exception
                    ' Failures with the PowerPoint files are only logged, so the session save
                    ' below still runs.
                    LogMessage(TTLog.LogEventType.Exception, "Exception saving PowerPoint files.", CYVIRO.TTExceptionForm.RecursiveExceptionText(ex, 3))
                End Try
                '
                'Session Filename may have got lost/ Prompt for new file location.
                If m_oSession.FileName = "" OrElse SaveAs Then
                    ' An empty file name or an explicit Save As hands the rest of the save,
                    ' including upload, to the dialog path.
                    Return SaveSessionPrompt(noCancel, upload)
                Else
                    If upload Then
                        UploadGradesAfterSave(m_oSession)
                    End If
                    If noCancel Then
                        DR = SaveSessionFile(m_oSession, m_oSession.MetaData, m_oSession.FileName, True)
                    ElseIf isAuto Then
                        ' Automatic saves go through AutoSaveSessionFile, which takes no metadata
                        ' argument.
                        DR = AutoSaveSessionFile(m_oSession, m_oSession.FileName, True)
                    Else
                        DR = SaveSessionFile(m_oSession, m_oSession.MetaData, m_oSession.FileName, True)
                    End If

                    ' OK also triggers the secondary save; Ignore counts as saved without it; any
                    ' other result aborts with False.
                    If DR = Windows.Forms.DialogResult.OK Then
                        Repository.SecondarySave(m_oSession.FileName)
                        bSaved = True
                    ElseIf DR = Windows.Forms.DialogResult.Ignore Then
                        bSaved = True
                    Else
                        Return False
                    End If
                End If
            Catch ex As Exception
                LogMessage(TTLog.LogEventType.Exception, "Error saving session", CYVIRO.TTExceptionForm.RecursiveExceptionText(ex, 3))
                ShowForm(ex.Message, MsgBoxStyle.OkOnly, My.Application.Info.ProductName, Nothing, "OK")
            End Try
        End While

        Return True
    End Function

    ''' <summary>
    ''' Asks for a target file and saves there. It returns True when there is nothing to save, False
    ''' on cancel or a failed save, and True once the save returns OK or Ignore.
    ''' </summary>
    Private Function SaveSessionPrompt(ByVal noCancel As Boolean, ByVal upload As Boolean) As Boolean
        Dim DR As DialogResult

        If m_oSession Is Nothing Then Return True

        If m_oSession.HasResponses = False Then
            ShowForm(Localization.NoSessionData, MsgBoxStyle.OkOnly, My.Application.Info.ProductName, Nothing, "OK")
            Return True
        End If

        LogMessage(TTLog.LogEventType.Info, "Show Save Prompt", Nothing)

        Dim oSaveFile As New SaveFileDialog

        oSaveFile.Filter = Repository.SessionFilter

        If m_oSession.FileName = "" Then
            oSaveFile.InitialDirectory = Repository.SessionDirectory
            ' A new session gets the repository's default directory and a default name built from
            ' the current time; an existing one starts from its own path and name.
            oSaveFile.FileName = Repository.DefaultSessionName(Now)
        Else
            oSaveFile.InitialDirectory = m_oSession.Path
            oSaveFile.FileName = m_oSession.PlainFileName
        End If

        DR = oSaveFile.ShowDialog(frmTPActivity.Instance)

        If DR <> DialogResult.Cancel Then
            ' The repository ID and metadata are cleared before saving, so the file is written
            ' with an empty ID and no metadata instead of those of the previous file.
            m_oSession.RepositoryID = System.Guid.Empty
            m_oSession.MetaData = Nothing
            ' FileName is set before the upload and save so both see the chosen path.
            m_oSession.FileName = oSaveFile.FileName

            If upload Then
                UploadGradesAfterSave(m_oSession)
            End If
            If noCancel Then
                DR = SaveSessionFile(m_oSession, m_oSession.MetaData, oSaveFile.FileName, True)
            Else
                DR = SaveSessionFile(m_oSession, m_oSession.MetaData, oSaveFile.FileName, True)

            End If

            If DR = Windows.Forms.DialogResult.OK Then
                Repository.SecondarySave(oSaveFile.FileName)
                Return True
            ElseIf DR = Windows.Forms.DialogResult.Ignore Then
                Return True
            Else
                Return False
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' With the secondary-monitor setting on and more than one screen, the second entry of
    ''' AllScreens is used; otherwise the primary screen.
    ''' </summary>
    Public Function GetScreen() As System.Windows.Forms.Screen
        If g_oSettings.UseSecondaryMonitor = True Then
            Dim screens() As Screen = Screen.AllScreens

            If screens.Length > 1 Then
                Return screens(1)
            Else
                Return Screen.PrimaryScreen
            End If
        End If

        Return Screen.PrimaryScreen
    End Function

    ''' <summary>
    ''' Fills one-based placeholders by plain text replacement, not String.Format: "Saved {1} of
    ''' {2}" with "3" and "5" gives "Saved 3 of 5".
    ''' </summary>
    Public Function DisplayString(ByVal Message As String, ByVal Param1 As String) As String
        Return Message.Replace("{1}", Param1)
    End Function

    Public Function DisplayString(ByVal Message As String, ByVal Param1 As String, ByVal Param2 As String) As String
        Return Message.Replace("{1}", Param1).Replace("{2}", Param2)
    End Function

    Public Function DisplayString(ByVal Message As String, ByVal Param1 As String, ByVal Param2 As String, ByVal Param3 As String) As String
        Return Message.Replace("{1}", Param1).Replace("{2}", Param2).Replace("{3}", Param3)
    End Function

    ''' <summary>
    ''' Replaces each control character with one space, so the length is unchanged: "a", tab, "b"
    ''' becomes "a b". Nothing and the empty string both return "".
    ''' </summary>
    Public Function ReplaceSpecialChars(ByVal SpecialCharString As String) As String
        Dim CharArray As Integer = 0
        Dim newInfo As StringBuilder = New StringBuilder()

        If SpecialCharString = Nothing Then
            Return ""
        End If

        While (CharArray <= SpecialCharString.Length - 1)

            If Char.IsControl(SpecialCharString(CharArray)) = False Then
                newInfo.Append(SpecialCharString(CharArray).ToString())
            Else
                newInfo.Append(" ")
            End If

            CharArray = CharArray + 1
        End While

        Return newInfo.ToString()
    End Function
    ''' <summary>
    ''' The comparison with 0 converts the string to a number, so non-numeric input throws; "02.50"
    ''' becomes "2.5" and "0.000" becomes "0".
    ''' </summary>
    Public Function TrimAnswerValZeros(ByVal AnswerVal As String) As String
        If AnswerVal <> 0 Then
            Return CDbl(AnswerVal).ToString
        Else
            Return "0"
        End If
    End Function

    ''' <summary>
    ''' Wraps text at spaces: words are added with a trailing space, and once a line passes 70
    ''' characters it is ended with CRLF.
    ''' </summary>
    Friend Function SplitToolTip(ByVal sOrig As String) As String


        Dim sChar As String = " "
        Dim sNewLine As String = vbCrLf
        Dim sItem As String

        Dim sLine As String = ""
        Dim sOut As String = ""

        Dim aaryData() As String = sOrig.Split(New Char() {CType(sChar, Char)})

        For Each sItem In aaryData
            sLine &= sItem & sChar
            If Len(sLine) > 70 Then
                sOut &= sLine & sNewLine
                sLine = ""
            End If
        Next

        ' A leftover tail shorter than 8 characters, including an empty one, is joined onto the
        ' last line by dropping its CRLF.
        If Len(sLine) < 8 AndAlso sOut.Length >= 2 Then
            sOut = sOut.Substring(0, sOut.Length - 2)
        End If

        Return sOut & sLine
    End Function

    ''' <summary>
    ''' Caption defaults to the product name and the owner to m_ofrmMain. The owned overloads are
    ''' used only while m_ofrmMain exists and is not disposed, so a passed oParent is ignored
    ''' otherwise. RTL mode adds RtlReading.
    ''' </summary>
    Public Function TPMessageBox(text As String, Optional caption As String = "", Optional buttons As MessageBoxButtons = MessageBoxButtons.OK, Optional icon As MessageBoxIcon = MessageBoxIcon.Asterisk, Optional defaultButton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1, Optional oParent As System.Windows.Forms.IWin32Window = Nothing) As System.Windows.Forms.DialogResult
        If String.IsNullOrEmpty(caption) Then caption = My.Application.Info.ProductName
        If oParent Is Nothing Then oParent = m_ofrmMain

        Dim dr As DialogResult

        If m_bRightToLeft Then
            If Not m_ofrmMain Is Nothing AndAlso Not m_ofrmMain.IsDisposed Then
                dr = MessageBox.Show(oParent, text, caption, buttons, icon, defaultButton, MessageBoxOptions.RtlReading)
            Else
                dr = MessageBox.Show(text, caption, buttons, icon, defaultButton, MessageBoxOptions.RtlReading, False)
            End If

        Else
            If Not m_ofrmMain Is Nothing AndAlso Not m_ofrmMain.IsDisposed Then
                dr = MessageBox.Show(oParent, text, caption, buttons, icon, defaultButton, 0)
            Else
                dr = MessageBox.Show(text, caption, buttons, icon, defaultButton, 0, False)
            End If
        End If
        If Not m_ofrmMain Is Nothing AndAlso Not m_ofrmMain.IsDisposed Then
            ' The main form is raised after the box closes so it stays in front of PowerPoint.
            m_ofrmMain.BringToFront()
        End If

        Return dr
    End Function

    ''' <summary>
    ''' Paths up to 255 characters pass; 256 or more fail.
    ''' </summary>
    Public Function ValidateFilePathLength(ByVal SavePath As String) As Boolean
        If SavePath.Length > 255 Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Mirrors the image in place and returns the same instance, so the caller's image is changed
    ''' too.
    ''' </summary>
    Public Function FlipImage(ByRef oSource As System.Drawing.Image) As System.Drawing.Image
        oSource.RotateFlip(RotateFlipType.RotateNoneFlipX)
        Return oSource
    End Function

    Public Sub RTLAlignForm(ByVal oForm As System.Windows.Forms.Form)
        Dim bVisible As Boolean

        ' Runs to apply RTL or to undo a form already laid out right-to-left; otherwise there is
        ' nothing to change.
        If m_bRightToLeft = False And oForm.RightToLeftLayout = False Then
            Exit Sub
        End If

        bVisible = oForm.Visible
        ' The form is hidden and layout suspended while controls move, then its previous
        ' visibility is restored.
        oForm.Visible = False
        oForm.SuspendLayout()

        '
        ' Go through and reverse all the controls on the form.
        oForm.RightToLeftLayout = m_bRightToLeft
        If m_bRightToLeft = True Then
            oForm.RightToLeft = RightToLeft.Yes
        Else
            oForm.RightToLeft = RightToLeft.No
        End If

        Dim oControl As System.Windows.Forms.Control

        For Each oControl In oForm.Controls
            Try
                ' WebBrowser controls are left untouched; a control that throws is skipped after
                ' pumping messages.
                If TypeOf oControl IsNot System.Windows.Forms.WebBrowser Then
                    If m_bRightToLeft = True Then
                        oControl.RightToLeft = RightToLeft.Yes
                    Else
                        oControl.RightToLeft = RightToLeft.No
                    End If

                    RTLAlignContainer_Internal(oControl)
                End If
            Catch ex As Exception
                System.Windows.Forms.Application.DoEvents()
            End Try
        Next

        oForm.ResumeLayout()
        oForm.Visible = bVisible

    End Sub

    ''' <summary>
    ''' Exits when the container's direction already matches m_bRightToLeft. The container itself is
    ''' not changed; only its contents are.
    ''' </summary>
    Public Sub RTLAlignContainer(ByVal oContainer As System.Windows.Forms.Control)
        If m_bRightToLeft = False And oContainer.RightToLeft = RightToLeft.No Then
            Exit Sub
        End If
        If m_bRightToLeft = True And oContainer.RightToLeft = RightToLeft.Yes Then
            Exit Sub
        End If

        RTLAlignContainer_Internal(oContainer)
    End Sub


    ''' <summary>
    ''' ListView, TreeView and TabControl get RightToLeftLayout and then fall through to their
    ''' children; a SplitContainer is handled only through its two panels.
    ''' </summary>
    Private Sub RTLAlignContainer_Internal(ByVal oContainer As System.Windows.Forms.Control)
        If TypeOf oContainer Is System.Windows.Forms.ListView Then
            CType(oContainer, System.Windows.Forms.ListView).RightToLeftLayout = m_bRightToLeft
        ElseIf TypeOf oContainer Is System.Windows.Forms.TreeView Then
            CType(oContainer, System.Windows.Forms.TreeView).RightToLeftLayout = m_bRightToLeft
        ElseIf TypeOf oContainer Is System.Windows.Forms.TabControl Then
            CType(oContainer, System.Windows.Forms.TabControl).RightToLeftLayout = m_bRightToLeft
        ElseIf TypeOf oContainer Is System.Windows.Forms.SplitContainer Then
            Dim oSplitContainer As System.Windows.Forms.SplitContainer = CType(oContainer, System.Windows.Forms.SplitContainer)

            If m_bRightToLeft Then
                RTLAlignContainer_Internal(oSplitContainer.Panel1)
                RTLAlignContainer_Internal(oSplitContainer.Panel2)
            Else
                RTLAlignContainer_Internal(oSplitContainer.Panel1)
                RTLAlignContainer_Internal(oSplitContainer.Panel2)
            End If
            Exit Sub
        End If

        If oContainer.HasChildren() = True Then
            Dim oChildControl As System.Windows.Forms.Control

            For Each oChildControl In oContainer.Controls
                If TypeOf oChildControl IsNot System.Windows.Forms.WebBrowser Then
                    If m_bRightToLeft = True Then
                        oChildControl.RightToLeft = RightToLeft.Yes
                    Else
                        oChildControl.RightToLeft = RightToLeft.No
                    End If

                End If

                ' Button images are flipped on every pass, so aligning the same control twice
                ' restores the original image.
                If TypeOf oChildControl Is CYVIRO.TTButton Then
                    With CType(oChildControl, CYVIRO.TTButton)
                        If .Image IsNot Nothing Then
                            .Image = FlipImage(.Image)
                        End If
                    End With
                End If


                ' Controls docked Fill, Top or Bottom need no horizontal mirroring. Others have a
                ' left-only anchor swapped to right-only and the reverse; both anchors are kept.
                If Not (oChildControl.Dock = Windows.Forms.DockStyle.Fill Or oChildControl.Dock = Windows.Forms.DockStyle.Top Or oChildControl.Dock = Windows.Forms.DockStyle.Bottom) Then
                    If ((oChildControl.Anchor And Windows.Forms.AnchorStyles.Left) = Windows.Forms.AnchorStyles.Left) Then
                        If Not ((oChildControl.Anchor And Windows.Forms.AnchorStyles.Right) = Windows.Forms.AnchorStyles.Right) Then
                            oChildControl.Anchor = (oChildControl.Anchor Or Windows.Forms.AnchorStyles.Right) And Not (Windows.Forms.AnchorStyles.Left)
                        End If
                    Else
                        If ((oChildControl.Anchor And Windows.Forms.AnchorStyles.Right) = Windows.Forms.AnchorStyles.Right) Then
                            oChildControl.Anchor = (oChildControl.Anchor Or Windows.Forms.AnchorStyles.Left) And Not (Windows.Forms.AnchorStyles.Right)
                        End If
                    End If

                    ' Mirrors the position inside the container: width 400, Left 10, control width
                    ' 100 gives Left 290.
                    oChildControl.Left = oContainer.Width - oChildControl.Left - oChildControl.Width

                    If oChildControl.Dock = Windows.Forms.DockStyle.Left Then
                        oChildControl.Dock = Windows.Forms.DockStyle.Right
                    Else
                        If oChildControl.Dock = Windows.Forms.DockStyle.Right Then
                            oChildControl.Dock = Windows.Forms.DockStyle.Left
                        End If
                    End If
                End If

                ' Recursion reaches every level of nested controls.
                RTLAlignContainer_Internal(oChildControl)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Swaps left and right in inline CSS for RTL. Temporary "l" and "r" values stop the second
    ''' replacement from undoing the first. Only the exact spellings shown, with one space, are
    ''' matched.
    ''' </summary>
    Public Function RTLAlignHTML(ByVal sHTML As String) As String
        Dim sAlignedHTML As String

        If m_bRightToLeft = False Then
            Return sHTML
        End If

        sAlignedHTML = sHTML
        sAlignedHTML = sAlignedHTML.Replace("text-align: right;", "text-align: l;")
        sAlignedHTML = sAlignedHTML.Replace("text-align: left;", "text-align: r;")

        sAlignedHTML = sAlignedHTML.Replace("text-align: r;", "text-align: right;")
        sAlignedHTML = sAlignedHTML.Replace("text-align: l;", "text-align: left;")

        sAlignedHTML = sAlignedHTML.Replace("border-left:", "border-r:")
        sAlignedHTML = sAlignedHTML.Replace("border-right:", "border-l:")

        sAlignedHTML = sAlignedHTML.Replace("border-r:", "border-right:")
        sAlignedHTML = sAlignedHTML.Replace("border-l:", "border-left:")

        Return sAlignedHTML
    End Function
End Module
