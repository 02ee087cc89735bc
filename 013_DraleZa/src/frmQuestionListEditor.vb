' Edits one question list, or a session when built with isSessionEditor, as a child form that
' reports to its host through the iTTPhoenixChild events. ShowQuestionList loads a TTSession into
' the oQList blade list. UpdateVersions then fills cboVersion with the master list followed by its
' versions, and the combo's choice becomes _activeQList, the list shown in oQList. Blade selection
' and expansion in oQList drive the HTML editor (oEditor) and the settings pane
' (ucQuestionSettings) through _currentBlade, _editorQuestion and _settingsQuestion. Edits mark
' the session dirty, and Save and RequestClose write it through Repository. Add, paste, import and
' version edits end with a size check that warns when a non-master list crosses 250 questions or
' 50 essays.
Imports Lorvonia.TTSessionLibrary
Imports Turning.Repository
Imports CYVIRO
Imports SyraTix

Partial Public Class frmQuestionListEditor
    Implements iTTPhoenixChild

    ''' <summary>
    ''' Pairs a question's text with its position in the imported session, so a checked entry in the
    ''' import dialog can be mapped back to session.Question(Index). ToString returns DisplayText,
    ''' which is what the list box shows.
    ''' </summary>
    Private Class ListviewObject
        Public Property DisplayText() As String
            Get
                Return _DisplayText
            End Get
            Set(ByVal value As String)
                _DisplayText = value
            End Set
        End Property
        Dim _DisplayText As String

        Public Property Index() As Integer
            Get
                Return _Index
            End Get
            Set(ByVal value As Integer)
                _Index = value
            End Set
        End Property
        Dim _Index As Integer

        Public Overrides Function ToString() As String
            Return _DisplayText
        End Function
    End Class

    ''' <summary>
    ''' The session being edited, which is also the master question list. It is declared WithEvents
    ''' so that its QuestionAdded, QuestionRemoved and SaveState events update the Save &amp; Close
    ''' button and the host's status. Every close path sets it to Nothing.
    ''' </summary>
    Dim WithEvents _questionList As TTSession = Nothing
    ''' <summary>
    ''' The list currently shown in oQList. It is either _questionList itself or one of its
    ''' TTVersion entries chosen in cboVersion. Many handlers read BaseSession from it, so it must
    ''' be set while blades are displayed.
    ''' </summary>
    Dim _activeQList As ITTQuestionList = Nothing
    ''' <summary>
    ''' Set to Nothing in the constructor and passed to Repository.UpdateSession when a session is
    ''' saved.
    ''' </summary>
    Dim _course As TTCourse = Nothing

    Public Event CloseMe() Implements iTTPhoenixChild.CloseMe
    Public ReadOnly Property HasHelpLink As Boolean Implements CYVIRO.iTTPhoenixChild.HasHelpLink
    Public ReadOnly Property HelpLink As String Implements CYVIRO.iTTPhoenixChild.HelpLink
    Public ReadOnly Property HelpLinkText As String Implements CYVIRO.iTTPhoenixChild.HelpLinkText
    Public Event ShowAltForm(ByVal oNewForm As CYVIRO.iTTPhoenixChild) Implements iTTPhoenixChild.ShowAltForm
    Public Event ShowSubForm(ByVal oNewForm As CYVIRO.iTTPhoenixChild) Implements iTTPhoenixChild.ShowSubForm
    Public Event StatusChange(ByVal StateType As CYVIRO.iTTPhoenixChild.eTTStateType, ByVal StateText As String) Implements iTTPhoenixChild.StatusChange

    ''' <summary>
    ''' Data source for cboVersion. Index 0 is always the master list and the versions follow in
    ''' order, so a SelectedIndex above 0 means a version is selected.
    ''' </summary>
    Private _versionList As BindingList(Of ITTQuestionList) = New BindingList(Of ITTQuestionList)

    ''' <summary>
    ''' The blade last selected or expanded. Its PropertyChanged event feeds BladePropertyChanged,
    ''' and the settings-pane handlers near the end write their values into it.
    ''' </summary>
    Private WithEvents _currentBlade As QuestionBlade = Nothing
    ''' <summary>
    ''' The blade whose question is loaded in oEditor. It is compared by reference so that selecting
    ''' the same blade again does not reload the editor.
    ''' </summary>
    Private _editorQuestion As QuestionBlade = Nothing
    ''' <summary>
    ''' The blade whose question ucQuestionSettings currently shows. It is compared by reference so
    ''' that SetQuestion is not called again for the same blade.
    ''' </summary>
    Private _settingsQuestion As QuestionBlade = Nothing

    ''' <summary>
    ''' Rebuilt from scratch on each oQList ListChanged and bound to cboQuestions. ResetItem on it
    ''' refreshes one entry's text.
    ''' </summary>
    Private _blades As BindingList(Of QuestionBlade)

    Dim _isSessionEditor As Boolean = False
    ''' <summary>
    ''' Stays True while the constructor pushes the saved expander states into ucQuestionSettings.
    ''' This stops the SettingsPaneChanged events raised during that step from being written back
    ''' into g_oSettings.
    ''' </summary>
    Dim _inCreation As Boolean = True

    ''' <summary>
    ''' Set to False whenever oEditor is given a question and to True when oEditor raises
    ''' QuestionLoaded. The next and previous buttons ignore clicks until it is True.
    ''' </summary>
    Private _questionHtmlLoaded As Boolean = False
    ''' <summary>
    ''' Set while cboVersion is being rebound, so that cboVersion_SelectedValueChanged ignores the
    ''' temporary selections the rebinding produces.
    ''' </summary>
    Private _suppressVersionChange As Boolean = False

    ''' <summary>
    ''' The check is by reference: passing the session object that is already shown does nothing at
    ''' all, not even a refresh.
    ''' </summary>
    Public Sub ShowQuestionList(ByVal questionList As TTSession)
        If _questionList Is questionList Then
            'The provided question list is already in view
            Exit Sub
        End If

        ' Closes the HTML editor panel first, so it cannot go on showing a question from the
        ' previous list.
        ToggleHTMLEditor(False)

        _questionList = questionList
        ' The content manager shows the file name, while the session editor shows the session's
        ' name.
        If _isSessionEditor = False Then
            lblName.Text = _questionList.PlainFileName
        Else
            lblName.Text = _questionList.Name
        End If

        ' Starts with the master list active. UpdateVersions then rebuilds the version combo and
        ' selects this list in it.
        _activeQList = _questionList
        oQList.ShowQuestionList(_activeQList, False)

        UpdateVersions()
        Me.Focus()
        ' A freshly loaded list is reported to the host as saved.
        RaiseEvent StatusChange(CYVIRO.iTTPhoenixChild.eTTStateType.Saved, _questionList.Name)

        ' Selects the first blade when the list is not empty.
        If oQList.oQList.Items.Count > 0 Then
            oQList.oQList.Items(0).Selected = True
        End If
        DetermineSave()
    End Sub

    ''' <summary>
    ''' Rebuilds the version choices from _questionList. With no versions, the combo is hidden and
    ''' disabled, and the master list is forced active and redisplayed with the editor closed. With
    ''' versions, the combo is refilled and then pointed back at _activeQList.
    ''' </summary>
    Public Sub UpdateVersions()
        _versionList.Clear()

        If _questionList.VersionCount = 0 Then
            pnlVersionWarning.Visible = False
            cboVersion.Enabled = False
            cboVersion.Visible = False
            _activeQList = _questionList

            oQList.ShowQuestionList(_activeQList, False)
            ToggleHTMLEditor(False)
        Else
            pnlVersionWarning.Visible = True
            cboVersion.Enabled = True
            cboVersion.Visible = True

            ' Selection events are suppressed only when a list is already active. When
            ' _activeQList is Nothing, as after a version is deleted, selection changes raised
            ' while rebinding reach cboVersion_SelectedValueChanged normally, and that handler can
            ' make the combo's selection the active list.
            If _activeQList IsNot Nothing Then
                _suppressVersionChange = True
            End If

            _versionList.Add(_questionList)
            For Each version As TTVersion In _questionList.Versions
                _versionList.Add(version)

            Next
            ' Clearing DataSource before assigning it again makes the combo rebind to the
            ' refreshed BindingList. DisplayMember is set to Text around the binding so that items
            ' show their Text property.
            cboVersion.DataSource = Nothing
            cboVersion.DisplayMember = "Text"
            cboVersion.DataSource = _versionList
            cboVersion.DisplayMember = "Text"

            ' The flag is cleared before the previous list is reselected. Because that list is the
            ' same object as _activeQList, the handler's no-change check returns straight away and
            ' oQList is not reloaded.
            _suppressVersionChange = False
            cboVersion.SelectedItem = _activeQList
        End If
    End Sub

    ''' <summary>
    ''' Wires the oQList events by hand and tells oQList whether it works as a content manager,
    ''' which is the opposite of session mode. It then restores the settings pane's expander states
    ''' from g_oSettings.
    ''' </summary>
    Sub New(Optional ByVal isSessionEditor As Boolean = False)


        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _isSessionEditor = isSessionEditor
        ' Double buffering reduces flicker when the form repaints.
        Me.DoubleBuffered = True

        AddHandler oQList.Expand, AddressOf oQList_Expand
        AddHandler oQList.ListChanged, AddressOf oQList_ListChanged
        AddHandler oQList.SelectionChanged, AddressOf oQList_SelectionChanged
        AddHandler oQList.DeleteBlade, AddressOf oQList_DeleteBlade
        AddHandler oQList.PasteBlade, AddressOf oQList_PasteBlade
        AddHandler oQList.InsertBlade, AddressOf oQList_InsertBlade
        oQList.IsContentManager = Not _isSessionEditor

        ucQuestionSettings.IsInSessionEditor = _isSessionEditor
        ucQuestionSettings.QuestionOptionsExpanded = g_oSettings.QuestionOptionsExpanded
        ucQuestionSettings.PollingOptionsExpanded = g_oSettings.PollingOptionsExpanded
        ucQuestionSettings.GroupingOptionsExpanded = g_oSettings.GroupingOptionsExpanded
        ucQuestionSettings.ScoringOptionsExpanded = g_oSettings.ScoringOptionsExpanded
        _inCreation = False

        _course = Nothing
    End Sub

    ''' <summary>
    ''' Closes any chart and screenshot windows, flushes the editor, and asks whether to save only
    ''' when the list is dirty and holds at least one question. It returns False only when the user
    ''' chooses Yes and some version has no questions. Every other path returns True, so choosing No
    ''' closes without saving.
    ''' </summary>
    Public Function RequestClose() As Boolean Implements CYVIRO.iTTPhoenixChild.RequestClose
        If Not IsNothing(_frmCharts) AndAlso Not _frmCharts.IsDisposed Then
            _frmCharts.Close()
        End If
        If Not IsNothing(_frmScreenshots) AndAlso Not _frmScreenshots.IsDisposed Then
            _frmScreenshots.Close()
        End If

        ' Pending editor changes are written into the question before the dirty check and any
        ' save.
        oEditor.SaveQuestionChanges() 'Save any changes that we haven't saved yet in the editor

        ' A list with no questions skips the prompt entirely and closes without being saved.
        If _questionList IsNot Nothing AndAlso _questionList.IsDirty AndAlso _questionList.Questions.Count() > 0 Then
            Select Case TTMsgBox.ShowForm( _
                My.Resources.Localization.SaveBeforeClosing, _
                MsgBoxStyle.YesNo, _
                Me.ProductName, _
                Nothing, _
                "OK")

                Case DialogResult.Yes
                    If Not VersionHaveQuestions() Then
                        Return False
                    End If

                    ' The content manager writes the question list file. The session editor writes
                    ' the session file and then updates the session with _course.
                    If _isSessionEditor = False Then
                        Turning.Repository.Repository.SaveQuestionListFile(_questionList, _questionList.FileName)
                    Else
                        Turning.Repository.Repository.SaveSessionFile(_questionList, _questionList.MetaData, _questionList.FileName, False)
                        Turning.Repository.Repository.UpdateSession(_questionList, _course)
                    End If
                    Return True
                Case DialogResult.No
                    Return True
                ' Any other dialog result also lets the close go ahead without saving.
                Case Else
                    Return True

            End Select
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Required by iTTPhoenixChild; this form takes no action on state changes.
    ''' </summary>
    Public Sub StateChange(ByVal stateChange As CYVIRO.iTTPhoenixChild.eTTStateType) Implements iTTPhoenixChild.StateChange

    End Sub

    ''' <summary>
    ''' Save &amp; Close is enabled only while the master list holds at least one question. For
    ''' example, with 0 questions it is disabled, and with 1 it is enabled.
    ''' </summary>
    Private Sub DetermineSave()
        If _questionList.Questions.Count() = 0 Then
            btnSaveClose.Enabled = False
        Else
            btnSaveClose.Enabled = True
        End If
    End Sub

    Private Sub oQuestionList_QuestionAdded(ByVal question As TTQuestion) Handles _questionList.QuestionAdded
        DetermineSave()
    End Sub

    Private Sub oQuestionList_QuestionRemoved() Handles _questionList.QuestionRemoved
        DetermineSave()
    End Sub

    ''' <summary>
    ''' Every SaveState event is reported to the host as Unsaved, whatever the value of NeedSaved.
    ''' </summary>
    Private Sub oSession_SaveState(ByVal NeedSaved As Boolean) Handles _questionList.SaveState
        RaiseEvent StatusChange(CYVIRO.iTTPhoenixChild.eTTStateType.Unsaved, _questionList.Name)
    End Sub

    ''' <summary>
    ''' Not attached by a Handles clause; btnSaveClose_Click calls it after a successful save. It
    ''' runs RequestClose again and, if that allows the close, drops the session, closes the
    ''' version-add form and asks the host to close this form.
    ''' </summary>
    Private Sub Exit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If RequestClose() Then
            _questionList = Nothing
            frmVersionAdd.CloseForm()
            RaiseEvent CloseMe()
        End If
    End Sub

    ''' <summary>
    ''' Prompts only when the list is dirty. Yes discards the changes and closes the form, while any
    ''' other answer leaves the form open. A clean list closes without any prompt.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        oEditor.SaveQuestionChanges()    'Save any changes that we haven't saved yet in the editor
        If Not Me._questionList Is Nothing AndAlso _questionList.IsDirty Then
            Select Case TTMsgBox.ShowForm( _
                My.Resources.Localization.DiscardChanges, _
                MsgBoxStyle.YesNo, _
                "DraleZa", Nothing, _
                "OK")

                Case DialogResult.Yes
                    _questionList = Nothing
                    frmVersionAdd.CloseForm()
                    RaiseEvent CloseMe()

            End Select

        Else
            _questionList = Nothing
            frmVersionAdd.CloseForm()
            RaiseEvent CloseMe()
        End If

    End Sub

    ''' <summary>
    ''' Switches oQList to the version picked in the combo. It returns early while rebinding is
    ''' suppressed, when nothing is selected, or when the selection is already the active list.
    ''' </summary>
    Private Sub cboVersion_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboVersion.SelectedValueChanged
        If _suppressVersionChange = True Then
            Exit Sub
        End If
        If cboVersion.SelectedItem IsNot Nothing Then
            If cboVersion.SelectedItem Is _activeQList Then
                'No change
                Return
            End If

            ' The new list is displayed first and only then recorded as active. The editor panel
            ' is then closed, because it may hold a question from the previous list.
            oQList.ShowQuestionList(cboVersion.SelectedItem, False)
            _activeQList = cboVersion.SelectedItem

            ToggleHTMLEditor(False)
            ' If the newly shown list has no current blade, the settings pane is cleared so it
            ' does not show a question from the list just left.
            If oQList.HasCurrent = False Then
                ucQuestionSettings.Clear()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns False when some version is empty or when the user declines the points warning, and
    ''' True otherwise. That includes the no-questions case, where a message is shown and nothing is
    ''' written. For example, with versions worth 10, 10 and 12 points, the loop finds the
    ''' difference at iVersion 2 and asks before saving.
    ''' </summary>
    Private Function Save() As Boolean
        oEditor.SaveQuestionChanges()    'Save any changes that we haven't saved yet in the editor
        If _questionList.Questions.Count() > 0 Then
            If Not VersionHaveQuestions() Then
                Return False
            End If
            'Check version points before save
            If _questionList.VersionCount > 1 Then
                Dim bNotTheSame As Boolean = False
                Dim dFirstVersionPoints As Double = _questionList.Version(0).CalculatedPoints
                For iVersion As Integer = 1 To _questionList.VersionCount - 1
                    If dFirstVersionPoints <> _questionList.Version(iVersion).CalculatedPoints Then
                        bNotTheSame = True
                        Exit For
                    End If
                Next

                If bNotTheSame Then
                    If CYVIRO.TTMsgBox.ShowForm( _
                        My.Resources.Localization.QuestionList_DifferentPointsWarning, _
                        MsgBoxStyle.YesNo, _
                        Me.ProductName, _
                        Nothing, _
                        "OK") = Windows.Forms.DialogResult.No Then
                        Return False
                    End If
                End If
            End If

            ' In session mode only UpdateSession is called here.
            If _isSessionEditor = False Then
                Turning.Repository.Repository.SaveQuestionListFile(_questionList, _questionList.FileName)
            Else
                Turning.Repository.Repository.UpdateSession(_questionList, _course)
            End If
        Else
            CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.QuestionList_NoQuestions, _
                 MsgBoxStyle.OkOnly, _
                 "DraleZa", Nothing, _
                 "OK")
        End If
        Return True
    End Function

    ''' <summary>
    ''' Shows a message and returns False at the first version with no questions. When there are no
    ''' versions it returns True.
    ''' </summary>
    Private Function VersionHaveQuestions() As Boolean
        For Each version As TTVersion In _questionList.Versions
            If version.QuestionCount < 1 Then
                CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.Versions_NoQuestions, _
                          MsgBoxStyle.OkOnly, _
                          "DraleZa", Nothing, _
                          "OK")
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' A failed save keeps the form open. A successful one closes it through Exit_Click, which runs
    ''' RequestClose again; that prompts only if the list still reports itself dirty.
    ''' </summary>
    Private Sub btnSaveClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveClose.Click
        If Not Save() Then
            Exit Sub
        End If
        Exit_Click(sender, e)
    End Sub

#Region "oQuestionList"
    ''' <summary>
    ''' Copies oQList's observable collection into a new BindingList for cboQuestions. DisplayMember
    ''' is set before DataSource so the entries show TextWithIndex.
    ''' </summary>
    Private Sub oQList_ListChanged(ByVal questionBladeList As System.Collections.ObjectModel.ObservableCollection(Of QuestionBlade))
        _blades = New BindingList(Of QuestionBlade)
        cboQuestions.DisplayMember = "TextWithIndex"
        For Each blade As QuestionBlade In questionBladeList
            _blades.Add(blade)
        Next
        cboQuestions.DataSource = _blades

    End Sub

    ''' <summary>
    ''' Ignored in the session editor. The question and essay counts are taken before the insert so
    ''' that CheckQuestionListSize can tell whether this insert crossed a limit. The given blade is
    ''' selected before InsertQuestion is called.
    ''' </summary>
    Private Sub oQList_InsertBlade(ByVal blade As QuestionBlade)
        If _isSessionEditor Then
            Exit Sub
        End If

        Dim oldQuestionCount As Integer = _activeQList.Questions.Count()
        Dim oldEssayCount As Integer = _activeQList.QuestionCount(TTQuestionType.Essay)

        _questionList.MakeDirty()
        blade.Selected = True
        oQList.InsertQuestion()

        CheckQuestionListSize(oldQuestionCount, oldEssayCount, _activeQList)
    End Sub

    Private Sub oQList_DeleteBlade(ByVal blade As QuestionBlade)
        ' In the session editor, deleting is not allowed for TPAW sessions.
        If _isSessionEditor AndAlso _activeQList.BaseSession.SessionType = TTSessionType.TPAW Then
            Exit Sub
        End If

        If blade Is Nothing Then
            Exit Sub
        End If

        Dim newSelectIndex As Integer
        Dim newSelectBlade As QuestionBlade = Nothing
        _activeQList.MakeDirty()
        ' The same index is used to remove the blade and to choose what to select afterwards. With
        ' blade.Index = 3, item 2 is removed from oQList. If more than two items remain, item 2 is
        ' selected; otherwise, if the index is above 0, item 1 is selected.
        newSelectIndex = blade.Index - 1

        ' The question is removed from the active list by its base key before its blade is removed
        ' from oQList.
        _activeQList.Question(blade.Question.Base.Key).Remove()
        oQList.RemoveAt(newSelectIndex)

        If oQList.oQList.Items.Count > newSelectIndex Then
            oQList.oQList.Items(newSelectIndex).Selected = True
            newSelectBlade = CType(oQList.oQList.Items(newSelectIndex), QuestionBlade)
        ElseIf newSelectIndex > 0 Then
            oQList.oQList.Items(newSelectIndex - 1).selected = True
            newSelectBlade = CType(oQList.oQList.Items(newSelectIndex - 1), QuestionBlade)
        End If

        ' When nothing is left to select, the settings pane, the current blade and the screenshot
        ' and chart buttons and windows are all reset.
        If newSelectBlade Is Nothing Then
            ucQuestionSettings.Clear()
            _currentBlade = Nothing
            btnScreenshot.Enabled = False
            btnChart.Enabled = False
            ToggleScreenshots(False)
            ToggleCharts(False)
            ucQuestionSettings.Focus()
        Else
            ucQuestionSettings.SetQuestion(newSelectBlade.Question, _activeQList.BaseSession.Narratives)
        End If
    End Sub

    ''' <summary>
    ''' Ignored in the session editor or when there is no source. _questionList.CopyQuestion copies
    ''' the source question. For a version destination, the copy is added to that version, moved
    ''' from the end to just after the destination, and for single-response questions given the
    ''' source's answer map. For a master destination, the last question is moved to just after the
    ''' destination. For example, a destination at index 4 gives newIndex 5.
    ''' </summary>
    Private Sub oQList_PasteBlade(ByVal source As QuestionBlade, ByVal destination As QuestionBlade)
        If _isSessionEditor Then
            Exit Sub
        End If
        If source Is Nothing Then
            Exit Sub
        End If
        Dim newIndex As Integer = 0
        Dim oldQuestionCount As Integer = _activeQList.Questions.Count()
        Dim oldEssayCount As Integer = _activeQList.QuestionCount(TTQuestionType.Essay)

        Dim newQuestion As TTQuestion = _questionList.CopyQuestion(source.Question.Base)
        If destination.IsVersion Then
            ' A destination that is a version blade means the active list is a version, so it is
            ' converted to TTVersion here.
            Dim setVersion As TTVersion = _activeQList
            Dim newVersionedQ As TTVersionedQuestion = setVersion.AddQuestion(newQuestion)
            newIndex = setVersion.IndexOf(destination.Question.Base)
            newIndex += 1
            setVersion.MoveQuestion(setVersion.QuestionCount - 1, newIndex)

            If newVersionedQ.Base.BaseQuestionType = TTQuestionType.SingleResponse Then
                Dim sourceQuestion As TTVersionedMultiChoiceQuestion = CType(setVersion.Questions(setVersion.IndexOf(source.Question.Base)), TTVersionedMultiChoiceQuestion)
                Dim destinationQuestion As TTVersionedMultiChoiceQuestion = CType(newVersionedQ, TTVersionedMultiChoiceQuestion)
                destinationQuestion.MapAnswers(sourceQuestion.AnswerMap)
            End If
        Else
            newIndex = _questionList.IndexOf(destination.Question)
            newIndex += 1
            _questionList.MoveQuestion(_questionList.Questions.Count() - 1, newIndex)
        End If
        ' oQList is redisplayed so that it contains the moved copy, which is then selected at
        ' newIndex before the size check runs.
        oQList.ShowQuestionList(_activeQList, False)
        oQList.oQList.Items(newIndex).Selected = True
        CheckQuestionListSize(oldQuestionCount, oldEssayCount, _activeQList)
    End Sub

    ''' <summary>
    ''' Opens the editor panel on the blade and loads its question into oEditor. The navigation flag
    ''' is reset until the HTML reports that it has loaded. The settings pane is refreshed only if
    ''' it holds a different blade, and then the standards and grouped icons are updated.
    ''' </summary>
    Private Sub oQList_Expand(ByVal blade As QuestionBlade)
        ToggleHTMLEditor(True)
        _currentBlade = blade
        cboQuestions.SelectedItem = blade

        _editorQuestion = _currentBlade

        _questionHtmlLoaded = False
        oEditor.SetQuestion(_currentBlade.Question)

        If _settingsQuestion IsNot _currentBlade Then
            ucQuestionSettings.SetQuestion(_currentBlade.Question, _activeQList.BaseSession.Narratives)
            _settingsQuestion = _currentBlade

        End If

        ToggleImages(blade)

    End Sub

    ''' <summary>
    ''' The standards icon shows when the question has any standards, and the grouped icon shows
    ''' when it belongs to a group.
    ''' </summary>
    Private Sub ToggleImages(ByVal blade As QuestionBlade)
        If blade.Question.Base.Standards.Count > 0 Then
            pbHasStandards.Visible = True
        Else
            pbHasStandards.Visible = False
        End If

        If Not IsNothing(blade.Question.Base.Group) Then
            pbIsGrouped.Visible = True
        Else
            pbIsGrouped.Visible = False
        End If
    End Sub

    Private Sub btnPin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPin.Click
        CloseQuestion()
    End Sub

    ''' <summary>
    ''' Also runs when oEditor raises CloseMe. It hides the editor panel, collapses the shared
    ''' expanded blade if there is one, saves the pending edits and then closes the editor.
    ''' </summary>
    Private Sub CloseQuestion() Handles oEditor.CloseMe
        ToggleHTMLEditor(False)
        If QuestionBlade.ExpandedBlade IsNot Nothing Then
            QuestionBlade.ExpandedBlade.Expanded = False
        End If
        oEditor.SaveQuestionChanges()
        oEditor.Close()
    End Sub

    ''' <summary>
    ''' Brings the combo, the editor and the settings pane into line with the newly selected blade.
    ''' A Nothing blade closes the editor and clears the settings pane.
    ''' </summary>
    Private Sub oQList_SelectionChanged(ByVal oBlade As QuestionBlade)
        ucQuestionSettings.LoseFocus()
        _currentBlade = oBlade
        cboQuestions.SelectedItem = oBlade
        ' In the session editor, the screenshot and chart windows follow the new blade according
        ' to the state of their toggle buttons.
        If _isSessionEditor Then
            ToggleScreenshots(btnScreenshot.Selected)
            ToggleCharts(btnChart.Selected)
        End If


        If oBlade Is Nothing Then
            ToggleHTMLEditor(False)
        End If

        ' A Nothing blade has just hidden this panel, so this block only runs when there is a
        ' blade.
        If pnlEditor.Visible Then
            Dim parentSession As TTSession
            Dim parentVersion As TTVersion
            If CObj(oBlade.Question).Parent.QuestionListType = ITTQuestionList.TTQuestionListType.Version Then
                parentVersion = CObj(oBlade.Question).Parent
            Else
                parentVersion = Nothing
                parentSession = CObj(oBlade.Question).Parent
            End If

            ' Selecting the blade that is already in the editor returns here. That also skips the
            ' settings-pane and screenshot-button updates below.
            If _editorQuestion Is oBlade Then
                Exit Sub
            End If

            _editorQuestion = oBlade
            ' Edits to the previous question are saved before the new question is loaded into the
            ' editor.
            oEditor.SaveQuestionChanges()
            _questionHtmlLoaded = False
            oEditor.SetQuestion(oBlade.Question)

        End If

        If oBlade Is Nothing Then
            ucQuestionSettings.Clear()
            _settingsQuestion = Nothing
        Else
            If _settingsQuestion IsNot oBlade Then
                ucQuestionSettings.SetQuestion(oBlade.Question, _activeQList.BaseSession.Narratives)
                _settingsQuestion = oBlade
            End If
        End If

        ' The screenshot button is enabled only when the selected question has a screenshot.
        If oBlade IsNot Nothing Then
            btnScreenshot.Enabled = oBlade.Question.Base.HasScreenshot
        Else
            btnScreenshot.Enabled = False
        End If
    End Sub
#End Region

#Region "Standards View"
    ''' <summary>
    ''' Only opens the standards view when the main form exists.
    ''' </summary>
    Private Sub btnStandards_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStandards.Click
        If Common.g_frmMainNew IsNot Nothing Then
            Common.g_frmMainNew.ShowStandardsView(oQList, _activeQList, _isSessionEditor)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' A version is passed to the print form only when the combo is visible and a version is
    ''' selected, meaning an index above 0. Index 0 is the master list.
    ''' </summary>
    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        Dim frmPrint As frmPrintQuestionList = New frmPrintQuestionList(_questionList)

        If cboVersion.Visible AndAlso cboVersion.SelectedIndex > 0 Then
            frmPrint.InitialVersion = cboVersion.SelectedItem
        End If

        frmPrint.ShowDialog()
        frmPrint.Dispose()
    End Sub

#Region "Question Settings"
    ''' <summary>
    ''' When the current blade's Text changes and it is the one selected in the combo, that combo
    ''' entry is refreshed. A QuestionType change reloads the whole settings pane, and any other
    ''' property name is passed on to the pane.
    ''' </summary>
    Private Sub BladePropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles _currentBlade.PropertyChanged
        Dim blade As QuestionBlade = CType(cboQuestions.SelectedItem, QuestionBlade)

        If _currentBlade Is blade AndAlso e.PropertyName = "Text" Then
            _blades.ResetItem(cboQuestions.SelectedIndex)
        End If

        If e.PropertyName = "QuestionType" Then
            ucQuestionSettings.SetQuestion(_currentBlade.Question, _activeQList.BaseSession.Narratives)
        Else
            ucQuestionSettings.BladePropertyChanged(e.PropertyName)
        End If
    End Sub

    ''' <summary>
    ''' The bullet style reaches the editor only while the editor panel is open.
    ''' </summary>
    Private Sub BulletStyleChanged() Handles ucQuestionSettings.BulletStyleChanged
        If Me.pnlEditor.Visible Then
            oEditor.UpdateBulletStyle()
        End If
    End Sub
#End Region

    ''' <summary>
    ''' The number label is one-based, so SelectedIndex 0 shows "1.". The blade is selected and
    ''' scrolled into view in oQList. With a single question, index 0 is also the last index, so
    ''' both navigation buttons end up disabled.
    ''' </summary>
    Private Sub cboQuestions_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboQuestions.SelectedIndexChanged
        Dim selectedBlade As QuestionBlade = CType(cboQuestions.SelectedItem, QuestionBlade)

        If selectedBlade IsNot Nothing Then
            lblQuestionNum.Text = cboQuestions.SelectedIndex + 1 & "."
            selectedBlade.Selected = True
            oQList.oQList.ScrollIntoView(selectedBlade)
            ToggleImages(selectedBlade)
        End If

        btnPreviousQuestion.Enabled = True
        btnNextQuestion.Enabled = True

        If cboQuestions.SelectedIndex = 0 Then
            btnPreviousQuestion.Enabled = False
        End If
        If cboQuestions.SelectedIndex = cboQuestions.Items.Count - 1 Then
            btnNextQuestion.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Double-clicking any part of the expanded blade header closes the question.
    ''' </summary>
    Private Sub FakeBlade_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pnlExpandedBlade.DoubleClick, pbHasStandards.DoubleClick, pbIsGrouped.DoubleClick, lblQuestionNum.DoubleClick
        CloseQuestion()
    End Sub

    ''' <summary>
    ''' Delete is enabled only when the editor is closed, a blade is current, and the list is not a
    ''' TPAW session in session mode. Duplicate and the preferences item are content-manager
    ''' features.
    ''' </summary>
    Private Sub mnuQuestion_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles mnuQuestion.Opening
        If Not Me.pnlEditor.Visible AndAlso (Not _isSessionEditor OrElse _activeQList.BaseSession.SessionType <> TTSessionType.TPAW) Then
            'If the editor is open and no question has been selected then Removal was always enabled. 
            'The next check will enable if a question is selected and the editor is closed
            mnuQuestionDelete.Enabled = oQList.HasCurrent
        Else
            mnuQuestionDelete.Enabled = False
        End If

        If Not _isSessionEditor Then
            mnuQuestionDuplicate.Enabled = oQList.HasCurrent
            mnuUpdateQuestionListPreferences.Enabled = True
        Else
            mnuUpdateQuestionListPreferences.Enabled = False
        End If
    End Sub

    Private Sub mnuQuestionDuplicate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuQuestionDuplicate.Click
        'The disabled state does't seem to be working (background highlights instead), checking .Enabled as well to be extra safe
        If mnuQuestionDuplicate.Enabled Then
            oQList.Duplicate()
        End If

    End Sub

    ''' <summary>
    ''' Also reached by Ctrl+N with no arguments. It takes the counts before inserting so the size
    ''' check can detect a crossed limit.
    ''' </summary>
    Private Sub mnuQuestionAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuQuestionAdd.Click
        'The disabled state does't seem to be working (background highlights instead), checking .Enabled as well to be extra safe
        If Not mnuQuestionAdd.Enabled Then
            Exit Sub
        End If

        Dim oldQuestionCount As Integer = _activeQList.Questions.Count()
        Dim oldEssayCount As Integer = _activeQList.QuestionCount(TTQuestionType.Essay)
        _questionList.MakeDirty()

        oQList.InsertQuestion()

        CheckQuestionListSize(oldQuestionCount, oldEssayCount, _activeQList)


    End Sub


    ''' <summary>
    ''' A menu click, which has a sender, always deletes. A keyboard call, which passes Nothing,
    ''' deletes only while oQList has focus, so pressing Delete in other controls does not remove a
    ''' question.
    ''' </summary>
    Private Sub mnuQuestionDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuQuestionDelete.Click
        If Not sender Is Nothing Then
            'The call was a triggered event and not a button press
            'Our clicked event checks focus so don't need to do anything here. 

            oQList.Delete()
        ElseIf oQList.IsFocused Then
            oQList.Delete()
        End If
        Exit Sub
    End Sub

    ''' <summary>
    ''' After the add dialog returns OK, the combo is rebuilt and its last entry selected. That
    ''' selection displays the entry through cboVersion_SelectedValueChanged.
    ''' </summary>
    Private Sub mnuVersionsAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuVersionsAdd.Click
        If frmVersionAdd.Display(_questionList) = System.Windows.Forms.DialogResult.OK Then
            UpdateVersions()
            cboVersion.SelectedIndex = cboVersion.Items.Count - 1
        End If
    End Sub

    ''' <summary>
    ''' True as soon as any question in the version belongs to fewer than two versions; for example,
    ''' a VersionList count of 1 counts as unique. An empty version returns False.
    ''' </summary>
    Private Function HasUniqueQuestions(ByVal version As TTVersion) As Boolean
        For Each versionedQuestion As TTVersionedQuestion In version.Questions
            If versionedQuestion.Base.VersionList.Count < 2 Then
                Return True
            End If
        Next

        Return False

    End Function


    ''' <summary>
    ''' Acts only when a version is active. Question and essay counts are taken before the edit
    ''' dialog opens. After OK, the combo is rebuilt and its previous index restored, because
    ''' UpdateVersions rebinds it, and then the size check runs on the edited version.
    ''' </summary>
    Private Sub mnuVersionsEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuVersionsEdit.Click
        If _activeQList.QuestionListType = ITTQuestionList.TTQuestionListType.Version Then
            Dim oldIndex As Integer = cboVersion.SelectedIndex
            Dim currentVersion As TTVersion = _questionList.Version(cboVersion.SelectedItem.Code)
            Dim origCount As Integer
            Dim origEssayCount As Integer
            If IsNothing(currentVersion) Then
                origCount = 0
                origEssayCount = 0
            Else
                origCount = currentVersion.QuestionCount
                origEssayCount = currentVersion.QuestionCount(TTQuestionType.Essay)
            End If

            If frmVersionEdit.Display(_questionList, cboVersion.SelectedItem.Code) = System.Windows.Forms.DialogResult.OK Then
                UpdateVersions()
                cboVersion.SelectedIndex = oldIndex
                CheckQuestionListSize(origCount, origEssayCount, _questionList.Version(cboVersion.SelectedItem.Code))
            End If
        End If
    End Sub

    ''' <summary>
    ''' When the session has only one version, or this version has no unique questions, a simple
    ''' OK/Cancel confirmation removes it. Otherwise a Yes/No/Cancel prompt is shown: Yes calls
    ''' RemoveVersion with True, No calls it without, and Cancel does nothing. _activeQList is set
    ''' to Nothing before UpdateVersions so that the rebinding is not suppressed.
    ''' </summary>
    Private Sub mnuVersionsDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuVersionsDelete.Click

        If _activeQList.QuestionListType = ITTQuestionList.TTQuestionListType.Version Then
            Dim version As TTVersion
            If _activeQList.BaseSession.VersionCount = 1 OrElse Not HasUniqueQuestions(_activeQList) Then
                Select Case TTMsgBox.ShowForm(My.Resources.Localization.DeleteVersionConfirmation, MsgBoxStyle.OkCancel, _
                                          My.Resources.Localization.DeleteVersion, Nothing, My.Resources.Localization.DeleteVersion)
                    Case Windows.Forms.DialogResult.OK
                        version = _activeQList
                        _questionList.RemoveVersion(version)
                        _activeQList = Nothing

                        UpdateVersions()

                        ' Removing a version changes the session's structure, so the session is
                        ' marked dirty.
                        _questionList.MakeDirty()

                        ucQuestionSettings.Clear()
                        If Not IsNothing(_currentBlade) Then
                            ucQuestionSettings.SetQuestion(_currentBlade.Question, _activeQList.BaseSession.Narratives)
                        End If

                    Case Windows.Forms.DialogResult.Cancel

                    Case Windows.Forms.DialogResult.No

                End Select

            Else
                Select Case TTMsgBox.ShowForm(My.Resources.Localization.DeleteVersion_UniqueQuestions_Confirm, MsgBoxStyle.YesNoCancel, _
                                         My.Resources.Localization.DeleteVersion, Nothing, "OK")
                    Case Windows.Forms.DialogResult.Yes
                        version = _activeQList
                        _questionList.RemoveVersion(version, True)
                        _activeQList = Nothing

                        UpdateVersions()

                        _questionList.MakeDirty()

                        ucQuestionSettings.Clear()
                        If Not IsNothing(_currentBlade) Then
                            ucQuestionSettings.SetQuestion(_currentBlade.Question, _activeQList.BaseSession.Narratives)
                        End If
                    Case Windows.Forms.DialogResult.No
                        version = _activeQList
                        _questionList.RemoveVersion(version)
                        _activeQList = Nothing

                        UpdateVersions()

                        _questionList.MakeDirty()

                        ucQuestionSettings.Clear()
                        If Not IsNothing(_currentBlade) Then
                            ucQuestionSettings.SetQuestion(_currentBlade.Question, _activeQList.BaseSession.Narratives)
                        End If

                End Select

            End If

        End If
    End Sub

    ''' <summary>
    ''' The combo is rebuilt after the rename dialog whatever it returns, so the names shown are
    ''' current.
    ''' </summary>
    Private Sub mnuVersionsRename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuVersionsRename.Click
        frmVersionRename.Display(_questionList)
        UpdateVersions()

    End Sub

    ''' <summary>
    ''' The result is ignored and the form stays open.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Save()
    End Sub

    ''' <summary>
    ''' Add is disabled once the combo holds more than 20 entries. The master list counts as one
    ''' entry, so 20 versions give 21 entries and disable it. Rename needs versions to exist, and
    ''' Delete and Edit also need a version to be selected.
    ''' </summary>
    Private Sub mnuVersions_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles mnuVersions.Opening
        Dim selectedItem As ITTQuestionList = cboVersion.SelectedItem
        If cboVersion.Items.Count > 20 Then
            mnuVersionsAdd.Enabled = False
        Else
            mnuVersionsAdd.Enabled = True
        End If

        If cboVersion.Enabled = False Then
            mnuVersionsRename.Enabled = False
            mnuVersionsDelete.Enabled = False
            mnuVersionsEdit.Enabled = False
        Else
            mnuVersionsRename.Enabled = True
            mnuVersionsDelete.Enabled = False
            mnuVersionsEdit.Enabled = False

            If selectedItem.QuestionListType = ITTQuestionList.TTQuestionListType.Version Then
                mnuVersionsDelete.Enabled = True
                mnuVersionsEdit.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns early for Nothing, and shows a message when the session has no questions. Otherwise
    ''' it lists every question whose type is not Unknown, all of them checked, and lets the user
    ''' choose. It copies the chosen questions into this list or its versions, redisplays the list
    ''' and runs the size checks.
    ''' </summary>
    Private Sub SelectQuestionsToImport(ByVal session As TTSession, Optional ByVal applyTemplate As Boolean = True)
        If session Is Nothing Then
            Exit Sub
        End If
        If session.QuestionCount = 0 Then
            TTMsgBox.ShowForm(My.Resources.Localization.NoValidQuestions, _
                            MsgBoxStyle.OkOnly, _
                            My.Resources.Localization.ImportComplete, Nothing, _
                            "OK")
            Exit Sub
        End If
        Dim iOldQuestionCount As Integer = _questionList.Questions.Count()
        Dim iOldEssayCount As Integer = _questionList.QuestionCount(TTQuestionType.Essay)
        Dim iOldListCount As New List(Of Integer)
        Dim iOldEssayList As New List(Of Integer)

        Dim selectQuestions As New frmImportQuestionList
        selectQuestions.lbxQuestions.Items.Clear()

        ' Skipping Unknown questions makes list positions differ from session positions. For
        ' example, if question 1 of 0, 1 and 2 is Unknown, list item 1 carries Index 2.
        For question As Integer = 0 To session.QuestionCount - 1
            If session.Question(question).TPQuestionType <> TTQuestionType.Unknown Then
                Dim lvItem As New ListviewObject
                lvItem.DisplayText = session.Question(question).Text
                lvItem.Index = question

                selectQuestions.lbxQuestions.Items.Add(lvItem, True)
            End If
        Next

        If selectQuestions.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim setProgress As frmProgress = frmProgress.GetForm
            Dim progressID As Integer = setProgress.StartProgress(My.Resources.Localization.ImportingQuestions, True, False)

            ' Per-version counts are recorded in version order only when the import applies to all
            ' versions, so that iOldListCount(m) matches Version(m) in the checks below.
            If selectQuestions.chkApplyAllVersions.Checked = True Then
                Dim version As TTVersion
                For Each version In _questionList.Versions
                    iOldListCount.Add(version.QuestionCount)
                    iOldEssayList.Add(version.QuestionCount(TTQuestionType.Essay))
                Next
            End If
            For i As Integer = 0 To selectQuestions.lbxQuestions.Items.Count - 1
                If selectQuestions.lbxQuestions.GetItemChecked(i) Then
                    Dim item As ListviewObject = selectQuestions.lbxQuestions.Items(i)
                    Dim questionToAdd As TTQuestion
                    If session.Question(item.Index) IsNot Nothing Then
                        questionToAdd = _questionList.CopyQuestion(session.Question(item.Index))
                        If applyTemplate Then
                            questionToAdd.ApplyTemplate()
                        End If


                        ' With apply-all checked, the same copy is added to every version.
                        ' Otherwise it is added only to the active list, and only when that list
                        ' is a version. The _questionList.CopyQuestion call is the only step taken
                        ' for the master list.
                        If questionToAdd IsNot Nothing AndAlso selectQuestions.chkApplyAllVersions.Checked = True Then
                            For k As Integer = 0 To _questionList.VersionCount - 1
                                _questionList.Version(k).AddQuestion(questionToAdd)

                            Next
                        Else
                            If _activeQList.BaseSession.HasVersions AndAlso Not _activeQList.IsMasterList Then
                                If questionToAdd IsNot Nothing Then
                                    Dim versionReference As TTVersion = _activeQList
                                    versionReference.AddQuestion(questionToAdd)
                                End If
                            End If
                        End If
                    End If
                    questionToAdd = Nothing
                End If
            Next
            setProgress.StopProgress(progressID)
        End If

        ' The master list is checked against the counts taken before the dialog. With apply-all,
        ' the versions are then checked in order until the first one that warns, so at most one
        ' version warning appears.
        oQList.ShowQuestionList(_activeQList, False)
        CheckQuestionListSize(iOldQuestionCount, iOldEssayCount, _questionList)
        ' The DialogResult test ensures the per-version counts were recorded; otherwise those
        ' lists are empty.
        If selectQuestions.chkApplyAllVersions.Checked = True AndAlso selectQuestions.DialogResult = Windows.Forms.DialogResult.OK Then
            For m As Integer = 0 To _questionList.VersionCount - 1
                If Not CheckQuestionListSize(iOldListCount(m), iOldEssayList(m), _questionList.Version(m)) Then
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Marks the session dirty. For matching questions, the settings pane is reloaded because the
    ''' number of answers can change with the question text.
    ''' </summary>
    Private Sub QuestionTextChanged() Handles oEditor.QuestionTextChanged
        If _questionList IsNot Nothing Then
            _questionList.MakeDirty()
        End If

        If _currentBlade.QuestionType = QuestionBladeType.MATCHING Then
            'Matching blades can change their number of answers based on the question
            ucQuestionSettings.SetQuestion(_currentBlade.Question, _activeQList.BaseSession.Narratives)
        End If
    End Sub

    ''' <summary>
    ''' Marks the session dirty and reloads the settings pane so it shows the current answers.
    ''' </summary>
    Private Sub AnswersChanged() Handles oEditor.AnswersChanged
        If _questionList IsNot Nothing Then
            _questionList.MakeDirty()
        End If

        ucQuestionSettings.SetQuestion(_currentBlade.Question, _activeQList.BaseSession.Narratives)
    End Sub


    ''' <summary>
    ''' Warns only when this change made a non-master list cross a limit: old count at or below 250
    ''' and new count above 250, or essays going from at most 50 to more than 50. For example, going
    ''' from 250 to 251 warns, but 251 to 252 does not. Only one message is shown, and the function
    ''' returns False when it warned.
    ''' </summary>
    Private Function CheckQuestionListSize(ByVal oldQuestionCount As Integer, ByVal oldEssayCount As Integer, ByVal questionList As ITTQuestionList) As Boolean
        If Not questionList.IsMasterList AndAlso oldQuestionCount <= 250 AndAlso questionList.Questions.Count() > 250 Then
            DisplayQuestionListSizeMsg()
            Return False
        ElseIf Not questionList.IsMasterList AndAlso oldEssayCount <= 50 AndAlso questionList.QuestionCount(TTQuestionType.Essay) > 50 Then
            DisplayQuestionListSizeMsg()
            Return False
        End If
        Return True
    End Function
    Private Sub DisplayQuestionListSizeMsg()
        CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.QuestionListSizeMessage, MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")
    End Sub

    ''' <summary>
    ''' Each settings-pane event below writes its value straight into the current blade.
    ''' </summary>
    Private Sub ucQuestionSettings_QuestionAccValue(ByVal sVal As String) Handles ucQuestionSettings.QuestionAccValue
        _currentBlade.AccValue = sVal
    End Sub

    Private Sub ucQuestionSettings_QuestionCorrectText(ByVal sCorrectText As String) Handles ucQuestionSettings.QuestionCorrectText
        _currentBlade.CorrectText = sCorrectText
    End Sub

    Private Sub ucQuestionSettings_QuestionIsFalse() Handles ucQuestionSettings.QuestionIsFalse
        _currentBlade.IsFalse = True
    End Sub

    Private Sub ucQuestionSettings_QuestionIsNeither() Handles ucQuestionSettings.QuestionIsNeither
        _currentBlade.IsNeither = True
    End Sub

    Private Sub ucQuestionSettings_QuestionIsTrue() Handles ucQuestionSettings.QuestionIsTrue
        _currentBlade.IsTrue = True
    End Sub

    ''' <summary>
    ''' Re-applies the blade's own QuestionType through ForceQuestionType when the settings pane
    ''' reports a type change.
    ''' </summary>
    Private Sub ucQuestionSettings_QuestionTypeChanged() Handles ucQuestionSettings.QuestionTypeChanged
        _currentBlade.ForceQuestionType(_currentBlade.QuestionType)
    End Sub

    Private Sub ucQuestionSettings_QuestionKeywords(ByVal sVal As String) Handles ucQuestionSettings.QuestionKeywords
        _currentBlade.Keywords = sVal
    End Sub

    Private Sub ucQuestionSettings_QuestionMaxValue(ByVal sVal As String) Handles ucQuestionSettings.QuestionMaxValue
        _currentBlade.MaxValue = sVal
    End Sub

    Private Sub ucQuestionSettings_QuestionMinValue(ByVal sVal As String) Handles ucQuestionSettings.QuestionMinValue
        _currentBlade.MinValue = sVal
    End Sub

    ''' <summary>
    ''' Pending editor changes are flushed first so the preview shows the latest text.
    ''' </summary>
    Private Sub btnPreview_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPreview.Click
        oEditor.SaveQuestionChanges()    'Save any changes that we haven't saved yet in the editor
        Dim preview As New frmQuestionPreview()
        preview.SetQuestion(_currentBlade.Question)
        preview.ShowDialog()
    End Sub

    ''' <summary>
    ''' Required by iTTPhoenixChild; this form takes no action when shown again.
    ''' </summary>
    Public Sub ShowingAgain() Implements iTTPhoenixChild.ShowingAgain

    End Sub

    ''' <summary>
    ''' KeyPreview, set in Load, lets the form see these keys first. Ctrl+N is marked handled.
    ''' Delete leaves Handled False so the focused control still receives it, and Ctrl+D is passed
    ''' on unchanged. The Nothing sender makes the delete handler apply its focus rule.
    ''' </summary>
    Private Sub frmQuestionListEditor_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Ctrl+N Add Question
        If e.Control AndAlso e.KeyCode = Keys.N Then
            mnuQuestionAdd_Click(Nothing, Nothing)
            e.Handled = True 'Added to prevent default action
            ' Del Remove Question
        ElseIf e.KeyCode = Keys.Delete Then
            mnuQuestionDelete_Click(Nothing, Nothing)
            e.Handled = False
            'Ctrl+D Duplicate Question
        ElseIf e.Control AndAlso e.KeyCode = Keys.D Then
            mnuQuestionDuplicate_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' In session mode this reads _activeQList.BaseSession, so ShowQuestionList must run before the
    ''' form loads. Session mode hides versioning, printing and saving, disables adding, duplicating
    ''' and importing, disables deleting for TPAW sessions, and shows the chart and screenshot
    ''' buttons.
    ''' </summary>
    Private Sub frmQuestionListEditor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Have Form capture keypress events
        Me.KeyPreview = True

        If _isSessionEditor Then
            'Hide versions
            oEditor.IsSessionEditor = True
            btnVersions.Visible = False
            mnuQuestionAdd.Enabled = False
            mnuQuestionDuplicate.Enabled = False
            mnuQuestionDelete.Enabled = Not _activeQList.BaseSession.SessionType = TTSessionType.TPAW
            mnuImport.Enabled = False
            btnSave.Visible = False
            btnPrint.Visible = False
            btnChart.Visible = True
            btnScreenshot.Visible = True

        Else
            btnChart.Visible = False
            btnScreenshot.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' A window owned by this form and created on demand. Its FormClosed event is attached by
    ''' AddHandler when it is created.
    ''' </summary>
    Private _frmScreenshots As frmScreenshots

    ''' <summary>
    ''' Declared WithEvents so that its FormClosed event can reset the chart toggle button.
    ''' </summary>
    Private WithEvents _frmCharts As SyraTix.frmResults
    Private Sub btnScreenshot_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnScreenshot.Click
        ToggleScreenshots(btnScreenshot.Selected)

    End Sub

    ''' <summary>
    ''' Showing needs a current blade. The window is created again if it is missing or disposed,
    ''' then pointed at the blade's question and shown, owned by this form. A show request with no
    ''' current blade falls through to the hide branch, and a disposed window is left alone.
    ''' </summary>
    Private Sub ToggleScreenshots(ByVal show As Boolean)
        If show AndAlso _currentBlade IsNot Nothing Then
            If IsNothing(_frmScreenshots) OrElse _frmScreenshots.IsDisposed Then
                _frmScreenshots = New frmScreenshots(_activeQList.BaseSession)
                AddHandler _frmScreenshots.FormClosed, AddressOf frmScreenshots_FormClosed
            End If
            _frmScreenshots.Question = _currentBlade.Question
            If _frmScreenshots.Visible = False Then
                _frmScreenshots.Show(Me)
            End If
        Else
            If Not IsNothing(_frmScreenshots) Then
                If _frmScreenshots.IsDisposed Then
                    Return
                End If
                _frmScreenshots.Hide()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears the toggle button when the user closes the window, so the next click creates a new
    ''' one.
    ''' </summary>
    Private Sub frmScreenshots_FormClosed()
        btnScreenshot.Selected = False
    End Sub

    Private Sub btnChart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnChart.Click
        ToggleCharts(btnChart.Selected)
    End Sub

    ''' <summary>
    ''' Works like ToggleScreenshots, except that a show request with no current blade does nothing.
    ''' The results window is refreshed with the current question on every show.
    ''' </summary>
    Private Sub ToggleCharts(ByVal show As Boolean)
        If show Then
            If _currentBlade IsNot Nothing Then
                If IsNothing(_frmCharts) OrElse _frmCharts.IsDisposed Then
                    _frmCharts = New frmResults(Common.g_oSettings, _currentBlade.Question)
                    _frmCharts.IsSessionEditor = True
                End If

                _frmCharts.UpdateData(_currentBlade.Question, Nothing, True)
                If _frmCharts.Visible = False Then
                    _frmCharts.Show(Me)
                End If
            End If
        Else
            If Not IsNothing(_frmCharts) Then
                If _frmCharts.IsDisposed Then
                    Return
                End If
                _frmCharts.Hide()
            End If
        End If
    End Sub

    Private Sub frmCharts_FormClosed() Handles _frmCharts.FormClosed
        btnChart.Selected = False
    End Sub

    Private Sub HandleQuestionHtmlLoaded() Handles oEditor.QuestionLoaded
        _questionHtmlLoaded = True

    End Sub

    ''' <summary>
    ''' Clicks are ignored until the editor's HTML has loaded. Changing SelectedIndex runs
    ''' cboQuestions_SelectedIndexChanged, which selects the blade; the move stops at the last
    ''' question.
    ''' </summary>
    Private Sub btnNextQuestion_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNextQuestion.Click
        'Shortcut to let us know we can navigate
        If _questionHtmlLoaded = False Then
            Exit Sub
        End If
        If cboQuestions.SelectedIndex <> cboQuestions.Items.Count - 1 Then
            cboQuestions.SelectedIndex += 1
        End If
    End Sub

    Private Sub btnPreviousQuestion_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPreviousQuestion.Click
        'Shortcut to let us know we can navigate
        If _questionHtmlLoaded = False Then
            Exit Sub
        End If
        If cboQuestions.SelectedIndex <> 0 Then
            cboQuestions.SelectedIndex -= 1
        End If
    End Sub

    ''' <summary>
    ''' The editor panel and the question navigation appear together, and the save and cancel docks
    ''' show only while the editor is hidden.
    ''' </summary>
    Private Sub ToggleHTMLEditor(ByVal display As Boolean)
        pnlEditor.Visible = display

        pnlSaveDock.Visible = Not display
        pnlCancelDock.Visible = Not display

        pnlQuestionToggle.Visible = display
        pnlCloseQuestion.Visible = display
    End Sub

    ''' <summary>
    ''' Saves the expander states back to g_oSettings, except while the constructor is still
    ''' running.
    ''' </summary>
    Private Sub ucQuestionSettings_SettingsPaneChanged() Handles ucQuestionSettings.SettingsPaneChanged
        If _inCreation = False Then
            g_oSettings.QuestionOptionsExpanded = ucQuestionSettings.QuestionOptionsExpanded
            g_oSettings.PollingOptionsExpanded = ucQuestionSettings.PollingOptionsExpanded
            g_oSettings.GroupingOptionsExpanded = ucQuestionSettings.GroupingOptionsExpanded
            g_oSettings.ScoringOptionsExpanded = ucQuestionSettings.ScoringOptionsExpanded
        End If
    End Sub

    ''' <summary>
    ''' Chooses an importer by file extension. Upper-case and dot-free, the extension also serves as
    ''' the analytics type; for example, "report.docx" gives "DOCX", and .zip is reported as QTI. An
    ''' unlisted extension leaves oSession Nothing, so nothing is imported. The parser's temp folder
    ''' is deleted whether or not the import succeeded.
    ''' </summary>
    Private Sub mnuImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuImport.Click
        Dim frmOpenQL As New System.Windows.Forms.OpenFileDialog
        Dim sFileType As String = ""
        Dim oSession As TTSession = Nothing
        frmOpenQL.Filter = "All Files|*.tpqx;*.tpq;*.tky;*.tpz;*.tpzx;*.tkz;*.tqz;*.rtf;*.zip;*.doc;*.docx;*.docm|Document Files|*.doc;*.docx;*.docm|DraleZa Files|*.tpqx;*.tpq;*.tky;*.tpz;*.tpzx;*.tkz;*.tqz;|Question List Files|*.tpqx;*.tpq;*.tky|Session Files|*.tpz;*.tpzx;*.tkz|QuestionPoint Files|*.tqz|Rich Text Files|*.rtf|QTI File|*.zip"
        frmOpenQL.FilterIndex = 1

        If frmOpenQL.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim startTime As DateTime = Now
            sFileType = UCase(IO.Path.GetExtension(frmOpenQL.FileName))
            ' A file with no extension gives an empty string, which the length test turns into an
            ' empty type.
            If sFileType.Length > 1 Then
                sFileType = sFileType.Substring(1)
            Else
                sFileType = ""
            End If
            Select Case LCase(IO.Path.GetExtension(frmOpenQL.FileName))
                Case ".tpqx", ".tpq", ".tky"
                    oSession = QuestionListImports.ImportTQL(frmOpenQL.FileName)
                Case ".tpz", ".tpzx", ".tkz"
                    oSession = QuestionListImports.ImportSessionQuestions(frmOpenQL.FileName)
                Case ".tqz"
                    oSession = QuestionListImports.ImportQuestionPoint(frmOpenQL.FileName)
                Case ".rtf"
                    oSession = QuestionListImports.ImportRTFFile(frmOpenQL.FileName)
                Case ".doc", ".docx", ".docm"
                    oSession = QuestionListImports.ImportFile(frmOpenQL.FileName)
                Case ".zip"
                    oSession = QuestionListImports.ImportFile(frmOpenQL.FileName)
                    sFileType = "QTI"
            End Select

            If Not oSession Is Nothing Then
                ' The elapsed time covers only the import call, not the time spent choosing
                ' questions afterwards.
                Dim elapsedTime As TimeSpan = Now - startTime
                Analytics.AddQuestionListImport(sFileType, CInt(elapsedTime.TotalMilliseconds), oSession.QuestionCount)
                SelectQuestionsToImport(oSession)
            End If
            Common.DeleteIfExists(Turning.Repository.Repository.PrintingTempDirectory + "Parser\")
        End If
    End Sub

    Private Sub btnCloseQuestion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCloseQuestion.Click
        CloseQuestion()
    End Sub

    ''' <summary>
    ''' The help topic follows the editor mode.
    ''' </summary>
    Public Sub DisplayHelp() Implements CYVIRO.iTTPhoenixChild.DisplayHelp
        If Me._isSessionEditor Then
            TTUserControls.frmHelp.DisplayHelp(TTUserControls.frmHelp.eHelpType.SessionEditor)
        Else
            TTUserControls.frmHelp.DisplayHelp(TTUserControls.frmHelp.eHelpType.QuestionListEditor)
        End If
    End Sub

    ''' <summary>
    ''' The list is redisplayed only if the dialog reports a change, and the dialog is disposed
    ''' afterwards.
    ''' </summary>
    Private Sub mnuUpdateQuestionListPreferences_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuUpdateQuestionListPreferences.Click
        Dim scoreForm As New frmUpdateQuestionListPreferences
        scoreForm.QuestionList = _activeQList

        scoreForm.ShowDialog(Me)

        If scoreForm.IsChanged Then
            oQList.ShowQuestionList(_activeQList, False)
        End If

        scoreForm.Dispose()

    End Sub
End Class
