' Dialog for managing saved question-list templates through copies of the repository's templates.
' ShowDialog loads copies made by CreateCopy into _templates and the list box, and remaps the
' caller's selected template to its copy. Add, remove and rename then act on those copies, and
' _templates and the list box items are kept in the same order. btnSave_Click is the only place
' the repository's list is rewritten and saved; Cancel writes nothing back. Callers set
' QuestionListTemplate before any add and read SelectedTemplate after the dialog closes.
Imports Lorvonia.TTSessionLibrary

Public Class frmQuestionListFavorites
    Inherits CYVIRO.TTForm

#Region "DATA MEMBERS"

    ''' <summary>
    ''' Every added template is copied from this object, so QuestionListTemplate must be set before
    ''' Add or Enter is used.
    ''' </summary>
    Private _newTemplate As TTQuestionListTemplate
    Private _templates As List(Of TTQuestionListTemplate)
    ''' <summary>
    ''' Templates created in this session, in the order added; RemoveTemplate uses it to choose a
    ''' fallback selection.
    ''' </summary>
    Private _addedTemplates As New List(Of TTQuestionListTemplate)
    ''' <summary>
    ''' The caller sets this to a repository template before ShowDialog. LoadTemplates swaps it for
    ''' that template's copy, and add and remove later point it at an item of _templates or set it
    ''' to Nothing.
    ''' </summary>
    Private _selectedTemplate As TTQuestionListTemplate = Nothing

#End Region

#Region "PUBLIC PROPERTIES"

    Public Property QuestionListTemplate() As TTQuestionListTemplate
        Get
            Return _newTemplate
        End Get
        Set(ByVal value As TTQuestionListTemplate)
            _newTemplate = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the template object that correspends to the one that was 
    ''' selected when the dialog was shown.  This template is not returned if
    ''' the user asks for the template to be removed from the list.
    ''' </summary>
    Public Property SelectedTemplate() As TTQuestionListTemplate
        Get
            Return _selectedTemplate
        End Get
        Set(ByVal value As TTQuestionListTemplate)
            _selectedTemplate = value
        End Set
    End Property

#End Region

#Region "SAVING/LOADING"

    ''' <summary>
    ''' LoadTemplates runs only through this overload, and _templates stays Nothing until it does,
    ''' while the add, remove, rename and save handlers all read it.
    ''' </summary>
    Public Overloads Function ShowDialog()
        LoadTemplates()

        Return MyBase.ShowDialog()
    End Function

#End Region

#Region "BUTTON HANDLERS"

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Nothing is written back to the repository here, so every change made in the dialog is
        ' dropped.
        _addedTemplates.Clear()
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' The repository list is cleared and refilled in the dialog's order, so added templates,
        ' which sit at index 0, come first and removed ones are gone.
        Turning.Repository.Repository.QuestionListTemplates.Clear()
        Turning.Repository.Repository.QuestionListTemplates.AddRange(_templates)
        Turning.Repository.Repository.SaveQuestionListTemplates()
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Dim added As TTQuestionListTemplate = AddTemplate()
        ' For a blank name AddTemplate returns Nothing, so only real additions are tracked.
        If added IsNot Nothing Then _addedTemplates.Add(added)
    End Sub

    Private Sub txtTemplateName_KeyDown(ByVal sender As System.Object, _
                                        ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtTemplateName.KeyDown
        If e.KeyCode = Keys.Enter Then
            Dim added As TTQuestionListTemplate = AddTemplate()
            If added IsNot Nothing Then _addedTemplates.Add(added)
        End If
    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        RemoveTemplate()
    End Sub

#End Region

#Region "ADD / REMOVE TEMPLATES"

    Private Sub LoadTemplates()
        lbxTemplates.Items.Clear()

        _templates = New List(Of TTQuestionListTemplate)

        For Each question As TTQuestionListTemplate In Turning.Repository.Repository.QuestionListTemplates
            Dim newTemplate As TTQuestionListTemplate = question.CreateCopy
            _templates.Add(newTemplate)

            ' If the template object matches the selected template from the main form
            ' then save a reference to our new deep copy.
            If (question Is _selectedTemplate) Then
                _selectedTemplate = newTemplate
            End If
        Next

        lbxTemplates.Items.AddRange(_templates.ToArray())

    End Sub

    Private Function AddTemplate() As TTQuestionListTemplate
        If Trim(txtTemplateName.Text) = "" Then
            Return Nothing
        End If

        Dim newTemplate As TTQuestionListTemplate = _newTemplate.CreateCopy()
        ' A duplicate name gets a numeric suffix: adding Quiz when Quiz already exists gives Quiz
        ' (2).
        Dim newName As String = HandleDuplicateNames(Trim(txtTemplateName.Text))
        newTemplate.Name = newName
        ' Inserting at index 0 in both lists keeps them aligned and puts the newest template at
        ' the top.
        _templates.Insert(0, newTemplate)
        lbxTemplates.Items.Insert(0, newTemplate)
        txtTemplateName.Clear()

        ' Remember the first template that we added so we can set it as the selected one
        ' in the main screen.
        _selectedTemplate = newTemplate
  
        Return newTemplate
    End Function

    Private Sub RemoveTemplate()
        Dim i As Integer

        For i = 0 To lbxTemplates.SelectedItems.Count - 1
            If (_addedTemplates.Contains(CType(lbxTemplates.SelectedItems(i), TTQuestionListTemplate))) Then
                _addedTemplates.Remove(CType(lbxTemplates.SelectedItems(i), TTQuestionListTemplate))
                If (_addedTemplates.Count > 0) Then
                    ' After removing a template added here, the most recent remaining addition
                    ' becomes the selection; otherwise the selection is left as it was unless removed.
                    _selectedTemplate = _addedTemplates(_addedTemplates.Count - 1)
                End If
            End If
            ' When this item is the current selection and no fallback replaced it above,
            ' SelectedTemplate becomes Nothing.
            If (_selectedTemplate Is lbxTemplates.SelectedItems(i)) Then _selectedTemplate = Nothing
            _templates.Remove(lbxTemplates.SelectedItems(i))
            lbxTemplates.Items.Remove(lbxTemplates.SelectedItems(i))
        Next
    End Sub

    Private Function HandleDuplicateNames(ByVal name As String) As String
        Dim newName As String = name
        Dim index As Integer = 2
        Dim existingTemplateNames As New List(Of String)

        For Each question As TTQuestionListTemplate In _templates
            existingTemplateNames.Add(question.Name)
        Next

        ' Names are compared case-sensitively with List(Of String).Contains. With Quiz and Quiz
        ' (2) taken, Quiz first tries Quiz (2) and settles on Quiz (3).
        Do While (existingTemplateNames.Contains(newName))
            newName = name & " (" & index & ")"
            index += 1
        Loop

        Return newName
    End Function

#End Region

#Region "EDIT TEMPLATE NAME"

    Private Sub lbxTemplates_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbxTemplates.DoubleClick
        If (Not IsNothing(lbxTemplates.SelectedItem)) Then
            ShowRenameField()
        End If
    End Sub

    Private Sub tbRename_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbRename.LostFocus
        ' The field is hidden before the rename. lbxTemplates.SelectedItem is still the edited
        ' template, because the list box is not changed while the field is shown.
        HideRenameField()
        RenameTemplate()
    End Sub

    Private Sub tbRename_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbRename.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Moving focus raises tbRename.LostFocus, which commits the rename, so pressing Enter
            ' and clicking away follow one path.
            lbxTemplates.Focus()
        End If
    End Sub

    Private Sub ShowRenameField()
        ' The panel is laid over the selected item's rectangle, offset by lbxTemplates.Location,
        ' so the text box appears over the entry being renamed.
        Dim selectedItem As Rectangle = lbxTemplates.GetItemRectangle(lbxTemplates.SelectedIndex)

        pnlRename.Size = New Size(selectedItem.Width + 2, selectedItem.Height)
        pnlRename.Location = New Point(lbxTemplates.Location.X + selectedItem.X + 1, lbxTemplates.Location.Y + selectedItem.Y + 2)


        '' Show rename fields
        pnlRename.Visible = True

        '' Put template name in text box
        tbRename.Text = lbxTemplates.SelectedItem.ToString()
        tbRename.Focus()
        tbRename.SelectAll()
    End Sub

    Private Sub HideRenameField()
        pnlRename.Visible = False
        lbxTemplates.Enabled = True
    End Sub

    Private Sub RenameTemplate()
        ' Disallow name duplicates
        ' Disallow Empty Names
        ' Don't let user rename two things to the same thing
        Dim toRename As TTQuestionListTemplate = CType(lbxTemplates.SelectedItem, TTQuestionListTemplate)
        ' disallow renaming to the same name
        If (Trim(tbRename.Text) = toRename.Name) Then
            Return
        End If

        Dim newName As String = HandleDuplicateNames(Trim(tbRename.Text))
        ' disallow the empty string
        If (newName = "") Then
            Return
        End If
        toRename.Name = newName
        ' The list is rebuilt because a ListBox does not redraw an item's text when the object
        ' behind it changes. The rebuild clears the selection, so it is restored on the next line.
        UpdateTemplateListBox()

        lbxTemplates.SelectedItem = toRename
    End Sub

    Private Sub UpdateTemplateListBox()
        lbxTemplates.Items.Clear()
        lbxTemplates.Items.AddRange(_templates.ToArray())
    End Sub

#End Region

End Class
