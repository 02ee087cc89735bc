' Edits the conditional branching rules stored on one question slide of the active PowerPoint
' presentation. cboSlides picks the slide; its "Branches" tag is parsed into m_acrtCurrent, one
' CompoundRuleTemplate per rule with its conditions in oRule, and each rule gets a row in
' lvCBRules. The rule at m_iLastRule is drawn by createLabel as a sentence of links, built from a
' template whose placeholders are marked by a quote followed by "^". Clicking a link opens one of
' several modal dialogs built in code, and the choice is written into m_acrtCurrent and mirrored
' into the row's subitems. m_iLastRule, m_iCurrentRule and m_iCondition must point at the rule and
' condition being edited before any link handler runs; saving or switching slides validates
' through ValidateRules and writes every rule back to the tag with saveData.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports Microsoft.Office.Interop

''' <summary>
''' Dialog form whose own controls show the slide list, the rule list and the rule sentence. Every
''' other dialog it needs is created in code on demand, and the Public fields below keep references
''' to the latest instance of each, so the show functions can read the selection after that dialog
''' has closed.
''' </summary>
Friend Class frmBranchingRules
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sentence of the selected rule, placed inside rtbRuleDesc by the Load handler and rebuilt by
    ''' createLabel; createLabel tags its links "Slides" or "Condition", and m_llallone_ClickAny
    ''' dispatches on those tags.
    ''' </summary>
    Public m_llallone As LinkLabel
    ''' <summary>
    ''' Each group of fields from here down belongs to one code-built modal dialog: comparison
    ''' operator, destination slide, logical operator, answer, condition type, numeric value, rename
    ''' and compound condition. Each show routine replaces its group with fresh controls every time
    ''' it runs.
    ''' </summary>
    Public m_frmComparison As Form
    Public m_lvOperators As System.Windows.Forms.ListView
    Public m_lOperators As System.Windows.Forms.Label
    Public m_bCompOK As TurningControls.StandardButton
    Public m_bCompCancel As TurningControls.StandardButton
    Public m_frmSlides As Form
    Public m_lvAllSlides As System.Windows.Forms.ListView
    Public m_lAllSlides As System.Windows.Forms.Label
    Public m_bSlideOK As TurningControls.StandardButton
    Public m_bSlideCancel As TurningControls.StandardButton
    Public m_frmLogical As Form
    Public m_lbLogicOperators As System.Windows.Forms.ListBox
    Public m_lLogOperators As System.Windows.Forms.Label
    Public m_bLogOK As TurningControls.StandardButton
    Public m_bLogCancel As TurningControls.StandardButton
    Public m_frmAnswers As Form
    Public m_lvAnswers As System.Windows.Forms.ListView
    Public m_lAnswers As System.Windows.Forms.Label
    Public m_bAnsOK As TurningControls.StandardButton
    Public m_bAnsCancel As TurningControls.StandardButton
    Public m_frmAdd As Form
    Public m_lbAdd As System.Windows.Forms.ListBox
    Public m_lAdd As System.Windows.Forms.Label
    Public m_bAddOK As TurningControls.StandardButton
    Public m_bAddCancel As TurningControls.StandardButton
    Public m_frmValue As Form
    Public m_tbValue As System.Windows.Forms.TextBox
    Public m_lValue As System.Windows.Forms.Label
    Public m_bValueOK As TurningControls.StandardButton
    Public m_bValueCancel As TurningControls.StandardButton
    Public m_frmRename As Form
    Public m_tbName As TextBox
    Public m_lName As System.Windows.Forms.Label
    Public m_bNameOK As TurningControls.StandardButton
    Public m_bNameCancel As TurningControls.StandardButton
    Public m_frmCompound As Form
    Public m_lCompound As System.Windows.Forms.Label
    Public m_llCompound As LinkLabel
    Public m_rtbCompound As RichTextBox
    Public m_bCompoundOK As TurningControls.StandardButton
    Public m_bCompoundCancel As TurningControls.StandardButton
    Public m_bCompoundDelete As TurningControls.StandardButton
    Public m_bCompoundChange As TurningControls.StandardButton

    ''' <summary>
    ''' Default settings of one condition type. sName is listed by getRule and shown as the
    ''' condition link's text by createLabel. sTemplate is the wording the compound editor turns
    ''' into links. getRule copies sAnswer, iValue and sCompOp into a condition when this type is
    ''' picked, and -1 in them means not chosen yet.
    ''' </summary>
    Public Structure RuleTemplate
        Dim sName As String
        Dim iConditionalSlideID As Integer
        Dim iDestSlideID1 As Integer
        Dim iDestSlideID2 As Integer
        Dim sTemplate As String
        Dim iTemplateID As Integer
        Dim sAnswer As String
        Dim iValue As Integer
        Dim sCompOp As String
        Dim sLogOp As String
    End Structure
    ''' <summary>
    ''' Three condition types, filled by setupTemplates. An index into this array is the iTemplateID
    ''' kept on each condition, and getRule lists the names in array order, so the list box's
    ''' SelectedIndex is that same index.
    ''' </summary>
    Private Templates(2) As RuleTemplate

    ''' <summary>
    ''' Index within oRule of the condition open in the compound condition dialog; set by
    ''' compoundCondition and read by that dialog's Cancel, Change and Delete handlers.
    ''' </summary>
    Public m_iCondition As Integer
    ''' <summary>
    ''' Screen position the compound condition dialog had when Change replaced it, so the reopened
    ''' dialog appears in the same place. It is used only when both coordinates are non-zero, which
    ''' keeps the centred default for the first opening.
    ''' </summary>
    Private m_ccLocation As Point
    ''' <summary>
    ''' One condition of a rule. iLogOp is the connector to the previous condition as saved in the
    ''' tag: 0 starts a rule, 1 is and, 2 is or. sCompOp holds the code 1 to 6 that
    ''' m_llCompound_ClickAny assigns for greater, less, equal, not equal, greater or equal, and
    ''' less or equal. sAnswer holds the leading answer number, with 0 for the total-correct entry.
    ''' </summary>
    Public Structure CompoundRule
        Dim sTemplate As String
        Dim iTemplateID As Integer
        Dim sAnswer As String
        Dim iValue As Integer
        Dim sCompOp As String
        Dim iLogOp As Integer
        ''' <summary>
        ''' Calls in this file pass -1 as the template, which implicit conversion turns into the
        ''' string "-1", and leave the rest at the unset defaults: template ID -1, empty answer,
        ''' value -1, empty comparison and connector -1. That is the fresh placeholder condition
        ''' that createLabel shows as the plain condition label.
        ''' </summary>
        Sub New(template As String, Optional templateid As Integer = -1, Optional ans As String = "", Optional val As Integer = -1,
                Optional comp As String = "", Optional log As Integer = -1)
            Me.sTemplate = template
            Me.iTemplateID = templateid
            Me.sAnswer = ans
            Me.iValue = val
            Me.sCompOp = comp
            Me.iLogOp = log
        End Sub
    End Structure

    ''' <summary>
    ''' One branching rule: the slide it is attached to, a first and a second destination slide, its
    ''' conditions in oRule with iCount of them in use, and sTemplate, the sentence createLabel
    ''' turns into links. iAndOrCount counts the AND and OR additions, which those buttons cap at
    ''' 29.
    ''' </summary>
    Public Structure CompoundRuleTemplate
        Dim sName As String
        Dim iConditionalSlideID As Integer
        Dim iDestSlideID1 As Integer
        Dim iDestSlideID2 As Integer
        Dim oRule() As CompoundRule
        Dim iCount As Integer
        Dim sTemplate As String
        Dim iTemplateID As Integer
        Dim iAndOrCount As Integer
    End Structure

    ''' <summary>
    ''' cboSlides index whose rules are currently loaded, -1 before the first choice. The slide
    ''' selection handler compares against it to ignore reselecting the same slide, restores it when
    ''' validation fails, and uses it to find the slide whose tag is removed when no rules remain.
    ''' </summary>
    Private m_iLastSlide As Integer = -1
    ''' <summary>
    ''' Problems found by ValidateLastRule, one line each, shown together in a single message.
    ''' </summary>
    Private m_sInvalid As String
    ''' <summary>
    ''' Index of the rule being shown and edited. It indexes both m_acrtCurrent and the rows of
    ''' lvCBRules, so every add, delete and reload keeps the array and the rows in the same order.
    ''' </summary>
    Private m_iLastRule As Integer
    Private m_blnDelete As Boolean = False
    ''' <summary>
    ''' Copy of the condition taken when the compound condition dialog opens. CompoundRule is a
    ''' structure of strings and integers, so assigning the copy back in Cancel undoes every edit
    ''' made in that dialog.
    ''' </summary>
    Private m_crCurrent As CompoundRule
    ''' <summary>
    ''' Rules of the slide chosen in cboSlides, one element per row of lvCBRules. It is reset to a
    ''' single empty element when another slide is loaded and set to Nothing when the last rule is
    ''' deleted, which is why many handlers test it for Nothing first.
    ''' </summary>
    Private m_acrtCurrent(0) As CompoundRuleTemplate
    ''' <summary>
    ''' Index of the link last clicked in m_llallone. createLabel adds the condition links before
    ''' the destination slide link, so for a condition link this index equals the condition's index
    ''' in oRule; showValue and m_llCompound_ClickAny use it that way.
    ''' </summary>
    Private m_iCurrentRule As Integer = -1
    ''' <summary>
    ''' Set to True just before code closes the compound condition dialog on purpose (OK, Change,
    ''' Delete), so its Closing handler does not treat that close as abandoning a new condition; the
    ''' handler resets it to False afterwards.
    ''' </summary>
    Private m_bClosing As Boolean = False
    ''' <summary>
    ''' True while the compound condition dialog edits a condition that still showed the plain
    ''' condition label when clicked. Closing that dialog any way other than OK, Change or Delete
    ''' then removes or resets the condition again.
    ''' </summary>
    Private m_bNew As Boolean = False

    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' Fills cboSlides with one entry per multiple-choice, true/false, ranking or group assignment
    ''' slide: the slide index, a space, then the question text. The rest of the form reads the
    ''' index back by splitting the entry at the first space, so the number must stay first.
    ''' Vertical tabs, tabs and line breaks become spaces so each entry stays on one line; a slide
    ''' without a shape named TPQuestion throws inside the Try and is left out.
    ''' </summary>
    Private Sub populateComboBox()
        Dim nextSlide As PowerPoint.Slide
        Dim slide As ITPSlide
        ' Only runs with an open presentation; otherwise the list stays empty.
        If Common.PPApp.Presentations.Count > 0 Then
            For Each nextSlide In Common.PPApp.ActivePresentation.Slides
                slide = TPSlides.LoadSlide(nextSlide, False)
                If slide IsNot Nothing Then
                    Select Case slide.SlideType
                        Case ITPSlide.TPSlideType.MultiChoiceSlide, ITPSlide.TPSlideType.TrueFalse, ITPSlide.TPSlideType.RankingDataSlide,
                             ITPSlide.TPSlideType.GroupAssignmentSlide
                            Try
                                Me.cboSlides.Items.Add(nextSlide.SlideIndex & " " & nextSlide.Shapes.Item("TPQuestion").TextFrame.TextRange.Text.Replace(ChrW(11), " ") _
                                                        .Replace(ChrW(9), " ").Replace(ChrW(13) & ChrW(10), " ").Replace(ChrW(13), " ").Replace(ChrW(10), " "))
                            Catch ex As Exception
                            End Try
                    End Select
                End If
            Next
            nextSlide = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Shows a modal list of slides to branch to and returns the chosen entry, such as "4 question
    ''' text", or the literal string "Nothing". Cancel blanks the selected entry's text, and a blank
    ''' entry also yields "Nothing", so callers only have to test for that string before taking the
    ''' number before the first space.
    ''' </summary>
    Function showSlides() As String
        m_frmSlides = New Form
        m_frmSlides.SuspendLayout()
        m_frmSlides.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        m_frmSlides.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        m_frmSlides.ClientSize = New System.Drawing.Size(389, 261)
        m_frmSlides.FormBorderStyle = FormBorderStyle.FixedDialog
        m_frmSlides.Text = My.Resources.Branching.Branch_SlideSelection
        m_frmSlides.StartPosition = FormStartPosition.CenterParent
        m_frmSlides.MinimizeBox = False
        m_frmSlides.MaximizeBox = False
        m_frmSlides.ShowInTaskbar = False

        m_lAllSlides = New Label
        m_lAllSlides.Text = "Choose Slide"
        m_lAllSlides.SetBounds(30, 10, 200, 20)

        m_lvAllSlides = New ListView
        m_lvAllSlides.SetBounds(30, 30, 335, 190)
        m_lvAllSlides.Columns.Add("Slides", m_lvAllSlides.Width - 20, HorizontalAlignment.Left)
        m_lvAllSlides.View = View.Details
        m_lvAllSlides.HeaderStyle = ColumnHeaderStyle.None
        m_lvAllSlides.Columns.Item(0).Width = m_lvAllSlides.Width
        m_lvAllSlides.Visible = True
        ' A double-click on an entry acts like Save.
        AddHandler m_lvAllSlides.MouseDoubleClick, AddressOf m_lvAllSlides_MouseUp
        ' populateListView reads the conditional slide from cboSlides, so a slide must be chosen
        ' there before this dialog opens.
        populateListView(m_lvAllSlides)

        m_bSlideOK = New TurningControls.StandardButton
        m_bSlideOK.ButtonStyle = TurningControls.TurningButtonStyle.Style1
        m_bSlideCancel = New TurningControls.StandardButton
        m_bSlideCancel.ButtonStyle = TurningControls.TurningButtonStyle.Style1

        m_bSlideOK.Text = "Save"
        m_bSlideCancel.Text = "Cancel"
        m_bSlideOK.SetBounds(205, 235, 80, 24)
        m_bSlideCancel.SetBounds(290, 235, 80, 24)
        m_frmSlides.AcceptButton = m_bSlideOK
        m_frmSlides.CancelButton = m_bSlideCancel
        AddHandler m_bSlideOK.Click, AddressOf m_bSlideOK_Click
        AddHandler m_bSlideCancel.Click, AddressOf m_bSlideCancel_Click

        m_frmSlides.Controls.Add(m_lAllSlides)
        m_frmSlides.Controls.Add(m_lvAllSlides)
        m_frmSlides.Controls.Add(m_bSlideOK)
        m_frmSlides.Controls.Add(m_bSlideCancel)

        Common.AdjustForm(m_frmSlides, ControlModule.scaleFactor)
        m_frmSlides.ResumeLayout(True)
        m_frmSlides.ShowDialog()
        ' The form is disposed as soon as it closes; the result below is read through the
        ' m_lvAllSlides field, which still refers to the list view.
        m_frmSlides.Dispose()

        ' Example: choosing slide 4 and pressing Save returns "4 " plus its question text;
        ' choosing it and then pressing Cancel returns "Nothing", because the cancel handler
        ' blanked that entry.
        If m_lvAllSlides.SelectedItems.Count = 0 Then
            Return "Nothing"
        ElseIf m_lvAllSlides.SelectedItems(0).Text <> Nothing Then
            Return m_lvAllSlides.SelectedItems(0).Text
        End If
        Return "Nothing"
    End Function

    ''' <summary>
    ''' Lists the slides a rule can branch to: multiple-choice, true/false and ranking slides other
    ''' than the one chosen in cboSlides, with flattened question text, plus every slide LoadSlide
    ''' does not recognise. Group assignment slides and other recognised types are not listed. If
    ''' cboSlides has no selection, the exception inside the Try skips the question slides, but
    ''' unrecognised slides are still added.
    ''' </summary>
    Private Sub populateListView(ByRef box As ListView)

        Dim nextSlide As PowerPoint.Slide
        Dim slide As ITPSlide
        For Each nextSlide In Common.PPApp.ActivePresentation.Slides
            slide = TPSlides.LoadSlide(nextSlide, False)
            If slide IsNot Nothing Then
                Select Case slide.SlideType
                    Case ITPSlide.TPSlideType.MultiChoiceSlide, ITPSlide.TPSlideType.TrueFalse, ITPSlide.TPSlideType.RankingDataSlide
                        Try
                            ' A rule cannot branch back to its own slide: with slide 3 chosen in
                            ' cboSlides, slide 3 is not offered.
                            If nextSlide.SlideIndex <> CInt(Split(cboSlides.SelectedItem.ToString, " ")(0)) Then
                                box.Items.Add(nextSlide.SlideIndex & " " & nextSlide.Shapes.Item("TPQuestion").TextFrame.TextRange.Text.Replace(ChrW(11), " ") _
                                          .Replace(ChrW(9), " ").Replace(ChrW(13) & ChrW(10), " ").Replace(ChrW(13), " ").Replace(ChrW(10), " "))
                            End If
                        Catch ex As Exception
                        End Try
                End Select
            Else
                ' Unrecognised slides have no question shape, so they are listed with the generic
                ' slide label after their index.
                box.Items.Add(nextSlide.SlideIndex & " " & My.Resources.Branching.Branch_Slide)
            End If
        Next
        nextSlide = Nothing

    End Sub

    ''' <summary>
    ''' Closes the slide dialog; the selection stays in place for showSlides to read.
    ''' </summary>
    Private Sub m_bSlideOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        m_frmSlides.Close()
    End Sub

    ''' <summary>
    ''' Double-clicking an entry while one is selected presses Save for the user.
    ''' </summary>
    Private Sub m_lvAllSlides_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim item As ListViewItem = m_lvAllSlides.GetItemAt(e.X, e.Y)
        If item IsNot Nothing Then
            If item.Text <> " " Or item.Text <> "" Then
                If m_lvAllSlides.SelectedItems.Count > 0 Then
                    m_bSlideOK.PerformClick()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Blanks the selected entry so showSlides reports "Nothing" instead of the entry the user had
    ''' highlighted.
    ''' </summary>
    Private Sub m_bSlideCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If m_lvAllSlides.SelectedItems.Count > 0 Then
            m_lvAllSlides.SelectedItems(0).Text = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Shows the answers of the slide chosen in cboSlides and returns the chosen entry's text or
    ''' "Nothing". Entries look like "2 answer text", and the first entry is the total-correct
    ''' label, which m_llCompound_ClickAny stores as answer 0. Cancel blanks the selection exactly
    ''' as in showSlides.
    ''' </summary>
    Function showAnswers() As String
        m_frmAnswers = New Form
        m_frmAnswers.SuspendLayout()
        m_frmAnswers.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        m_frmAnswers.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        m_frmAnswers.ClientSize = New System.Drawing.Size(187, 231)
        m_frmAnswers.FormBorderStyle = FormBorderStyle.FixedDialog
        m_frmAnswers.StartPosition = FormStartPosition.CenterParent
        m_frmAnswers.Text = My.Resources.Branching.Branch_AnsSel
        m_frmAnswers.MinimizeBox = False
        m_frmAnswers.MaximizeBox = False
        m_frmAnswers.ShowInTaskbar = False
        m_lAnswers = New Label
        m_lAnswers.Text = "Answers"
        m_lAnswers.SetBounds(20, 10, 80, 20)
        m_lvAnswers = New ListView
        m_lvAnswers.Columns.Add("Answer Values", m_lvAnswers.Width - 20, HorizontalAlignment.Left)
        m_lvAnswers.View = View.Details
        m_lvAnswers.HeaderStyle = ColumnHeaderStyle.None
        m_lvAnswers.Columns.Item(0).Width = m_lvAnswers.Width
        m_lvAnswers.MultiSelect = False
        AddHandler m_lvAnswers.MouseDoubleClick, AddressOf m_lvAnswers_MouseClick
        ' The answer list depends on cboSlides, so the conditional slide must already be chosen.
        populateAnswers()
        m_lvAnswers.SetBounds(15, 30, 165, 165)
        m_bAnsOK = New TurningControls.StandardButton
        m_bAnsOK.ButtonStyle = TurningControls.TurningButtonStyle.Style1
        m_bAnsCancel = New TurningControls.StandardButton
        m_bAnsCancel.ButtonStyle = TurningControls.TurningButtonStyle.Style1
        m_bAnsOK.Text = "Ok"
        m_bAnsCancel.Text = "Cancel"
        m_bAnsOK.SetBounds(15, 205, 80, 24)
        m_bAnsCancel.SetBounds(100, 205, 80, 24)
        AddHandler m_bAnsOK.Click, AddressOf m_bAnsOK_Click
        AddHandler m_bAnsCancel.Click, AddressOf m_bAnsCancel_Click
        m_frmAnswers.AcceptButton = m_bAnsOK
        m_frmAnswers.CancelButton = m_bAnsCancel
        m_frmAnswers.Controls.Add(m_lAnswers)
        m_frmAnswers.Controls.Add(m_lvAnswers)
        m_frmAnswers.Controls.Add(m_bAnsOK)
        m_frmAnswers.Controls.Add(m_bAnsCancel)

        Common.AdjustForm(m_frmAnswers, ControlModule.scaleFactor)
        m_frmAnswers.ResumeLayout(True)
        m_frmAnswers.ShowDialog()
        m_frmAnswers.Dispose()
        ' A blanked entry from Cancel and an empty selection both give "Nothing".
        If m_lvAnswers.SelectedItems.Count = 0 Then
            Return "Nothing"
        ElseIf m_lvAnswers.SelectedItems(0).Text <> Nothing Then
            Return m_lvAnswers.SelectedItems(0).Text
        Else : Return "Nothing"
        End If
    End Function

    ''' <summary>
    ''' Adds the total-correct entry, then, for a single-response question on the slide chosen in
    ''' cboSlides, one entry per answer numbered from 1. Example: answers Red and Blue give the
    ''' total-correct entry, "1 Red" and "2 Blue". For any other question type, or a slide that is
    ''' not a question slide, only the total-correct entry is listed.
    ''' </summary>
    Private Sub populateAnswers()

        ' The conditional slide's index is the number before the first space of the cboSlides
        ' entry.
        Dim iSlide As Integer = CInt(Split(CStr(cboSlides.SelectedItem), " ")(0))
        Dim iIndex As Integer = 1
        m_lvAnswers.Items.Add(My.Resources.Branching.Branch_TotCor)
        For Each nextSlide As PowerPoint.Slide In Common.PPApp.ActivePresentation.Slides
            If nextSlide.SlideIndex = iSlide Then
                Dim aSlide As ITPSlide = TPSlides.LoadSlide(nextSlide, False)
                If aSlide Is Nothing OrElse Not aSlide.IsQuestionSlide Then Exit Sub
                Dim pSlide As TPPollingSlide = CType(aSlide, TPPollingSlide)
                If pSlide.Question.BaseQuestionType <> Lorvonia.TTSessionLibrary.TTQuestionType.SingleResponse Then
                    Exit Sub
                End If
                Dim oMultiChoiceQuestion As Lorvonia.TTSessionLibrary.MultiChoiceQuestion = CType(pSlide.Question, Lorvonia.TTSessionLibrary.MultiChoiceQuestion)
                For Each nextAns As Lorvonia.TTSessionLibrary.TTAnswer In oMultiChoiceQuestion.Answers
                    m_lvAnswers.Items.Add(iIndex.ToString & " " & nextAns.Text)
                    iIndex += 1
                Next
                ' Only one slide can have this index, so the search ends after it.
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Closes the answer dialog, leaving the selection for showAnswers.
    ''' </summary>
    Private Sub m_bAnsOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        m_frmAnswers.Close()
    End Sub

    ''' <summary>
    ''' Double-clicking an answer while one is selected presses Ok.
    ''' </summary>
    Private Sub m_lvAnswers_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim item As ListViewItem = m_lvAnswers.GetItemAt(e.X, e.Y)
        If item IsNot Nothing Then
            If item.Text <> " " Or item.Text <> "" Then
                If m_lvAnswers.SelectedItems.Count > 0 Then
                    m_bAnsOK.PerformClick()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Blanks the selected answer so showAnswers returns "Nothing".
    ''' </summary>
    Private Sub m_bAnsCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If m_lvAnswers.SelectedItems.Count > 0 Then
            m_lvAnswers.SelectedItems(0).Text = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Shows the six comparison operators and returns the chosen one's display text or "Nothing".
    ''' The caller maps the text back to the codes 1 to 6 by comparing it with the same resource
    ''' strings, so the list order only affects display.
    ''' </summary>
    Function showComparison() As String
        m_frmComparison = New Form
        m_frmComparison.SuspendLayout()
        m_frmComparison.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        m_frmComparison.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        m_frmComparison.ClientSize = New System.Drawing.Size(184, 181)
        m_frmComparison.FormBorderStyle = FormBorderStyle.FixedDialog
        m_frmComparison.Text = My.Resources.Branching.Branch_lblCompOp
        m_frmComparison.StartPosition = FormStartPosition.CenterParent
        m_frmComparison.ShowInTaskbar = False
        m_frmComparison.MinimizeBox = False
        m_frmComparison.MaximizeBox = False

        m_lvOperators = New ListView
        m_lvOperators.View = View.List
        m_lvOperators.Items.Add(My.Resources.Branching.Branch_GT)
        m_lvOperators.Items.Add(My.Resources.Branching.Branch_LT)
        m_lvOperators.Items.Add(My.Resources.Branching.Branch_EQ)
        m_lvOperators.Items.Add(My.Resources.Branching.Branch_NE)
        m_lvOperators.Items.Add(My.Resources.Branching.Branch_GE)
        m_lvOperators.Items.Add(My.Resources.Branching.Branch_LE)
        m_lvOperators.SetBounds(30, 30, 130, 105)
        m_lvOperators.MultiSelect = False
        AddHandler m_lvOperators.MouseDoubleClick, AddressOf m_lvOperators_DoubleClick

        m_lOperators = New Label
        m_lOperators.Text = My.Resources.Branching.Branch_ChooseOp
        m_lOperators.SetBounds(30, 10, 200, 20)
        m_bCompOK = New TurningControls.StandardButton
        m_bCompOK.ButtonStyle = TurningControls.TurningButtonStyle.Style1
        m_bCompCancel = New TurningControls.StandardButton
        m_bCompCancel.ButtonStyle = TurningControls.TurningButtonStyle.Style1

        m_bCompOK.Text = "Ok"
        m_bCompCancel.Text = "Cancel"
        m_bCompOK.SetBounds(13, 150, 80, 24)
        m_bCompCancel.SetBounds(98, 150, 80, 24)
        AddHandler m_bCompOK.Click, AddressOf m_bCompOK_Click
        AddHandler m_bCompCancel.Click, AddressOf m_bCompCancel_Click
        m_frmComparison.Controls.Add(m_bCompOK)
        m_frmComparison.Controls.Add(m_bCompCancel)
        m_frmComparison.AcceptButton = m_bCompOK
        m_frmComparison.CancelButton = m_bCompCancel
        m_frmComparison.Controls.Add(m_lOperators)
        m_frmComparison.Controls.Add(m_lvOperators)

        Common.AdjustForm(m_frmComparison, ControlModule.scaleFactor)
        m_frmComparison.ResumeLayout(True)
        m_frmComparison.ShowDialog()
        m_frmComparison.Dispose()
        ' Cancel blanks the chosen operator, which falls through to "Nothing" like an empty
        ' selection.
        If m_lvOperators.SelectedItems.Count = 0 Then
            Return "Nothing"
        ElseIf m_lvOperators.SelectedItems(0).Text <> Nothing Then
            Return m_lvOperators.SelectedItems(0).Text
        End If

        Return "Nothing"
    End Function

    Private Sub m_bCompOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        m_frmComparison.Close()
    End Sub

    Private Sub m_lvOperators_DoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim item As ListViewItem = m_lvOperators.GetItemAt(e.X, e.Y)
        If item IsNot Nothing Then
            If item.Text <> " " Or item.Text <> "" Then
                If m_lvOperators.SelectedItems.Count > 0 Then
                    m_bCompOK.PerformClick()
                End If
            End If
        End If
    End Sub

    Private Sub m_bCompCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If m_lvOperators.SelectedItems.Count > 0 Then
            m_lvOperators.SelectedItems(0).Text = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Shows None, AND and OR and returns the chosen text, or "Nothing" when there is no selection;
    ''' Cancel clears the selection to produce that result.
    ''' </summary>
    Function showLogical() As String
        m_frmLogical = New Form
        m_frmLogical.SuspendLayout()
        m_frmLogical.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        m_frmLogical.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        m_frmLogical.ClientSize = New System.Drawing.Size(149, 111)
        m_frmLogical.Text = My.Resources.Branching.Branch_LogOp
        m_frmLogical.FormBorderStyle = FormBorderStyle.FixedDialog
        m_frmLogical.StartPosition = FormStartPosition.CenterParent
        m_frmLogical.MinimizeBox = False
        m_frmLogical.MaximizeBox = False
        m_frmLogical.ShowInTaskbar = False

        m_lLogOperators = New Label
        m_lLogOperators.Text = My.Resources.Branching.Branch_ChooseLogOp
        m_lLogOperators.SetBounds(10, 10, 140, 20)
        m_lbLogicOperators = New ListBox
        m_lbLogicOperators.Items.Add(My.Resources.Branching.Branch_None)
        m_lbLogicOperators.Items.Add(My.Resources.Branching.Branch_AND)
        m_lbLogicOperators.Items.Add(My.Resources.Branching.Branch_OR)
        m_lbLogicOperators.SetBounds(55, 35, 45, 50)
        AddHandler m_lbLogicOperators.DoubleClick, AddressOf m_lbLogicOperators_DoubleClick

        m_bLogOK = New TurningControls.StandardButton
        m_bLogOK.ButtonStyle = TurningControls.TurningButtonStyle.Style1
        m_bLogCancel = New TurningControls.StandardButton
        m_bLogCancel.ButtonStyle = TurningControls.TurningButtonStyle.Style1

        m_bLogOK.Text = "Ok"
        m_bLogCancel.Text = "Cancel"
        m_bLogOK.SetBounds(25, 90, 80, 24)
        m_bLogCancel.SetBounds(85, 90, 80, 24)
        AddHandler m_bLogOK.Click, AddressOf m_bLogOK_Click
        AddHandler m_bLogCancel.Click, AddressOf m_bLogCancel_Click

        m_frmLogical.AcceptButton = m_bLogOK
        m_frmLogical.CancelButton = m_bLogCancel
        m_frmLogical.Controls.Add(m_lLogOperators)
        m_frmLogical.Controls.Add(m_lbLogicOperators)
        m_frmLogical.Controls.Add(m_bLogOK)
        m_frmLogical.Controls.Add(m_bLogCancel)

        Common.AdjustForm(m_frmLogical, ControlModule.scaleFactor)
        m_frmLogical.ResumeLayout(True)
        m_frmLogical.ShowDialog()
        m_frmLogical.Dispose()
        If m_lbLogicOperators.SelectedItem = Nothing Then
            Return "Nothing"
        Else
            Return m_lbLogicOperators.SelectedItem.ToString()
        End If

    End Function

    Private Sub m_bLogOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        m_frmLogical.Close()
    End Sub

    ''' <summary>
    ''' Any double-click in the list presses Ok, whether or not it landed on an entry.
    ''' </summary>
    Private Sub m_lbLogicOperators_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        m_bLogOK.PerformClick()
    End Sub

    Private Sub m_bLogCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        m_lbLogicOperators.SelectedItem = Nothing
    End Sub

    ''' <summary>
    ''' Adds a rule for the slide chosen in cboSlides, appends its row and selects it. A new rule
    ''' has no destination (0), one placeholder condition and the sentence &lt;If&gt;
    ''' "^&lt;condition label&gt;" &lt;GoTo&gt; "^&lt;slide label&gt;", where a quote followed by a
    ''' caret marks each placeholder for createLabel. Its row holds, in subitems 1 to 8: the
    ''' conditional slide, both destinations, the template, then answer 0, value 0, comparison 0 and
    ''' template ID -1. ValidateLastRule and lvCBRules_SelectedIndexChanged read these positions.
    ''' </summary>
    Private Sub bAddRule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bAddRule.Click
        ' The placeholder row left by emptyRules is removed first, so it never sits beside a real
        ' rule.
        If lvCBRules.Items.Count = 1 And lvCBRules.Items(0).SubItems(0).Text = " " Then
            lvCBRules.Items(0).Selected = False
            lvCBRules.Items.Remove(lvCBRules.Items(0))
        End If

        ' When the only row is the selected placeholder, element 0 is rebuilt in place; otherwise
        ' the array grows by one to sit behind the new row.
        If lvCBRules.Items.Count = 1 And isEmptyRule() Then
            m_acrtCurrent(0) = New CompoundRuleTemplate
            m_acrtCurrent(0).sName = My.Resources.Branching.Branch_NewRule + " 1"
            m_acrtCurrent(0).iConditionalSlideID = CInt(Split(CStr(cboSlides.SelectedItem), " ")(0))
            m_acrtCurrent(0).iDestSlideID1 = 0
            m_acrtCurrent(0).iDestSlideID2 = 0
            m_acrtCurrent(0).sTemplate = My.Resources.Branching.Branch_If & " " & """" & "^" & My.Resources.Branching.Branch_lblCond & """ " & My.Resources.Branching.Branch_GoTo & " " & """" & "^" & My.Resources.Branching.Branch_SlideSelection & """"
            ReDim m_acrtCurrent(0).oRule(0)
            m_acrtCurrent(0).oRule(0) = New CompoundRule(-1)
            m_acrtCurrent(0).iCount += 1
            m_acrtCurrent(0).iAndOrCount = 0
            Dim nextItem As New ListViewItem
            nextItem.Text = m_acrtCurrent(0).sName
            nextItem.SubItems.Add(m_acrtCurrent(0).iConditionalSlideID)
            nextItem.SubItems.Add(m_acrtCurrent(0).iDestSlideID1)
            nextItem.SubItems.Add(m_acrtCurrent(0).iDestSlideID2)
            nextItem.SubItems.Add(m_acrtCurrent(0).sTemplate)
            nextItem.SubItems.Add(0)
            nextItem.SubItems.Add(0)
            nextItem.SubItems.Add(0)
            nextItem.SubItems.Add(-1)
            lvCBRules.Items.Add(nextItem)
        Else
            'display question slides
            Dim iIndex As Integer
            ' The current row count is the index the new row will get, so the array is resized to
            ' one more element than there are rows.
            Dim iLastItem As Integer = lvCBRules.Items.Count
            ReDim Preserve m_acrtCurrent(iLastItem)
            m_acrtCurrent(iLastItem) = New CompoundRuleTemplate
            Dim nextItem As ListViewItem

            For iIndex = 0 To m_acrtCurrent.Length - 1
                If m_acrtCurrent(iIndex).sName IsNot Nothing Then
                    ' The default name is the new-rule prefix followed by the new row count. If
                    ' that name is taken, the highest number in use plus 1 is used instead.
                    ' Example: with "<prefix> 1" and "<prefix> 3" present, "<prefix> 3" is taken,
                    ' so the new rule gets "<prefix> 4". Names that are not that prefix, a space
                    ' and a number are skipped.
                    If m_acrtCurrent(iIndex).sName.Equals(My.Resources.Branching.Branch_NewRule & " " & CStr(iLastItem + 1)) Then
                        Dim iMax As Integer = 0
                        Dim iCIndex As Integer
                        Dim iNum As Integer
                        ' The scan stops before the last element, the new rule whose name is still
                        ' Nothing.
                        For iCIndex = 0 To m_acrtCurrent.Length - 2
                            If m_acrtCurrent(iCIndex).sName.StartsWith(My.Resources.Branching.Branch_NewRule & " ") AndAlso Integer.TryParse(m_acrtCurrent(iCIndex).sName.Substring(My.Resources.Branching.Branch_NewRule.ToString.Length + 1), iNum) AndAlso iNum > iMax Then
                                iMax = iNum
                            End If
                        Next
                        m_acrtCurrent(iLastItem).sName = My.Resources.Branching.Branch_NewRule & " " & iMax + 1
                        Exit For
                    End If
                End If
            Next

            ' No clash was found, so the plain count-based name is used: with two rows already
            ' present, the new rule becomes the prefix followed by 3.
            If m_acrtCurrent(iLastItem).sName Is Nothing Then
                m_acrtCurrent(iLastItem).sName = My.Resources.Branching.Branch_NewRule & " " & iLastItem + 1
            End If
            ' The rule belongs to the slide chosen in cboSlides; 0 for both destinations means
            ' none chosen yet.
            m_acrtCurrent(iLastItem).iConditionalSlideID = CInt(Split(CStr(cboSlides.SelectedItem), " ")(0))
            m_acrtCurrent(iLastItem).iDestSlideID1 = 0
            m_acrtCurrent(iLastItem).iDestSlideID2 = 0
            m_acrtCurrent(iLastItem).sTemplate = My.Resources.Branching.Branch_If & " " & """" & "^" & My.Resources.Branching.Branch_lblCond & """ " & My.Resources.Branching.Branch_GoTo & " " & """" & "^" & My.Resources.Branching.Branch_SlideSelection & """"
            ' iCount goes from 0 to 1 on the fresh structure, matching the single placeholder
            ' condition.
            ReDim m_acrtCurrent(iLastItem).oRule(0)
            m_acrtCurrent(iLastItem).oRule(0) = New CompoundRule(-1)
            m_acrtCurrent(iLastItem).iCount += 1
            m_acrtCurrent(iLastItem).iAndOrCount = 0
            nextItem = New ListViewItem
            nextItem.Text = m_acrtCurrent(iLastItem).sName
            nextItem.SubItems.Add(m_acrtCurrent(iLastItem).iConditionalSlideID)
            nextItem.SubItems.Add(m_acrtCurrent(iLastItem).iDestSlideID1)
            nextItem.SubItems.Add(m_acrtCurrent(iLastItem).iDestSlideID2)
            nextItem.SubItems.Add(m_acrtCurrent(iLastItem).sTemplate)
            nextItem.SubItems.Add(0)
            nextItem.SubItems.Add(0)
            nextItem.SubItems.Add(0)
            nextItem.SubItems.Add(-1)
            lvCBRules.Items.Add(nextItem)
        End If

        ' The new row is focused, selected and scrolled into view; the selection runs
        ' lvCBRules_SelectedIndexChanged, which draws the new rule's sentence. AND and OR become
        ' usable because a rule now exists.
        lvCBRules.Items.Item(lvCBRules.Items.Count - 1).Focused = True
        lvCBRules.Items.Item(lvCBRules.Items.Count - 1).Selected = True
        lvCBRules.Select()
        lvCBRules.TopItem = lvCBRules.Items(lvCBRules.Items.Count - 1)
        bAndRule.Enabled = True
        bOrRule.Enabled = True
    End Sub

    ''' <summary>
    ''' Shows the condition types from Templates and returns the chosen index, or -1 when the dialog
    ''' ends without a selection. When iRuleNum names an existing condition of the current rule,
    ''' that condition is replaced by a new one with the chosen type and that type's default answer,
    ''' value and comparison. Example: choosing the third type presets comparison "3" and value 0,
    ''' while the first two set answer "-1", value -1 and comparison "-1".
    ''' </summary>
    Private Function getRule(ByVal iRuleNum As Integer) As Integer
        m_frmAdd = New Form
        m_frmAdd.SuspendLayout()
        m_frmAdd.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        m_frmAdd.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        m_frmAdd.ClientSize = New System.Drawing.Size(289, 201)
        m_frmAdd.Text = "Add New Condition"
        m_frmAdd.FormBorderStyle = FormBorderStyle.FixedDialog
        m_frmAdd.StartPosition = FormStartPosition.CenterParent
        m_frmAdd.MinimizeBox = False
        m_frmAdd.MaximizeBox = False
        m_frmAdd.ShowInTaskbar = False

        m_lAdd = New Label
        m_lAdd.Text = "Choose a Condition"
        m_lAdd.SetBounds(25, 10, 245, 20)
        m_lbAdd = New ListBox
        m_lbAdd.SetBounds(25, 35, 245, 130)
        Dim iIndex As Integer
        For iIndex = 0 To Templates.Length - 1
            m_lbAdd.Items.Add(Templates(iIndex).sName)
        Next
        AddHandler m_lbAdd.DoubleClick, AddressOf m_lbAdd_DoubleClick

        m_bAddOK = New TurningControls.StandardButton
        m_bAddOK.ButtonStyle = TurningControls.TurningButtonStyle.Style1
        m_bAddOK.Text = "Save"
        m_bAddOK.SetBounds(115, 170, 80, 24)
        m_bAddCancel = New TurningControls.StandardButton
        m_bAddCancel.ButtonStyle = TurningControls.TurningButtonStyle.Style1
        m_bAddCancel.Text = "Cancel"
        m_bAddCancel.SetBounds(200, 170, 80, 24)
        AddHandler m_bAddOK.Click, AddressOf m_bAddOK_Click
        AddHandler m_bAddCancel.Click, AddressOf m_bAddCancel_Click

        m_frmAdd.Controls.Add(m_lAdd)
        m_frmAdd.Controls.Add(m_lbAdd)
        m_frmAdd.Controls.Add(m_bAddOK)
        m_frmAdd.Controls.Add(m_bAddCancel)
        m_frmAdd.AcceptButton = m_bAddOK
        m_frmAdd.CancelButton = m_bAddCancel

        Common.AdjustForm(m_frmAdd, ControlModule.scaleFactor)
        m_frmAdd.ResumeLayout(True)
        m_frmAdd.ShowDialog()
        m_frmAdd.Dispose()

        If m_lbAdd.SelectedItem = Nothing Then
            getRule = -1
        Else
            ' Indexes at or past iCount are left alone, so only conditions that already exist get
            ' a type recorded.
            If iRuleNum < m_acrtCurrent(m_iLastRule).iCount Then
                m_acrtCurrent(m_iLastRule).oRule(iRuleNum) = New CompoundRule(-1)
                m_acrtCurrent(m_iLastRule).oRule(iRuleNum).iTemplateID = m_lbAdd.SelectedIndex
                m_acrtCurrent(m_iLastRule).oRule(iRuleNum).sAnswer = Templates(m_lbAdd.SelectedIndex).sAnswer
                m_acrtCurrent(m_iLastRule).oRule(iRuleNum).iValue = Templates(m_lbAdd.SelectedIndex).iValue
                m_acrtCurrent(m_iLastRule).oRule(iRuleNum).sCompOp = Templates(m_lbAdd.SelectedIndex).sCompOp
            End If
            getRule = m_lbAdd.SelectedIndex
        End If
    End Function

    ''' <summary>
    ''' Enables Delete and Rename once a condition type is saved, and writes the conditional slide's
    ''' number into subitem 1 of the last row of lvCBRules.
    ''' </summary>
    Private Sub m_bAddOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If bDeleteRule.Enabled = False Then
            bDeleteRule.Enabled = True
            bRenameRule.Enabled = True
        End If
        lvCBRules.Items(lvCBRules.Items.Count - 1).SubItems(1).Text = Split(cboSlides.SelectedItem.ToString, " ")(0)
        m_frmAdd.Close()
    End Sub

    Private Sub m_lbAdd_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        m_bAddOK.PerformClick()
    End Sub

    ''' <summary>
    ''' Clearing the selection makes getRule return -1.
    ''' </summary>
    Private Sub m_bAddCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        m_lbAdd.SelectedItem = Nothing
    End Sub

    ''' <summary>
    ''' which 1 asks for a response count (up to six digits, at least 1), and which 2 for a
    ''' percentage (up to three digits, 1 to 100). Invalid entry reopens the dialog recursively.
    ''' Each reopening disposes the current dialog, and the reopened dialog's result is returned.
    ''' Returns 0 on cancel, including a cancel in a reopened dialog.
    ''' </summary>
    Private Function showValue(ByVal which As Integer) As Integer
        m_frmValue = New Form
        m_frmValue.SuspendLayout()
        m_frmValue.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        m_frmValue.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        m_frmValue.ClientSize = New System.Drawing.Size(229, 121)
        m_frmValue.FormBorderStyle = FormBorderStyle.FixedDialog
        m_frmValue.StartPosition = FormStartPosition.CenterParent
        m_frmValue.MinimizeBox = False
        m_frmValue.MaximizeBox = False
        m_frmValue.ShowInTaskbar = False
        m_lValue = New Label
        m_lValue.SetBounds(20, 20, 200, 30)
        m_tbValue = New TextBox
        If which = 1 Then
            m_tbValue.MaxLength = 6
        ElseIf which = 2 Then
            m_tbValue.MaxLength = 3
        End If
        m_tbValue.SetBounds(20, 55, 200, 20)
        ' The current condition is addressed through m_iLastRule and m_iCurrentRule, so both must
        ' be set before this runs. A value already chosen (greater than 0) is shown selected so
        ' that typing replaces it.
        If m_acrtCurrent(m_iLastRule).oRule(m_iCurrentRule).iValue > 0 Then
            m_tbValue.Text = m_acrtCurrent(m_iLastRule).oRule(m_iCurrentRule).iValue.ToString()
            m_tbValue.Select(0, m_tbValue.Text.Length)
        End If

        m_bValueOK = New TurningControls.StandardButton
        m_bValueOK.ButtonStyle = TurningControls.TurningButtonStyle.Style1
        m_bValueOK.Text = "Ok"
        m_bValueOK.SetBounds(55, 85, 80, 24)
        AddHandler m_bValueOK.Click, AddressOf m_bValueOK_Click

        m_bValueCancel = New TurningControls.StandardButton
        m_bValueCancel.ButtonStyle = TurningControls.TurningButtonStyle.Style1
        m_bValueCancel.Text = "Cancel"
        m_bValueCancel.SetBounds(140, 85, 80, 24)

        m_frmValue.Controls.Add(m_lValue)
        m_frmValue.Controls.Add(m_tbValue)
        m_frmValue.Controls.Add(m_bValueOK)
        m_frmValue.Controls.Add(m_bValueCancel)
        m_frmValue.AcceptButton = m_bValueOK
        ' Giving the two buttons dialog results lets ShowDialog report OK or Cancel; Ok's click
        ' handler also closes the form.
        m_frmValue.AcceptButton.DialogResult = DialogResult.OK
        m_frmValue.CancelButton = m_bValueCancel
        m_frmValue.CancelButton.DialogResult = DialogResult.Cancel

        If which = 1 Then
            m_frmValue.Text = My.Resources.Branching.Branch_Responses
            m_lValue.Text = My.Resources.Branching.Branch_MsgEntResps
        ElseIf which = 2 Then
            m_frmValue.Text = My.Resources.Branching.Branch_Percentages
            m_lValue.Text = My.Resources.Branching.Branch_MsgEntPercent
        End If

        Common.AdjustForm(m_frmValue, ControlModule.scaleFactor)
        m_frmValue.ResumeLayout(True)

        ' Cancel returns 0; m_llCompound_ClickAny receives that as "0" and leaves the condition
        ' unchanged.
        If m_frmValue.ShowDialog = DialogResult.Cancel Then
            m_tbValue.Text = Nothing
            m_frmValue.Dispose()

            Return 0
        Else

            If m_tbValue.Text = Nothing Then
                If which = 2 Then
                    ControlModule.TPMessageBox(My.Resources.Branching.Branch_MsgContain2, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, Nothing)
                Else
                    ControlModule.TPMessageBox(My.Resources.Branching.Branch_MsgContain1, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, Nothing)
                End If
                m_frmValue.Dispose()
                Return showValue(which)
            ElseIf IsNumeric(m_tbValue.Text) Then
                If which = 2 Then
                    If CInt(m_tbValue.Text) < 1 Or CInt(m_tbValue.Text) > 100 Then
                        ControlModule.TPMessageBox(My.Resources.Branching.Branch_MsgContain2, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, Nothing)
                        m_frmValue.Dispose()
                        Return showValue(which)
                    End If

                ElseIf which = 1 Then
                    If CInt(m_tbValue.Text) < 1 Then
                        ControlModule.TPMessageBox(My.Resources.Branching.Branch_MsgContain1, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, Nothing)
                        m_frmValue.Dispose()
                        Return showValue(which)
                    End If
                End If

            ElseIf which = 2 Then
                ControlModule.TPMessageBox(My.Resources.Branching.Branch_MsgContain2, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, Nothing)
                m_frmValue.Dispose()
                Return showValue(which)
            ElseIf which = 1 Then
                ControlModule.TPMessageBox(My.Resources.Branching.Branch_MsgContain1, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, Nothing)
                m_frmValue.Dispose()
                Return showValue(which)
            End If

            ' An empty box gives 0, which the caller treats as cancel.
            If m_tbValue.Text = "" Then
                m_tbValue.Text = 0
            End If

            Dim iResult As Integer = CInt(m_tbValue.Text)
            m_frmValue.Dispose()
            Return iResult
        End If
    End Function

    Private Sub m_bValueOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        m_frmValue.Close()
    End Sub

    ''' <summary>
    ''' Lets the user rename the rule at m_iLastRule, starting from its current row text. The new
    ''' name goes into both the row and m_acrtCurrent, so the two stay in step.
    ''' </summary>
    Private Sub showRename()
        m_frmRename = New Form
        m_frmRename.SuspendLayout()
        m_frmRename.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        m_frmRename.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        m_frmRename.ClientSize = New System.Drawing.Size(289, 91)
        m_frmRename.MinimizeBox = False
        m_frmRename.MaximizeBox = False
        m_frmRename.StartPosition = FormStartPosition.CenterParent
        m_frmRename.FormBorderStyle = FormBorderStyle.FixedDialog
        m_frmRename.Text = My.Resources.Branching.Branch_RenameRule
        m_frmRename.ShowInTaskbar = False

        m_lName = New Label
        m_lName.Text = My.Resources.Branching.Branch_NewName
        m_lName.SetBounds(30, 5, 300, 20)
        m_tbName = New TextBox
        m_tbName.Text = lvCBRules.Items(m_iLastRule).Text
        m_tbName.SetBounds(30, 30, 235, 20)
        m_tbName.Select()
        m_bNameOK = New TurningControls.StandardButton
        m_bNameOK.ButtonStyle = TurningControls.TurningButtonStyle.Style1
        m_bNameCancel = New TurningControls.StandardButton
        m_bNameCancel.ButtonStyle = TurningControls.TurningButtonStyle.Style1
        m_bNameOK.Text = "Save"
        m_bNameCancel.Text = "Cancel"
        m_bNameOK.SetBounds(105, 60, 80, 24)
        m_bNameCancel.SetBounds(190, 60, 80, 24)
        m_frmRename.AcceptButton = m_bNameOK
        ' Dialog results let ShowDialog tell Save from Cancel; only an OK result is examined
        ' below.
        m_bNameOK.DialogResult = DialogResult.OK
        m_frmRename.CancelButton = m_bNameCancel
        m_bNameCancel.DialogResult = DialogResult.Cancel
        AddHandler m_bNameOK.Click, AddressOf m_bNameOK_Click
        AddHandler m_bNameCancel.Click, AddressOf m_bNameCancel_Click

        ' Without a control box the title bar has no close button, which leaves Save and Cancel as
        ' the on-screen ways out.
        m_frmRename.ControlBox = False
        m_frmRename.Controls.Add(m_lName)
        m_frmRename.Controls.Add(m_tbName)
        m_frmRename.Controls.Add(m_bNameOK)
        m_frmRename.Controls.Add(m_bNameCancel)

        Common.AdjustForm(m_frmRename, ControlModule.scaleFactor)
        m_frmRename.ResumeLayout(True)
        If m_frmRename.ShowDialog = DialogResult.OK Then
            ' Commas and semicolons are stripped because saveData separates fields with commas and
            ' rules with semicolons, and the name is written into a record: "Rule, A;B" becomes
            ' "Rule AB".
            m_tbName.Text = m_tbName.Text.Replace(",", "")
            m_tbName.Text = m_tbName.Text.Replace(";", "")
            ' A name made only of spaces is empty after LTrim, so it is refused with a message and
            ' the old name is kept.
            If LTrim(m_tbName.Text) = "" Then
                ControlModule.TPMessageBox(My.Resources.Branching.Branch_RenameBlank, "", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, Nothing)
                m_frmRename.Dispose()

                Exit Sub
            End If

            ' An unchanged name is not rewritten.
            If m_tbName.Text <> lvCBRules.Items(m_iLastRule).Text And m_tbName.Text <> "" Then
                lvCBRules.Items(m_iLastRule).Text = m_tbName.Text
                m_acrtCurrent(m_iLastRule).sName = m_tbName.Text
            End If
        End If
        m_frmRename.Dispose()
    End Sub

    Private Sub m_bNameOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        m_frmRename.Close()
    End Sub

    ''' <summary>
    ''' Blanks the text box; ShowDialog returns Cancel here, so showRename ignores the text anyway.
    ''' </summary>
    Private Sub m_bNameCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        m_tbName.Text = ""
    End Sub

    ''' <summary>
    ''' Opens the compound condition editor for condition item of the rule at m_iLastRule, using
    ''' str, the wording of that condition's type. str is split at each quote-and-caret pair; each
    ''' piece after the first begins with a placeholder name, and a link is laid over that name,
    ''' with the condition's current choice swapped in where one exists. Links are tagged
    ''' "Comparison", "X-Value" or "Answer-Value" for m_llCompound_ClickAny. ShowDialog blocks until
    ''' the dialog closes, and True is returned on every path.
    ''' </summary>
    Private Function compoundCondition(ByVal str As String, ByVal item As Integer) As Boolean

        m_iCondition = item
        ' Kept so Cancel can put the condition back as it was.
        m_crCurrent = m_acrtCurrent(m_iLastRule).oRule(item)
        m_frmCompound = New Form
        m_frmCompound.SuspendLayout()
        m_frmCompound.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        m_frmCompound.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        m_frmCompound.FormBorderStyle = FormBorderStyle.FixedDialog
        m_frmCompound.StartPosition = FormStartPosition.CenterParent
        m_frmCompound.ClientSize = New System.Drawing.Size(589, 171)
        m_frmCompound.MinimizeBox = False
        m_frmCompound.MaximizeBox = False
        m_frmCompound.Text = My.Resources.Branching.Branch_CompoundCond
        m_frmCompound.ShowInTaskbar = False

        ' A position remembered by Change is reused; the first opening is centred on the parent.
        If m_ccLocation.X <> 0 And m_ccLocation.Y <> 0 Then
            m_frmCompound.StartPosition = FormStartPosition.Manual
            m_frmCompound.Location = m_ccLocation
        End If
        m_bClosing = False
        AddHandler m_frmCompound.Closing, AddressOf m_frmCompoundClose_Click
        m_lCompound = New Label
        m_lCompound.Text = My.Resources.Branching.Branch_CompleteCompCond
        m_lCompound.SetBounds(20, 10, 560, 20)
        m_frmCompound.Controls.Add(m_lCompound)
        m_rtbCompound = New RichTextBox
        m_rtbCompound.SetBounds(20, 40, 555, 80)
        ' The link label is placed inside the rich text box at its top-left corner, about the
        ' box's size.
        m_llCompound = New LinkLabel
        m_llCompound.SetBounds(0, 0, 555, 80)

        Dim iIndex As Integer
        ' siteIndex stays 0, so a piece is matched to a placeholder only when the piece begins
        ' with that placeholder's name. iSiteOffset is where the next placeholder starts in the
        ' label text: the current length plus one for the quote written before each piece.
        Dim siteIndex As Integer = 0
        Dim iSiteOffset As Integer = 0
        m_llCompound.Text = ""
        Dim sSegments() As String = Split(str, """^")
        ' The first two types start with a quote, so the text begins empty and the first
        ' placeholder starts at position 1. The third type starts with plain words, which are
        ' written first and push the offset past them.
        If CStr(str(0)) = """" Then
            iSiteOffset += 1
        Else
            m_llCompound.Text = m_llCompound.Text & sSegments(0)
            m_llCompound.Text.IndexOf(ChrW(13) & ChrW(10))
            iSiteOffset = m_llCompound.Text.Length + 1
        End If

        ' Each piece is written back with the quote that Split removed but without the caret, so
        ' the caret never appears on screen.
        For iIndex = 1 To sSegments.Length - 1
            m_llCompound.Text = m_llCompound.Text & """" & sSegments(iIndex)
            If siteIndex = sSegments(iIndex).IndexOf(My.Resources.Branching.Branch_lblCompOp) Then
                ' An empty comparison keeps the placeholder text as the link.
                If m_acrtCurrent(m_iLastRule).oRule(item).sCompOp = "" Then
                    m_llCompound.Links.Add(siteIndex + iSiteOffset, My.Resources.Branching.Branch_lblCompOp.ToString.Length)
                    m_llCompound.Links.Item(m_llCompound.Links.Count - 1).Tag = "Comparison"
                ElseIf IsNumeric(m_acrtCurrent(m_iLastRule).oRule(item).sCompOp) Then
                    Select Case m_acrtCurrent(m_iLastRule).oRule(item).sCompOp
                        Case 1
                            m_llCompound.Links.Add(siteIndex + iSiteOffset, My.Resources.Branching.Branch_GT.ToString.Length)
                            m_llCompound.Text = m_llCompound.Text.Replace(My.Resources.Branching.Branch_lblCompOp, My.Resources.Branching.Branch_GT)
                        Case 2
                            m_llCompound.Links.Add(siteIndex + iSiteOffset, My.Resources.Branching.Branch_LT.ToString.Length)
                            m_llCompound.Text = m_llCompound.Text.Replace(My.Resources.Branching.Branch_lblCompOp, My.Resources.Branching.Branch_LT)
                        Case 3
                            m_llCompound.Links.Add(siteIndex + iSiteOffset, My.Resources.Branching.Branch_EQ.ToString.Length)
                            m_llCompound.Text = m_llCompound.Text.Replace(My.Resources.Branching.Branch_lblCompOp, My.Resources.Branching.Branch_EQ)
                        Case 4
                            m_llCompound.Links.Add(siteIndex + iSiteOffset, My.Resources.Branching.Branch_NE.ToString.Length)
                            m_llCompound.Text = m_llCompound.Text.Replace(My.Resources.Branching.Branch_lblCompOp, My.Resources.Branching.Branch_NE)
                        Case 5
                            m_llCompound.Links.Add(siteIndex + iSiteOffset, My.Resources.Branching.Branch_GE.ToString.Length)
                            m_llCompound.Text = m_llCompound.Text.Replace(My.Resources.Branching.Branch_lblCompOp, My.Resources.Branching.Branch_GE)
                        Case 6
                            m_llCompound.Links.Add(siteIndex + iSiteOffset, My.Resources.Branching.Branch_LE.ToString.Length)
                            m_llCompound.Text = m_llCompound.Text.Replace(My.Resources.Branching.Branch_lblCompOp, My.Resources.Branching.Branch_LE)
                        ' A "-1" set by getRule is numeric but matches no code, so the placeholder
                        ' text stays and the link keeps the placeholder's length.
                        Case Else
                            m_llCompound.Links.Add(siteIndex + iSiteOffset, My.Resources.Branching.Branch_lblCompOp.ToString.Length)
                    End Select
                    m_llCompound.Links.Item(m_llCompound.Links.Count - 1).Tag = "Comparison"
                Else
                    m_llCompound.Links.Add(siteIndex + iSiteOffset, m_acrtCurrent(m_iLastRule).oRule(item).sCompOp.Length)
                    m_llCompound.Text = m_llCompound.Text.Replace(My.Resources.Branching.Branch_lblCompOp, m_acrtCurrent(m_iLastRule).oRule(item).sCompOp)
                    m_llCompound.Links.Item(m_llCompound.Links.Count - 1).Tag = "Comparison"
                End If
            ElseIf siteIndex = sSegments(iIndex).IndexOf(My.Resources.Branching.Branch_SelectedAns) Then
                ' An empty answer or "-1" means none chosen and keeps the placeholder. Otherwise
                ' the leading number decides: above 0 the link shows getAnswer's "number text"
                ' entry, and 0 shows the total-correct label.
                If m_acrtCurrent(m_iLastRule).oRule(item).sAnswer = "" Or m_acrtCurrent(m_iLastRule).oRule(item).sAnswer = "-1" Then
                    m_llCompound.Links.Add(siteIndex + iSiteOffset, My.Resources.Branching.Branch_SelectedAns.ToString.Length)
                    m_llCompound.Links.Item(m_llCompound.Links.Count - 1).Tag = "Answer-Value"
                Else
                    Dim iAns As Integer = CInt(Split(m_acrtCurrent(m_iLastRule).oRule(item).sAnswer, " ")(0))
                    If iAns > 0 Then
                        Dim strAns As String = getAnswer(iAns)
                        m_llCompound.Links.Add(siteIndex + iSiteOffset, strAns.Length)
                        m_llCompound.Links.Item(m_llCompound.Links.Count - 1).Tag = "Answer-Value"
                        m_llCompound.Text = m_llCompound.Text.Replace(My.Resources.Branching.Branch_SelectedAns, strAns)
                    Else
                        m_llCompound.Links.Add(siteIndex + iSiteOffset, My.Resources.Branching.Branch_TotCor.ToString.Length)
                        m_llCompound.Links.Item(m_llCompound.Links.Count - 1).Tag = "Answer-Value"
                        m_llCompound.Text = m_llCompound.Text.Replace(My.Resources.Branching.Branch_SelectedAns, My.Resources.Branching.Branch_TotCor)
                    End If
                End If
            ElseIf siteIndex = sSegments(iIndex).IndexOf(My.Resources.Branching.Branch_lblValue) Then
                If m_acrtCurrent(m_iLastRule).oRule(item).iValue = -1 Then
                    m_llCompound.Links.Add(siteIndex + iSiteOffset, My.Resources.Branching.Branch_lblValue.ToString.Length)
                    m_llCompound.Links.Item(m_llCompound.Links.Count - 1).Tag = "X-Value"
                Else
                    ' The link covers as many characters as the value has digits: 7 gives 1, 42
                    ' gives 2, 150 gives 3, and anything from 100000 up gives 6, the most the
                    ' six-character count box allows.
                    If m_acrtCurrent(m_iLastRule).oRule(item).iValue < 10 Then
                        m_llCompound.Links.Add(siteIndex + iSiteOffset, 1)
                    ElseIf m_acrtCurrent(m_iLastRule).oRule(item).iValue < 100 Then
                        m_llCompound.Links.Add(siteIndex + iSiteOffset, 2)
                    ElseIf m_acrtCurrent(m_iLastRule).oRule(item).iValue < 1000 Then
                        m_llCompound.Links.Add(siteIndex + iSiteOffset, 3)
                    ElseIf m_acrtCurrent(m_iLastRule).oRule(item).iValue < 10000 Then
                        m_llCompound.Links.Add(siteIndex + iSiteOffset, 4)
                    ElseIf m_acrtCurrent(m_iLastRule).oRule(item).iValue < 100000 Then
                        m_llCompound.Links.Add(siteIndex + iSiteOffset, 5)
                    Else
                        m_llCompound.Links.Add(siteIndex + iSiteOffset, 6)
                    End If

                    m_llCompound.Links.Item(m_llCompound.Links.Count - 1).Tag = "X-Value"
                    m_llCompound.Text = m_llCompound.Text.Replace(My.Resources.Branching.Branch_lblValue, CStr(m_acrtCurrent(m_iLastRule).oRule(item).iValue))
                End If
            End If
            m_llCompound.Text.IndexOf(ChrW(13) & ChrW(10))
            iSiteOffset = m_llCompound.Text.Length + 1
        Next

        ' Link clicks go to m_llCompound_ClickAny, which edits condition m_iCurrentRule of rule
        ' m_iLastRule in place.
        AddHandler m_llCompound.LinkClicked, AddressOf m_llCompound_ClickAny
        m_rtbCompound.Controls.Add(m_llCompound)
        m_frmCompound.Controls.Add(m_rtbCompound)

        m_bCompoundOK = New TurningControls.StandardButton
        m_bCompoundOK.ButtonStyle = TurningControls.TurningButtonStyle.Style1
        m_bCompoundOK.Text = "Ok"
        m_bCompoundOK.SetBounds(410, 140, 80, 24)
        AddHandler m_bCompoundOK.Click, AddressOf m_bCompoundOK_Click
        m_bCompoundCancel = New TurningControls.StandardButton
        m_bCompoundCancel.ButtonStyle = TurningControls.TurningButtonStyle.Style1
        m_bCompoundCancel.Text = "Cancel"
        m_bCompoundCancel.SetBounds(495, 140, 80, 24)
        AddHandler m_bCompoundCancel.Click, AddressOf m_bCompoundCancel_Click

        ' Delete removes this condition from the rule, or resets it when it is the only one;
        ' Change picks another type and reopens the editor.
        m_bCompoundDelete = New TurningControls.StandardButton
        m_bCompoundDelete.ButtonStyle = TurningControls.TurningButtonStyle.Style1
        m_bCompoundDelete.Text = My.Resources.Branching.Branch_DelRule
        m_bCompoundDelete.SetBounds(20, 140, 130, 24)
        AddHandler m_bCompoundDelete.Click, AddressOf m_bCompoundDelete_Click

        m_bCompoundChange = New TurningControls.StandardButton
        m_bCompoundChange.ButtonStyle = TurningControls.TurningButtonStyle.Style1
        m_bCompoundChange.Text = My.Resources.Branching.Branch_ChangeRule
        m_bCompoundChange.SetBounds(155, 140, 130, 24)
        AddHandler m_bCompoundChange.Click, AddressOf m_bCompoundChange_Click

        m_frmCompound.Controls.Add(m_bCompoundOK)
        m_frmCompound.Controls.Add(m_bCompoundCancel)
        m_frmCompound.Controls.Add(m_bCompoundDelete)
        m_frmCompound.Controls.Add(m_bCompoundChange)

        m_frmCompound.AcceptButton = m_bCompoundOK
        m_frmCompound.CancelButton = m_bCompoundCancel
        Common.AdjustForm(m_frmCompound, ControlModule.scaleFactor)
        m_frmCompound.ResumeLayout(True)
        m_frmCompound.BringToFront()
        ' Everything the dialog changes is written by its handlers while ShowDialog blocks here.
        m_frmCompound.ShowDialog()
        Return True
    End Function

    ''' <summary>
    ''' Puts back the copy taken when the dialog opened. m_bClosing is left False so the Closing
    ''' handler still removes the condition if it was newly added.
    ''' </summary>
    Private Sub m_bCompoundCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        m_acrtCurrent(m_iLastRule).oRule(m_iCondition) = m_crCurrent
        m_bClosing = False
        m_frmCompound.Close()
        m_frmCompound.Dispose()
    End Sub

    ''' <summary>
    ''' getRule asks for the new type and, through its existing-index branch, resets this condition
    ''' to that type's defaults. If a type was chosen, the current dialog's position is remembered,
    ''' the dialog is closed as a deliberate close, and a new editor opens in the same place for the
    ''' new wording. compoundCondition takes its undo copy again, so Cancel in the reopened dialog
    ''' returns to the defaults getRule just set.
    ''' </summary>
    Private Sub m_bCompoundChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim iTemplate As Integer = getRule(m_iCondition)
        If iTemplate >= 0 Then
            m_ccLocation = New Point(m_frmCompound.Location.X, m_frmCompound.Location.Y)
            m_bClosing = True
            m_frmCompound.Close()
            m_frmCompound.Dispose()
            compoundCondition(Templates(iTemplate).sTemplate, m_iCondition)
        End If
    End Sub

    ''' <summary>
    ''' Runs on every close of the compound dialog. A close not marked by m_bClosing on a condition
    ''' that was new when opened, such as Cancel or the title-bar close, runs Delete and clears
    ''' m_bNew; any other close only resets m_bClosing for next time.
    ''' </summary>
    Private Sub m_frmCompoundClose_Click(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs)
        If m_bClosing = False And m_bNew = True Then
            m_bCompoundDelete.PerformClick()
            m_bNew = False
        Else
            m_bClosing = False
        End If
    End Sub

    ''' <summary>
    ''' Removes condition m_iCondition from the rule at m_iLastRule. When the sentence holds a
    ''' single condition placeholder, the condition is only reset to a fresh placeholder, so a rule
    ''' never loses its last condition. Otherwise later conditions move down one place, the array
    ''' and iCount shrink by one, and the sentence is rebuilt without that condition's placeholder
    ''' and its connector.
    ''' </summary>
    Private Sub m_bCompoundDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        m_bClosing = True
        m_frmCompound.Close()
        m_frmCompound.Dispose()

        ' IndexOf equal to LastIndexOf means the condition label occurs at most once in the
        ' sentence.
        If m_acrtCurrent(m_iLastRule).sTemplate.IndexOf(My.Resources.Branching.Branch_lblCond.ToString) = m_acrtCurrent(m_iLastRule).sTemplate.LastIndexOf(My.Resources.Branching.Branch_lblCond.ToString) Then
            m_acrtCurrent(m_iLastRule).oRule(m_iCurrentRule) = New CompoundRule(-1)
        ElseIf m_acrtCurrent(m_iLastRule).iCount > 1 And m_iCondition < m_acrtCurrent(m_iLastRule).iCount Then
            Dim iIndex As Integer
            Dim sSegments() As String

            ' Fields are copied one by one from the next condition; ReDim Preserve then cuts off
            ' the last slot.
            For iIndex = m_iCondition To m_acrtCurrent(m_iLastRule).iCount - 2
                If iIndex < m_acrtCurrent(m_iLastRule).iCount - 1 Then
                    m_acrtCurrent(m_iLastRule).oRule(iIndex).iLogOp = m_acrtCurrent(m_iLastRule).oRule(iIndex + 1).iLogOp
                    m_acrtCurrent(m_iLastRule).oRule(iIndex).iTemplateID = m_acrtCurrent(m_iLastRule).oRule(iIndex + 1).iTemplateID
                    m_acrtCurrent(m_iLastRule).oRule(iIndex).iValue = m_acrtCurrent(m_iLastRule).oRule(iIndex + 1).iValue
                    m_acrtCurrent(m_iLastRule).oRule(iIndex).sAnswer = m_acrtCurrent(m_iLastRule).oRule(iIndex + 1).sAnswer
                    m_acrtCurrent(m_iLastRule).oRule(iIndex).sCompOp = m_acrtCurrent(m_iLastRule).oRule(iIndex + 1).sCompOp
                    m_acrtCurrent(m_iLastRule).oRule(iIndex).sTemplate = m_acrtCurrent(m_iLastRule).oRule(iIndex + 1).sTemplate
                End If
            Next
            ReDim Preserve m_acrtCurrent(m_iLastRule).oRule(m_acrtCurrent(m_iLastRule).iCount - 2)
            m_acrtCurrent(m_iLastRule).iCount -= 1

            ' Example: deleting the second condition of <If> "^C" and "^C" <GoTo> "^S" trims the
            ' connector from the piece before it and the placeholder from the start of its own
            ' piece, leaving <If> "^C" <GoTo> "^S". Deleting the first condition instead drops the
            ' whole first placeholder piece. The connector is recognised only when it matches the
            ' localized and/or word.
            sSegments = Split(m_acrtCurrent(m_iLastRule).sTemplate, "^")
            m_acrtCurrent(m_iLastRule).sTemplate = sSegments(0) & ""

            For iIndex = 1 To sSegments.Length - 1
                ' With the first condition removed, its piece, holding both the placeholder and
                ' the connector, is skipped entirely.
                If Not (m_iCondition = 0 And iIndex = 1) Then
                    If iIndex <> m_iCondition + 1 Then
                        m_acrtCurrent(m_iLastRule).sTemplate = m_acrtCurrent(m_iLastRule).sTemplate & "^"
                    End If
                    If iIndex = m_iCondition Then
                        If sSegments(m_iCondition).EndsWith(My.Resources.Localization.TPAnd & " " & """") Then
                            m_acrtCurrent(m_iLastRule).sTemplate = m_acrtCurrent(m_iLastRule).sTemplate & sSegments(iIndex).Substring(0, sSegments(iIndex).Length - 5)
                        ElseIf sSegments(m_iCondition).EndsWith(My.Resources.Localization.TPOr & " " & """") Then
                            m_acrtCurrent(m_iLastRule).sTemplate = m_acrtCurrent(m_iLastRule).sTemplate & sSegments(iIndex).Substring(0, sSegments(iIndex).Length - 4)
                        End If
                    ElseIf iIndex = m_iCondition + 1 Then
                        sSegments(iIndex) = sSegments(iIndex).Remove(0, My.Resources.Branching.Branch_lblCond.ToString.Length + 2)
                        m_acrtCurrent(m_iLastRule).sTemplate = m_acrtCurrent(m_iLastRule).sTemplate & sSegments(iIndex)
                    Else
                        m_acrtCurrent(m_iLastRule).sTemplate = m_acrtCurrent(m_iLastRule).sTemplate & sSegments(iIndex)
                    End If
                End If
            Next
        End If
        m_bClosing = True
        m_frmCompound.Close()
        m_frmCompound.Dispose()
    End Sub

    ''' <summary>
    ''' Handles a click in the compound condition editor. The clicked link is found by its start
    ''' position, and its tag decides which dialog opens; the choice is stored on condition
    ''' m_iCurrentRule of the rule at m_iLastRule and copied into that rule's row. The link's text
    ''' is then replaced by the choice, and every later link moves by the change in length. Example:
    ''' if a 15-character placeholder is replaced by a 2-character operator, later links start 13
    ''' places earlier.
    ''' </summary>
    Private Sub m_llCompound_ClickAny(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        Dim strReturn As String = ""
        Dim iIndex As Integer
        Dim iLinkRef As Integer = -1

        Dim llCurrent As LinkLabel = CType(sender, LinkLabel)

        For iIndex = 0 To llCurrent.Links.Count - 1
            If llCurrent.Links(iIndex).Start = e.Link.Start Then
                iLinkRef = iIndex
            End If
        Next

        ' The operator text is turned back into its code 1 to 6, and unknown text gives 0. The
        ' code goes into subitem 7, where ValidateLastRule treats 0 as missing.
        If m_llCompound.Links(iLinkRef).Tag = "Comparison" Then
            strReturn = showComparison()
            If strReturn = "Nothing" Or strReturn = Nothing Then
                Exit Sub
            End If
            If strReturn = My.Resources.Branching.Branch_GT Then
                m_acrtCurrent(m_iLastRule).oRule(m_iCurrentRule).sCompOp = 1
            ElseIf strReturn = My.Resources.Branching.Branch_LT Then
                m_acrtCurrent(m_iLastRule).oRule(m_iCurrentRule).sCompOp = 2
            ElseIf strReturn = My.Resources.Branching.Branch_EQ Then
                m_acrtCurrent(m_iLastRule).oRule(m_iCurrentRule).sCompOp = 3
            ElseIf strReturn = My.Resources.Branching.Branch_NE Then
                m_acrtCurrent(m_iLastRule).oRule(m_iCurrentRule).sCompOp = 4
            ElseIf strReturn = My.Resources.Branching.Branch_GE Then
                m_acrtCurrent(m_iLastRule).oRule(m_iCurrentRule).sCompOp = 5
            ElseIf strReturn = My.Resources.Branching.Branch_LE Then
                m_acrtCurrent(m_iLastRule).oRule(m_iCurrentRule).sCompOp = 6
            Else
                m_acrtCurrent(m_iLastRule).oRule(m_iCurrentRule).sCompOp = 0
            End If

            lvCBRules.Items(m_iLastRule).SubItems(7).Text = m_acrtCurrent(m_iLastRule).oRule(m_iCurrentRule).sCompOp
        ElseIf m_llCompound.Links(iLinkRef).Tag = "X-Value" Then
            If m_acrtCurrent(m_iLastRule).oRule(m_iCurrentRule).iTemplateID = 0 Then
                strReturn = showValue(2)
            ElseIf m_acrtCurrent(m_iLastRule).oRule(m_iCurrentRule).iTemplateID = 1 Then
                strReturn = showValue(1)
            End If

            If strReturn = "Nothing" Or strReturn = Nothing Or strReturn = "0" Then
                Exit Sub
            End If

            ' The value goes into subitem 6, where ValidateLastRule treats -1 as missing.
            m_acrtCurrent(m_iLastRule).oRule(m_iCurrentRule).iValue = CInt(strReturn)
            lvCBRules.Items(m_iLastRule).SubItems(6).Text = CStr(m_acrtCurrent(m_iLastRule).oRule(m_iCurrentRule).iValue)
        ElseIf m_llCompound.Links(iLinkRef).Tag = "Answer-Value" Then
            strReturn = showAnswers()
            If strReturn = "Nothing" Or strReturn = Nothing Then
                Exit Sub
            End If

            ' The total-correct entry is stored as answer "0", and any other entry keeps only its
            ' leading number, so "2 Blue" becomes "2". Subitem 5 receives the same text.
            If strReturn.Equals(My.Resources.Branching.Branch_TotCor) Then
                m_acrtCurrent(m_iLastRule).oRule(m_iCurrentRule).sAnswer = "0"
            Else
                m_acrtCurrent(m_iLastRule).oRule(m_iCurrentRule).sAnswer = Split(strReturn, " ")(0)
            End If

            lvCBRules.Items(m_iLastRule).SubItems(5).Text = m_acrtCurrent(m_iLastRule).oRule(m_iCurrentRule).sAnswer
        End If

        ' The label text is edited directly instead of being rebuilt from the template, so the
        ' later links have to be shifted by hand.
        If Not (strReturn = "Nothing" Or strReturn = Nothing) Then
            For iIndex = iLinkRef + 1 To m_llCompound.Links.Count - 1
                m_llCompound.Links(iIndex).Start = m_llCompound.Links(iIndex).Start - (e.Link.Length - strReturn.Length)
            Next
            m_rtbCompound.Controls.Remove(m_llCompound)
            m_llCompound.Text = m_llCompound.Text.Remove(e.Link.Start, e.Link.Length)
            m_llCompound.Text = m_llCompound.Text.Insert(e.Link.Start, strReturn)
            m_llCompound.Links(iLinkRef).Length = strReturn.Length
            m_rtbCompound.Controls.Add(m_llCompound)
        End If
    End Sub

    ''' <summary>
    ''' Checks every link of the editor for text still equal to its placeholder, and collects one
    ''' message line for each missing comparison, value or answer. If anything is missing, the
    ''' message is shown and the dialog stays open. Otherwise the rule sentence is redrawn and the
    ''' dialog closes as a deliberate close, so a new condition is kept.
    ''' </summary>
    Private Sub m_bCompoundOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim strError As String = ""

        Dim iIndex As Integer
        For iIndex = 0 To m_llCompound.Links.Count - 1
            If m_llCompound.Links(iIndex).Tag = "Comparison" Then
                If m_llCompound.Text.Substring(m_llCompound.Links(iIndex).Start, m_llCompound.Links(iIndex).Length) = My.Resources.Branching.Branch_lblCompOp Then
                    strError = strError & My.Resources.Branching.Branch_ChooseCompOp & ChrW(13) & ChrW(10)
                End If
            ElseIf m_llCompound.Links(iIndex).Tag = "X-Value" Then
                If m_llCompound.Text.Substring(m_llCompound.Links(iIndex).Start, m_llCompound.Links(iIndex).Length) = My.Resources.Branching.Branch_lblValue Then
                    strError = strError & My.Resources.Branching.Branch_ChooseVal & ChrW(13) & ChrW(10)
                End If
            ElseIf m_llCompound.Links(iIndex).Tag = "Answer-Value" Then
                If m_llCompound.Text.Substring(m_llCompound.Links(iIndex).Start, m_llCompound.Links(iIndex).Length) = My.Resources.Branching.Branch_SelectedAns Then
                    strError = strError & My.Resources.Branching.Branch_ChooseAns & ChrW(13) & ChrW(10)
                End If
            End If
        Next

        If strError <> "" Then
            ControlModule.TPMessageBox(strError, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, Nothing)
        Else
            createLabel()
            m_bClosing = True
            m_frmCompound.Close()
            m_frmCompound.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Every close of this form runs the Cancel logic, which clears the rules held in memory. Save
    ''' writes the tag before calling Close, so that clearing does not undo a save.
    ''' </summary>
    Private Sub frmBranchingRules_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        bCancel.PerformClick()
    End Sub

    ''' <summary>
    ''' Sets the captions, fills cboSlides and Templates, and prepares lvCBRules with its
    ''' placeholder row. Add, Delete, Rename, AND and OR stay disabled until a slide is chosen, and
    ''' the slide handler then enables Add. The rule sentence label is created here once and placed
    ''' inside rtbRuleDesc.
    ''' </summary>
    Private Sub frmBranchingRules_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_crCurrent = New CompoundRule

        Me.Text = My.Resources.Branching.Branch_CondBranch
        Me.bOK.Text = "Save"
        Me.bCancel.Text = "Cancel"
        Me.bAddRule.Text = "Add"
        Me.bDeleteRule.Text = "Delete"
        Me.bAndRule.Text = My.Resources.Branching.Branch_ANDCond
        Me.bOrRule.Text = My.Resources.Branching.Branch_ORCond
        Me.Label3.Text = My.Resources.Branching.Branch_SelectSlide
        Me.bRenameRule.Text = My.Resources.Branching.Branch_Rename
        Me.Label1.Text = My.Resources.Branching.Branch_CondBranchRule
        Me.Label2.Text = My.Resources.Branching.Branch_CondBranchRuleDesc
        Me.tpCBRules.Text = My.Resources.Branching.Branch_CondBranchRule
        Me.lvchRuleName.Text = My.Resources.Branching.Branch_RuleName

        populateComboBox()
        setupTemplates()
        createListViewColumns()
        emptyRules()

        bDeleteRule.Enabled = False
        bAddRule.Enabled = False
        bRenameRule.Enabled = False
        bAndRule.Enabled = False
        bOrRule.Enabled = False
        m_llallone = New LinkLabel
        lvCBRules.MultiSelect = False
        ' The placeholder row is left unselected; a real first row is selected.
        If lvCBRules.Items(0).Text = " " Then
            lvCBRules.Items(0).Selected = False
        Else
            lvCBRules.Items(0).Selected = True
        End If
        lvCBRules.Select()

        rtbRuleDesc.Controls.Add(m_llallone)
        AddHandler m_llallone.LinkClicked, AddressOf m_llallone_ClickAny
    End Sub

    ''' <summary>
    ''' Handles a click on the rule sentence. The clicked link's position in the link list becomes
    ''' m_iCurrentRule, which for condition links is the condition index. A "Slides" link asks for
    ''' the destination and stores its number in iDestSlideID1 and subitem 2. A "Condition" link
    ''' still showing the plain label first asks for a type and stops on cancel; a condition with a
    ''' type then opens the compound editor and redraws, and one without a type asks for the type
    ''' again.
    ''' </summary>
    Private Sub m_llallone_ClickAny(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        lvCBRules.Select()
        lvCBRules.Focus()
        Dim strReturn As String = ""
        Dim iIndex As Integer
        Dim iLinkRef As Integer = -1

        Dim llCurrent As LinkLabel = CType(sender, LinkLabel)

        For iIndex = 0 To llCurrent.Links.Count - 1
            If llCurrent.Links(iIndex).Start = e.Link.Start Then
                iLinkRef = iIndex
                m_iCurrentRule = iLinkRef
            End If
        Next

        If iLinkRef < m_llallone.Links.Count Then
            If m_acrtCurrent(m_iLastRule).sName <> Nothing Then
                If m_llallone.Links(iLinkRef).Tag = "Slides" Then
                    strReturn = showSlides()
                    If strReturn = "Nothing" Or strReturn = Nothing Then
                        Exit Sub
                    End If
                    m_acrtCurrent(m_iLastRule).iDestSlideID1 = CInt(Split(strReturn, " ")(0))
                    lvCBRules.Items(m_iLastRule).SubItems(2).Text = m_acrtCurrent(m_iLastRule).iDestSlideID1

                ElseIf m_llallone.Links(iLinkRef).Tag = "Next" Then
                    strReturn = showSlides()
                    If strReturn = "Nothing" Or strReturn = Nothing Then
                        Exit Sub
                    End If
                    m_acrtCurrent(m_iLastRule).iDestSlideID2 = CInt(Split(strReturn, " ")(0))
                    lvCBRules.Items(m_iLastRule).SubItems(3).Text = m_acrtCurrent(m_iLastRule).iDestSlideID2

                ElseIf m_llallone.Links(iLinkRef).Tag = "Condition" Then
                    ' Link text equal to the condition label means the condition has no type yet;
                    ' m_bNew then lets an abandoned compound edit remove or reset the condition.
                    If m_llallone.Text.Substring(m_llallone.Links(iLinkRef).Start, m_llallone.Links(iLinkRef).Length) = My.Resources.Branching.Branch_lblCond Then
                        m_bNew = True
                        If getRule(iLinkRef) = -1 Then
                            Exit Sub
                        End If
                    Else
                        m_bNew = False
                    End If

                    If m_acrtCurrent(m_iLastRule).oRule(iLinkRef).iTemplateID <> -1 Then
                        compoundCondition(Templates(m_acrtCurrent(m_iLastRule).oRule(iLinkRef).iTemplateID).sTemplate, iLinkRef)
                        createLabel()
                    Else
                        getRule(iLinkRef)
                    End If
                End If
            End If

            ' Only a destination choice leaves strReturn set here. The link text is replaced in
            ' place, later links are shifted by the length difference, and createLabel then
            ' redraws the whole sentence from the rule.
            If Not (strReturn = "Nothing" Or strReturn = Nothing) Then
                For iIndex = iLinkRef + 1 To m_llallone.Links.Count - 1
                    m_llallone.Links(iIndex).Start = m_llallone.Links(iIndex).Start - (e.Link.Length - strReturn.Length)
                Next
                rtbRuleDesc.Controls.Remove(m_llallone)
                m_llallone.Text = m_llallone.Text.Remove(e.Link.Start, e.Link.Length)
                m_llallone.Text = m_llallone.Text.Insert(e.Link.Start, strReturn)
                m_llallone.Links(iLinkRef).Length = strReturn.Length
                rtbRuleDesc.Controls.Add(m_llallone)
                createLabel()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Defines the three condition types. The first two have comparison, value and answer
    ''' placeholders, and m_llCompound_ClickAny asks for a percentage for the first and a response
    ''' count for the second. The third has only an answer placeholder and fixes the comparison at
    ''' code 3, the equal code of the 1 to 6 mapping. Assigning -1 to the string fields stores "-1",
    ''' which the editors treat as not chosen.
    ''' </summary>
    Private Sub setupTemplates()
        Templates(0).sName = My.Resources.Branching.Branch_PercResp
        Templates(0).sTemplate = """" & "^" & My.Resources.Branching.Branch_lblCompOp & """ " & """" & "^" & My.Resources.Branching.Branch_lblValue & """ " & My.Resources.Branching.Branch_PercRespAns & " " & """" & "^" & My.Resources.Branching.Branch_SelectedAns & """"
        Templates(0).sAnswer = -1
        Templates(0).iValue = -1
        Templates(0).sCompOp = -1
        Templates(0).sLogOp = -1

        Templates(1).sName = My.Resources.Branching.Branch_NumResp
        Templates(1).sTemplate = """" & "^" & My.Resources.Branching.Branch_lblCompOp & """ " & """" & "^" & My.Resources.Branching.Branch_lblValue & """ " & My.Resources.Branching.Branch_RespAns & " " & """" & "^" & My.Resources.Branching.Branch_SelectedAns & """"
        Templates(1).sAnswer = -1
        Templates(1).iValue = -1
        Templates(1).sCompOp = -1
        Templates(1).sLogOp = -1

        Templates(2).sName = My.Resources.Branching.Branch_MajRules
        Templates(2).sTemplate = My.Resources.Branching.Branch_MajRespAns & " " & """" & "^" & My.Resources.Branching.Branch_SelectedAns & """"
        Templates(2).sAnswer = -1
        Templates(2).sCompOp = 3
        Templates(2).sLogOp = -1
    End Sub

    ''' <summary>
    ''' Only sets display options on lvCBRules; no columns are added here.
    ''' </summary>
    Private Sub createListViewColumns()
        lvCBRules.Enabled = True
        lvCBRules.FullRowSelect = True
        lvCBRules.GridLines = False
        lvCBRules.HeaderStyle = ColumnHeaderStyle.Nonclickable
        lvCBRules.Select()
        lvCBRules.View = View.Details
    End Sub

    ''' <summary>
    ''' Adds the placeholder row, with text " ", when the list is empty. isEmptyRule, the Load
    ''' handler and the slide handler treat a first row of " " as having no rules.
    ''' </summary>
    Private Sub emptyRules()
        If lvCBRules.Items.Count = 0 Then
            Dim nextItem As New ListViewItem(" ")
            lvCBRules.Items.Add(nextItem)
        End If
    End Sub

    ''' <summary>
    ''' True only when some row is selected and the first row is the placeholder; with no selection
    ''' it returns False, even if the placeholder is the only row.
    ''' </summary>
    Private Function isEmptyRule() As Boolean
        If lvCBRules.SelectedItems.Count > 0 Then
            If lvCBRules.Items(0).Text = " " Then
                Return True
            End If
        Else : Return False
        End If
        Return False
    End Function

    ''' <summary>
    ''' Rebuilds the sentence for the rule at m_iLastRule from its template, or clears it when no
    ''' row is selected. The template is split at each quote-and-caret pair, each piece is written
    ''' back with its quote, and a link is laid over every placeholder. Condition placeholders
    ''' become "Condition" links that show the type name once one is chosen; the destination becomes
    ''' a "Slides" link showing the number and the question. Condition pieces come before the
    ''' destination piece, so link indexes up to iCount - 1 match condition indexes.
    ''' </summary>
    Private Sub createLabel()
        If lvCBRules.SelectedItems.Count > 0 Then
            m_llallone.Height = rtbRuleDesc.Height
            m_llallone.Width = rtbRuleDesc.Width
            Dim iIndex As Integer
            Dim siteIndex As Integer
            Dim iSiteOffset As Integer
            If m_acrtCurrent(m_iLastRule).sName <> Nothing Or m_acrtCurrent(m_iLastRule).sName = "" Then

                Dim sSegments() As String = Split(m_acrtCurrent(m_iLastRule).sTemplate, """^")
                m_llallone.Text = ""
                ' Links(0) is removed Count times because each removal shifts the rest down; this
                ' empties the collection.
                For iIndex = 0 To m_llallone.Links.Count - 1
                    m_llallone.Links.Remove(m_llallone.Links(0))
                Next

                For iIndex = 0 To sSegments.Length - 1
                    ' iSiteOffset is taken before the piece is added, so a placeholder at the
                    ' start of the piece begins one past the quote written in front of it.
                    iSiteOffset = m_llallone.Text.Length + 1
                    If iIndex = 0 Then
                        m_llallone.Text = m_llallone.Text & sSegments(iIndex)
                    Else
                        m_llallone.Text = m_llallone.Text & """" & sSegments(iIndex)
                    End If
                    Dim LineBreakIndex As Integer = m_llallone.Text.LastIndexOf(ChrW(13) & ChrW(10))
                    ' A line break follows a piece once the current line is longer than 60
                    ' characters. Example: 72 characters since the last break adds one. With no
                    ' break yet, LastIndexOf gives -1, so the whole length plus one is compared.
                    If m_llallone.Text.Length - LineBreakIndex > 60 Then
                        m_llallone.Text = m_llallone.Text & ChrW(13) & ChrW(10)
                    End If

                    If siteIndex = sSegments(iIndex).IndexOf(My.Resources.Branching.Branch_SlideSelection) Then
                        If m_acrtCurrent(m_iLastRule).iDestSlideID1 = 0 Or m_acrtCurrent(m_iLastRule).iDestSlideID1 = 0 Then
                            m_llallone.Links.Add(siteIndex + iSiteOffset, My.Resources.Branching.Branch_SlideSelection.ToString.Length)
                            m_llallone.Links.Item(m_llallone.Links.Count - 1).Tag = "Slides"
                        Else
                            ' With a destination chosen, the link shows the number and the
                            ' question, such as "4 question text". Without question text, a
                            ' destination below the slide count shows the number followed by the
                            ' generic slide label; anything else falls back to the placeholder and
                            ' clears the destination.
                            Dim strQuestion As String = getQuestion(m_acrtCurrent(m_iLastRule).iDestSlideID1)
                            If strQuestion <> Nothing Then
                                strQuestion = strQuestion.Insert(0, m_acrtCurrent(m_iLastRule).iDestSlideID1 & " ")
                                m_llallone.Links.Add(siteIndex + iSiteOffset, strQuestion.Length)
                                m_llallone.Links.Item(m_llallone.Links.Count - 1).Tag = "Slides"
                                m_llallone.Text = m_llallone.Text.Replace(My.Resources.Branching.Branch_SlideSelection, strQuestion)
                            Else
                                If m_acrtCurrent(m_iLastRule).iDestSlideID1 < Common.PPApp.ActivePresentation.Slides.Count Then
                                    strQuestion = m_acrtCurrent(m_iLastRule).iDestSlideID1 & My.Resources.Branching.Branch_Slide
                                    m_llallone.Links.Add(siteIndex + iSiteOffset, strQuestion.Length)
                                    m_llallone.Links.Item(m_llallone.Links.Count - 1).Tag = "Slides"
                                    m_llallone.Text = m_llallone.Text.Replace(My.Resources.Branching.Branch_SlideSelection, strQuestion)
                                Else
                                    m_llallone.Links.Add(siteIndex + iSiteOffset, My.Resources.Branching.Branch_SlideSelection.ToString.Length)
                                    m_llallone.Links.Item(m_llallone.Links.Count - 1).Tag = "Slides"
                                    m_acrtCurrent(m_iLastRule).iDestSlideID1 = 0
                                End If
                            End If
                        End If
                    ElseIf siteIndex = sSegments(iIndex).IndexOf(My.Resources.Branching.Branch_lblCond) Then
                        ' Piece n after the first holds condition n - 1. A condition with a type
                        ' shows the type's name instead of the label, except for type IDs 4 and 5,
                        ' which keep the label.
                        If iIndex - 1 < m_acrtCurrent(m_iLastRule).iCount And iIndex - 1 >= 0 Then
                            If m_acrtCurrent(m_iLastRule).oRule(iIndex - 1).iTemplateID <> -1 Then
                                If ((m_acrtCurrent(m_iLastRule).oRule(iIndex - 1).iTemplateID <> 4) And (m_acrtCurrent(m_iLastRule).oRule(iIndex - 1).iTemplateID <> 5)) Then
                                    m_llallone.Links.Add(siteIndex + iSiteOffset, Templates(m_acrtCurrent(m_iLastRule).oRule(iIndex - 1).iTemplateID).sName.Length)
                                    m_llallone.Text = m_llallone.Text.Remove(siteIndex + iSiteOffset, My.Resources.Branching.Branch_lblCond.ToString.Length)
                                    m_llallone.Text = m_llallone.Text.Insert(siteIndex + iSiteOffset, Templates(m_acrtCurrent(m_iLastRule).oRule(iIndex - 1).iTemplateID).sName)
                                    m_llallone.Links.Item(m_llallone.Links.Count - 1).Tag = "Condition"
                                Else
                                    m_llallone.Links.Add(siteIndex + iSiteOffset, My.Resources.Branching.Branch_lblCond.ToString.Length)
                                    m_llallone.Links.Item(m_llallone.Links.Count - 1).Tag = "Condition"
                                End If
                            Else
                                m_llallone.Links.Add(siteIndex + iSiteOffset, My.Resources.Branching.Branch_lblCond.ToString.Length)
                                m_llallone.Links.Item(m_llallone.Links.Count - 1).Tag = "Condition"
                            End If
                        Else
                            m_llallone.Links.Add(siteIndex + iSiteOffset, My.Resources.Branching.Branch_lblCond.ToString.Length)
                            m_llallone.Links.Item(m_llallone.Links.Count - 1).Tag = "Condition"
                        End If
                    End If
                Next
            End If
        Else
            m_llallone.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Returns the flattened question text of the slide at index slideID when that slide has a
    ''' non-empty SlideGUID tag, and the generic slide label when the tag is empty. It returns
    ''' Nothing when the question text is empty or no slide has that index. createLabel adds the
    ''' number in front itself.
    ''' </summary>
    Private Function getQuestion(ByVal slideID As Integer) As String
        Dim nextSlide As PowerPoint.Slide
        For Each nextSlide In Common.PPApp.ActivePresentation.Slides
            If nextSlide.SlideIndex = slideID And nextSlide.Tags("SlideGUID") <> "" Then
                If nextSlide.Shapes.Item("TPQuestion").TextFrame.TextRange.Text.Replace(ChrW(11), " ") _
                                                    .Replace(ChrW(9), " ").Replace(ChrW(13) & ChrW(10), " ").Replace(ChrW(13), " ").Replace(ChrW(10), " ") = Nothing Then
                    Return Nothing
                Else : Return nextSlide.Shapes.Item("TPQuestion").TextFrame.TextRange.Text.Replace(ChrW(11), " ") _
                                                    .Replace(ChrW(9), " ").Replace(ChrW(13) & ChrW(10), " ").Replace(ChrW(13), " ").Replace(ChrW(10), " ")
                End If
            ElseIf nextSlide.SlideIndex = slideID And nextSlide.Tags("SlideGUID") = "" Then
                Return My.Resources.Branching.Branch_Slide
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the entry for answer iAns of the slide chosen in cboSlides. For multiple-choice and
    ''' group assignment slides, it is the number, a space and paragraph iAns of the TPAnswers shape
    ''' with line breaks removed. For true/false and ranking slides, it is the total-correct label
    ''' when iAns is 0. Every other case returns an empty string.
    ''' </summary>
    Private Function getAnswer(ByVal iAns As Integer) As String
        Dim iSlide As Integer = CInt(Split(CStr(cboSlides.SelectedItem), " ")(0))
        For Each nextSlide As PowerPoint.Slide In Common.PPApp.ActivePresentation.Slides
            If nextSlide.SlideIndex = iSlide Then
                Dim aSlide As ITPSlide = TPSlides.LoadSlide(nextSlide, False)
                Select Case aSlide.SlideType
                    Case ITPSlide.TPSlideType.MultiChoiceSlide, ITPSlide.TPSlideType.GroupAssignmentSlide, ITPSlide.TPSlideType.GroupAssignmentSlide
                        Dim answerText As Microsoft.Office.Interop.PowerPoint.TextRange = nextSlide.Shapes.Item("TPAnswers").TextFrame.TextRange.Paragraphs(iAns)
                        Return iAns & " " & answerText.Text.Replace(ChrW(13) & ChrW(10), "")
                    Case ITPSlide.TPSlideType.TrueFalse, ITPSlide.TPSlideType.RankingDataSlide
                        If iAns = 0 Then
                            Return My.Resources.Branching.Branch_TotCor
                        End If
                End Select
                Exit For
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Closes only when every rule validates and has been written; saveData, as shown, returns True
    ''' on every path.
    ''' </summary>
    Private Sub bOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bOK.Click
        'Validate
        If ValidateRules() Then
            'save data
            If saveData() Then
                Me.Close()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Keeps m_iLastRule on the selected row and redraws its sentence. When a different row is
    ''' selected, the previous rule is checked first with ValidateLastRule, which shows any
    ''' problems. The index then moves to the new row either way: directly when the check fails, and
    ''' through the second branch below when it passes. With no selection and only one row left,
    ''' that row is selected again.
    ''' </summary>
    Private Sub lvCBRules_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvCBRules.SelectedIndexChanged
        Dim iIndex As Integer = 0
        For iIndex = 0 To lvCBRules.Items.Count - 1
            If lvCBRules.Items(iIndex).Selected Then
                If iIndex <> m_iLastRule Then
                    If Not ValidateLastRule() Then
                        m_iLastRule = iIndex
                    End If
                End If
                Exit For
            End If
        Next
        If Not m_acrtCurrent Is Nothing Then
            If iIndex = m_iLastRule And iIndex < m_acrtCurrent.Length And iIndex < lvCBRules.Items.Count Then
                'NothingChanged
                lvCBRules.Items(m_iLastRule).Focused = True
                lvCBRules.Items(m_iLastRule).Selected = True
                If Not isEmptyRule() And lvCBRules.SelectedItems.Count > 0 Then
                    ' Subitem 8 carries the rule's condition type ID; rows loaded from a tag hold
                    ' " " there, which is read as -1.
                    If lvCBRules.Items(m_iLastRule).SubItems(8).Text = " " Then
                        m_acrtCurrent(m_iLastRule).iTemplateID = -1
                    Else : m_acrtCurrent(m_iLastRule).iTemplateID = CInt(lvCBRules.Items(m_iLastRule).SubItems(8).Text)
                    End If

                    bAndRule.Enabled = True
                    bOrRule.Enabled = True
                Else
                    bAndRule.Enabled = False
                    bOrRule.Enabled = False
                End If
                createLabel()
                lvCBRules.Select()
            ElseIf iIndex < lvCBRules.Items.Count Then
                m_iLastRule = iIndex
                createLabel()
                lvCBRules.Items(m_iLastRule).Focused = True
                lvCBRules.Items(m_iLastRule).Selected = True
            ElseIf lvCBRules.Items.Count = 1 Then 'Removed last item from list, cur Index = 0
                lvCBRules.Items(0).Focused = True
                lvCBRules.Items(0).Selected = True
                createLabel()
            End If
        End If

        ' Rename and Delete are usable only while a real rule exists.
        If isEmptyRule() Or m_acrtCurrent Is Nothing Then
            bRenameRule.Enabled = False
            bDeleteRule.Enabled = False
        Else
            bRenameRule.Enabled = True
            bDeleteRule.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Writes every rule of m_acrtCurrent into the "Branches" tag of the conditional slide. Each
    ''' condition becomes a comma-separated record: connector, answer number, comparison code,
    ''' stored type code, value, first destination, second destination, name. Records are joined by
    ''' semicolons; a rule's earlier conditions end with "0,0," and an empty name, and only the last
    ''' carries the destinations and the name. The loader starts a new rule at each record beginning
    ''' with "0", so a rule's first condition is always written with connector 0.
    ''' </summary>
    Private Function saveData() As Boolean
        Dim strOutput As String = ""

        ' Without an open presentation nothing is written, and saving counts as done.
        If Common.PPApp.Presentations.Count = 0 Then
            Return True
        End If
        If Not m_acrtCurrent Is Nothing Then
            Dim iIndex As Integer
            Dim iCIndex As Integer
            For iCIndex = 0 To m_acrtCurrent.Length - 1
                ' Example: one condition with answer 2, comparison code 1, the first type, value
                ' 50, destination 5, no second destination and name R writes "0,2,1,2,50,5,0,R".
                If m_acrtCurrent(iCIndex).iCount = 1 Then
                    If iCIndex = 0 Then
                        ' A following rule starts with ";" unless the text already ends in one,
                        ' which keeps records separated.
                        strOutput = strOutput & "0,"
                    ElseIf strOutput.EndsWith(";") Then
                        strOutput = strOutput & "0,"
                    Else
                        strOutput = strOutput & ";0,"
                    End If
                    If m_acrtCurrent(iCIndex).oRule(m_acrtCurrent(iCIndex).iCount - 1).sAnswer.Equals(My.Resources.Branching.Branch_TotCor) Then
                        strOutput = strOutput & "0,"
                    Else
                        strOutput = strOutput & Split(m_acrtCurrent(iCIndex).oRule(m_acrtCurrent(iCIndex).iCount - 1).sAnswer, " ")(0) & ","
                    End If
                    If m_acrtCurrent(iCIndex).oRule(m_acrtCurrent(iCIndex).iCount - 1).sCompOp = My.Resources.Branching.Branch_GT Or m_acrtCurrent(iCIndex).oRule(m_acrtCurrent(iCIndex).iCount - 1).sCompOp = "1" Then
                        strOutput = strOutput & "1,"
                    ElseIf m_acrtCurrent(iCIndex).oRule(m_acrtCurrent(iCIndex).iCount - 1).sCompOp = My.Resources.Branching.Branch_LT Or m_acrtCurrent(iCIndex).oRule(m_acrtCurrent(iCIndex).iCount - 1).sCompOp = "2" Then
                        strOutput = strOutput & "2,"
                    ElseIf m_acrtCurrent(iCIndex).oRule(m_acrtCurrent(iCIndex).iCount - 1).sCompOp = My.Resources.Branching.Branch_EQ Or m_acrtCurrent(iCIndex).oRule(m_acrtCurrent(iCIndex).iCount - 1).sCompOp = "3" Then
                        strOutput = strOutput & "3,"
                    ElseIf m_acrtCurrent(iCIndex).oRule(m_acrtCurrent(iCIndex).iCount - 1).sCompOp = My.Resources.Branching.Branch_NE Or m_acrtCurrent(iCIndex).oRule(m_acrtCurrent(iCIndex).iCount - 1).sCompOp = "4" Then
                        strOutput = strOutput & "4,"
                    ElseIf m_acrtCurrent(iCIndex).oRule(m_acrtCurrent(iCIndex).iCount - 1).sCompOp = My.Resources.Branching.Branch_GE Or m_acrtCurrent(iCIndex).oRule(m_acrtCurrent(iCIndex).iCount - 1).sCompOp = "5" Then
                        strOutput = strOutput & "5,"
                    ElseIf m_acrtCurrent(iCIndex).oRule(m_acrtCurrent(iCIndex).iCount - 1).sCompOp = My.Resources.Branching.Branch_LE Or m_acrtCurrent(iCIndex).oRule(m_acrtCurrent(iCIndex).iCount - 1).sCompOp = "6" Then
                        strOutput = strOutput & "6,"
                    Else : strOutput = strOutput & "0,"
                    End If
                    ' Stored type codes differ from template indexes: index 0 is written as 2, 1
                    ' as 1, 2 as 3, 3 as 4, and anything else as 0. The slide handler maps them
                    ' back.
                    Select Case (m_acrtCurrent(iCIndex).oRule(m_acrtCurrent(iCIndex).iCount - 1).iTemplateID)
                        Case 0
                            strOutput = strOutput & "2,"
                        Case 1
                            strOutput = strOutput & "1,"
                        Case 2
                            strOutput = strOutput & "3,"
                        Case 3
                            strOutput = strOutput & "4,"
                        Case Else
                            strOutput = strOutput & "0,"
                    End Select
                    strOutput = strOutput & m_acrtCurrent(iCIndex).oRule(m_acrtCurrent(iCIndex).iCount - 1).iValue & ","

                    strOutput = strOutput & m_acrtCurrent(iCIndex).iDestSlideID1 & ","
                    strOutput = strOutput & m_acrtCurrent(iCIndex).iDestSlideID2 & ","
                    strOutput = strOutput & m_acrtCurrent(iCIndex).sName
                Else
                    Dim iStringIndex As Integer = 0
                    For iIndex = 0 To m_acrtCurrent(iCIndex).iCount - 1
                        If iIndex = 0 Then
                            If strOutput = "" Then
                                strOutput = strOutput & "0,"
                            ElseIf strOutput.LastIndexOf(";") <> strOutput.Length - 1 Then
                                strOutput = strOutput & ";0,"
                            Else
                                strOutput = strOutput & "0,"
                            End If
                        Else
                            ' The connector of condition iIndex is read from the sentence piece
                            ' just before its caret. After bAndRule or bOrRule inserted it, that
                            ' piece ends in "and" or "or" plus a quote, written as 1 and 2.
                            Dim strArr() As String = Split(m_acrtCurrent(iCIndex).sTemplate, "^")
                            Dim iArrIndex As Integer
                            For iArrIndex = 0 To iIndex
                                iStringIndex += strArr(iArrIndex).Length
                            Next
                            If strArr(iIndex).EndsWith("and " & """") Then
                                strOutput = strOutput & "1,"
                            ElseIf strArr(iIndex).EndsWith("or " & """") Then
                                strOutput = strOutput & "2,"
                            End If
                        End If
                        If m_acrtCurrent(iCIndex).oRule(m_acrtCurrent(iCIndex).iCount - 1).sAnswer.Equals(My.Resources.Branching.Branch_TotCor) Then
                            strOutput = strOutput & "0,"
                        Else
                            strOutput = strOutput & Split(m_acrtCurrent(iCIndex).oRule(iIndex).sAnswer, " ")(0) & ","
                        End If
                        If m_acrtCurrent(iCIndex).oRule(iIndex).sCompOp = My.Resources.Branching.Branch_GT Or m_acrtCurrent(iCIndex).oRule(iIndex).sCompOp = "1" Then
                            strOutput = strOutput & "1,"
                        ElseIf m_acrtCurrent(iCIndex).oRule(iIndex).sCompOp = My.Resources.Branching.Branch_LT Or m_acrtCurrent(iCIndex).oRule(iIndex).sCompOp = "2" Then
                            strOutput = strOutput & "2,"
                        ElseIf m_acrtCurrent(iCIndex).oRule(iIndex).sCompOp = My.Resources.Branching.Branch_EQ Or m_acrtCurrent(iCIndex).oRule(iIndex).sCompOp = "3" Then
                            strOutput = strOutput & "3,"
                        ElseIf m_acrtCurrent(iCIndex).oRule(iIndex).sCompOp = My.Resources.Branching.Branch_NE Or m_acrtCurrent(iCIndex).oRule(iIndex).sCompOp = "4" Then
                            strOutput = strOutput & "4,"
                        ElseIf m_acrtCurrent(iCIndex).oRule(iIndex).sCompOp = My.Resources.Branching.Branch_GE Or m_acrtCurrent(iCIndex).oRule(iIndex).sCompOp = "5" Then
                            strOutput = strOutput & "5,"
                        ElseIf m_acrtCurrent(iCIndex).oRule(iIndex).sCompOp = My.Resources.Branching.Branch_LE Or m_acrtCurrent(iCIndex).oRule(iIndex).sCompOp = "6" Then
                            strOutput = strOutput & "6,"
                        Else : strOutput = strOutput & "0,"
                        End If
                        Select Case (m_acrtCurrent(iCIndex).oRule(iIndex).iTemplateID)
                            Case 0
                                strOutput = strOutput & "2,"
                            Case 1
                                strOutput = strOutput & "1,"
                            Case 2
                                strOutput = strOutput & "3,"
                            Case 3
                                strOutput = strOutput & "4,"
                            Case Else
                                strOutput = strOutput & "0,"
                        End Select

                        strOutput = strOutput & m_acrtCurrent(iCIndex).oRule(iIndex).iValue & ","
                        ' Example: two conditions joined by and, the second of the third type with
                        ' answer 3, give "0,2,1,2,50,0,0,;1,3,3,3,0,5,0,R;".
                        If iIndex < m_acrtCurrent(iCIndex).iCount - 1 Then
                            strOutput = strOutput & "0,0,;"
                        Else
                            strOutput = strOutput & m_acrtCurrent(iCIndex).iDestSlideID1 & ","
                            strOutput = strOutput & m_acrtCurrent(iCIndex).iDestSlideID2 & ","
                            strOutput = strOutput & m_acrtCurrent(iCIndex).sName & ";"
                        End If

                    Next
                End If
            Next
        End If
        If strOutput <> "" Then
            ' The tag goes on the slide whose index is the first rule's conditional slide; rules
            ' are created and loaded for the slide chosen in cboSlides at that time.
            Common.PPApp.ActivePresentation.Slides(m_acrtCurrent(0).iConditionalSlideID).Tags.Add("Branches", strOutput)
        Else
            ' With no rules, the tag is removed from the slide chosen in cboSlides.
            If Not (cboSlides.SelectedItem Is Nothing) Then
                Dim iIndex As Integer = cboSlides.SelectedItem.IndexOf(" ")
                iIndex = CInt(cboSlides.SelectedItem.ToString.Substring(0, iIndex))
                Common.PPApp.ActivePresentation.Slides(iIndex).Tags.Delete("Branches")
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Deletes the rule at m_iLastRule. With one row, the arrays are dropped and the placeholder
    ''' row comes back. With more rows, later rules move down one place, the array shrinks, the row
    ''' is removed and a neighbouring row is selected, which redraws through
    ''' lvCBRules_SelectedIndexChanged. The tag is not touched until the rules are saved.
    ''' </summary>
    Private Sub bDeleteRule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bDeleteRule.Click
        Dim iIndex As Integer

        If lvCBRules.Items.Count > 0 Then
            If Not isEmptyRule() Then
                If lvCBRules.Items.Count = 1 Then
                    lvCBRules.Items(0).Remove()
                    m_iLastRule -= 1
                    If m_iLastRule < 0 Then
                        m_iLastRule = 0
                    End If
                    m_crCurrent = Nothing
                    m_acrtCurrent = Nothing
                    bAndRule.Enabled = False
                    bOrRule.Enabled = False
                    emptyRules()
                    lvCBRules.Items(0).Selected = True
                ElseIf lvCBRules.Items.Count > 1 Then
                    Dim iRemovedRule As Integer = m_iLastRule
                    For iIndex = iRemovedRule To m_acrtCurrent.Length - 2
                        m_acrtCurrent(iIndex) = m_acrtCurrent(iIndex + 1)
                    Next
                    ReDim Preserve m_acrtCurrent(m_acrtCurrent.Length - 2)
                    lvCBRules.Items(iRemovedRule).Remove()
                    If lvCBRules.Items.Count < iRemovedRule Then
                        lvCBRules.Items(iRemovedRule).Selected = True
                    ElseIf iRemovedRule > 0 Then
                        lvCBRules.Items(iRemovedRule - 1).Selected = True
                    Else
                        lvCBRules.Items(0).Selected = True
                    End If
                End If
                bAddRule.Enabled = True
            End If
        End If
        lvCBRules.Items(m_iLastRule).Selected = True

    End Sub

    ''' <summary>
    ''' Switches the form to another slide's rules. If real rules are listed, reselecting the same
    ''' slide does nothing, a failed ValidateRules puts the previous slide back, and otherwise the
    ''' rules are saved to the previous slide. With no rules, that slide's tag is deleted instead.
    ''' The list and array are then cleared, and the new slide's tag is read in two passes: the
    ''' first sizes one rule per record starting with "0" and counts its conditions, and the second
    ''' fills the conditions and adds the rows.
    ''' </summary>
    Private Sub cboSlides_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSlides.SelectedIndexChanged
        If lvCBRules.Items.Count > 0 And lvCBRules.Items(0).Text <> " " Then
            If cboSlides.SelectedIndex = m_iLastSlide Then
                Exit Sub
            ElseIf Not ValidateRules() Then
                ' Setting the index back raises this handler again with the previous index, and
                ' that call returns at once through the check above.
                cboSlides.SelectedIndex = m_iLastSlide
                Exit Sub
            Else
                saveData()
            End If
        Else 'delete condition tags for last selected slide.
            If m_iLastSlide > -1 Then
                Dim sSlideID As Integer = 0
                sSlideID = cboSlides.Items(m_iLastSlide).IndexOf(" ")
                sSlideID = CInt(cboSlides.Items(m_iLastSlide).ToString.Substring(0, sSlideID))

                Common.PPApp.ActivePresentation.Slides(sSlideID).Tags.Delete("Branches")
            End If
        End If

        bAddRule.Enabled = True
        'delete all
        Dim iIndex As Integer = 0
        For iIndex = 0 To lvCBRules.Items.Count - 1
            lvCBRules.Items(0).Remove()
            m_iLastRule -= 1
        Next
        If m_iLastRule < 0 Then
            m_iLastRule = 0
        End If
        m_acrtCurrent = Nothing
        ReDim m_acrtCurrent(0)
        'find slide code
        Dim selectedSlide() As String = Split(CStr(cboSlides.SelectedItem), " ")
        'now selectedSlide(0) contains userinput slide id
        'find the slide that contains code
        Dim nextSlide As PowerPoint.Slide
        'check all slides
        For Each nextSlide In Common.PPApp.ActivePresentation.Slides
            If selectedSlide(0) = nextSlide.SlideIndex Then
                ' Example: records starting "0", "1", "0" give a first rule with two conditions
                ' and a second rule with one; the empty string after a trailing semicolon is
                ' skipped.
                Dim strArray() As String = Split(nextSlide.Tags("Branches"), ";")
                Dim rCount As Integer = 0
                Dim iCondCount As Integer
                If strArray.Length >= 1 And strArray(0) <> "" Then
                    bAndRule.Enabled = True
                    bOrRule.Enabled = True
                    rCount = 0
                    iCondCount = 1
                    For iIndex = 0 To strArray.Length - 1
                        If strArray(iIndex).Length > 0 Then

                            If CStr(strArray(iIndex)(0)) = "0" Then
                                rCount += 1
                                ReDim Preserve m_acrtCurrent(rCount - 1)
                                m_acrtCurrent(rCount - 1).sTemplate = My.Resources.Branching.Branch_If & " """ & "^" & My.Resources.Branching.Branch_lblCond & """ " & My.Resources.Branching.Branch_GoTo & " """ & "^" & My.Resources.Branching.Branch_SlideSelection
                                If rCount > 1 Then
                                    ReDim m_acrtCurrent(rCount - 2).oRule(iCondCount - 1)
                                    m_acrtCurrent(rCount - 2).iCount = iCondCount
                                End If
                                iCondCount = 1
                            Else : iCondCount += 1
                            End If
                        End If

                    Next

                    ReDim m_acrtCurrent(rCount - 1).oRule(iCondCount - 1)
                    m_acrtCurrent(rCount - 1).iCount = iCondCount
                    Dim iCurrentIndex As Integer = 0

                    For rCount = 0 To m_acrtCurrent.Length - 1
                        Dim iCount As Integer
                        For iCount = 0 To m_acrtCurrent(rCount).oRule.Length - 1
                            Dim sFields() As String = Split(strArray(iCurrentIndex), ",")
                            m_acrtCurrent(rCount).oRule(iCount).iLogOp = CInt(sFields(0))
                            m_acrtCurrent(rCount).oRule(iCount).sAnswer = sFields(1)
                            m_acrtCurrent(rCount).oRule(iCount).sCompOp = sFields(2)
                            m_acrtCurrent(rCount).oRule(iCount).iValue = CInt(sFields(4))
                            ' The stored type code is mapped back to a template index, the reverse
                            ' of saveData: 1 gives 1, 2 gives 0, 3 gives 2, 4 gives 3, and
                            ' anything else gives -1.
                            Select Case sFields(3)
                                Case 1
                                    m_acrtCurrent(rCount).oRule(iCount).iTemplateID = 1
                                Case 2
                                    m_acrtCurrent(rCount).oRule(iCount).iTemplateID = 0
                                Case 3
                                    m_acrtCurrent(rCount).oRule(iCount).iTemplateID = 2
                                Case 4
                                    m_acrtCurrent(rCount).oRule(iCount).iTemplateID = 3
                                Case Else
                                    m_acrtCurrent(rCount).oRule(iCount).iTemplateID = -1
                            End Select

                            m_acrtCurrent(rCount).iConditionalSlideID = CInt(selectedSlide(0))
                            m_acrtCurrent(rCount).iDestSlideID1 = CInt(sFields(5))
                            ' A record with no more than six fields gets no second destination,
                            ' and the existing-rule label becomes its name.
                            If sFields.Length > 6 Then
                                m_acrtCurrent(rCount).iDestSlideID2 = CInt(sFields(6))
                                m_acrtCurrent(rCount).sName = sFields(7)
                            Else
                                m_acrtCurrent(rCount).iDestSlideID2 = 0
                                m_acrtCurrent(rCount).sName = My.Resources.Branching.Branch_ExistRule
                            End If
                            ' The rule's name is taken from each record in turn, and only records
                            ' with a name add a row. A rule's earlier conditions are saved with an
                            ' empty name, so each rule gets one row, from its last record.
                            If m_acrtCurrent(rCount).sName <> "" Then
                                Dim nextItem As New ListViewItem
                                nextItem.Text = m_acrtCurrent(rCount).sName
                                nextItem.SubItems.Add(m_acrtCurrent(rCount).iConditionalSlideID)
                                nextItem.SubItems.Add(m_acrtCurrent(rCount).iDestSlideID1)
                                nextItem.SubItems.Add(m_acrtCurrent(rCount).iDestSlideID2)
                                nextItem.SubItems.Add(m_acrtCurrent(rCount).sTemplate)
                                nextItem.SubItems.Add(" ")
                                nextItem.SubItems.Add(" ")
                                nextItem.SubItems.Add(" ")
                                nextItem.SubItems.Add(" ")
                                nextItem.SubItems.Add(" ")

                                Me.lvCBRules.Items.Add(nextItem)
                            End If
                            iCurrentIndex += 1
                        Next

                        ' In a rule with several conditions, each record with connector 1 or 2
                        ' replaces the text at the last condition placeholder with two
                        ' placeholders joined by "and" or "or". The sentence thus regains one
                        ' placeholder per condition, in the saved order, while single-condition
                        ' rules get the default sentence.
                        If m_acrtCurrent(rCount).iCount > 1 Then
                            Dim index As Integer
                            Dim index2 As Integer
                            For index = 0 To m_acrtCurrent(rCount).oRule.Length - 1
                                If m_acrtCurrent(rCount).oRule(index).iLogOp = 1 Then
                                    index2 = m_acrtCurrent(rCount).sTemplate.LastIndexOf("""" & "^" & My.Resources.Branching.Branch_lblCond & """")
                                    m_acrtCurrent(rCount).sTemplate = m_acrtCurrent(rCount).sTemplate.Remove(index2, 12)
                                    m_acrtCurrent(rCount).sTemplate = m_acrtCurrent(rCount).sTemplate.Insert(index2, """" & "^" & My.Resources.Branching.Branch_lblCond & """ and " & """" & "^" & My.Resources.Branching.Branch_lblCond & """")
                                    createLabel()

                                ElseIf m_acrtCurrent(rCount).oRule(index).iLogOp = 2 Then
                                    index2 = m_acrtCurrent(rCount).sTemplate.LastIndexOf("""" & "^" & My.Resources.Branching.Branch_lblCond & """")
                                    m_acrtCurrent(rCount).sTemplate = m_acrtCurrent(rCount).sTemplate.Remove(index2, 12)
                                    m_acrtCurrent(rCount).sTemplate = m_acrtCurrent(rCount).sTemplate.Insert(index2, """" & "^" & My.Resources.Branching.Branch_lblCond & """ or " & """" & "^" & My.Resources.Branching.Branch_lblCond & """")
                                    createLabel()
                                End If
                            Next
                        Else
                            m_acrtCurrent(rCount).sTemplate = My.Resources.Branching.Branch_If & " """ & "^" & My.Resources.Branching.Branch_lblCond & """ " & My.Resources.Branching.Branch_GoTo & " """ & "^" & My.Resources.Branching.Branch_SlideSelection & """"
                        End If
                    Next
                    ' Rules were loaded, so the slide search stops; a tag with no usable records
                    ' leaves the placeholder row instead.
                    If iCurrentIndex <> 0 Then
                        Exit For
                    End If
                    emptyRules()
                    GoTo doneRuleLoading
                Else
                    emptyRules()
                    GoTo doneRuleLoading
                End If
            End If
        Next
doneRuleLoading:
        ' Rename and Delete wait until a row is selected. Selecting the first row draws its
        ' sentence, and the new slide becomes the one compared against next time.
        bRenameRule.Enabled = False
        bDeleteRule.Enabled = False
        If lvCBRules.Items.Count > 0 Then
            lvCBRules.Items(0).Selected = True
            lvCBRules.Select()
            createLabel()
        End If
        m_iLastSlide = cboSlides.SelectedIndex
    End Sub

    ''' <summary>
    ''' Checks one row of lvCBRules: the row at index or, by default, the row at m_iLastRule, raised
    ''' to 0 if negative. All problems go into one message. A row whose text equals one of the two
    ''' response type names needs a comparison in subitem 7 (not empty or 0) and a value in subitem
    ''' 6 (not -1). Every real row needs an answer in subitem 5 (not empty or "-1"). The placeholder
    ''' row always passes, and an index past the last row returns False without a message.
    ''' </summary>
    Private Function ValidateLastRule(Optional ByVal index As Integer = -1) As Boolean
        Me.m_sInvalid = ""
        Dim nextItem As ListViewItem
        If index <> -1 Then
            nextItem = lvCBRules.Items(index)
        ElseIf m_iLastRule < lvCBRules.Items.Count Then
            If m_iLastRule < 0 Then
                m_iLastRule = 0
            End If
            nextItem = lvCBRules.Items(m_iLastRule)
        Else : Return False
        End If

        If nextItem.Text <> " " Then
            If nextItem.Text = My.Resources.Branching.Branch_PercResp Or nextItem.Text = My.Resources.Branching.Branch_NumResp Then
                If nextItem.SubItems(7).Text = "" Or CDbl(nextItem.SubItems(7).Text) = 0 Then
                    m_sInvalid = m_sInvalid + nextItem.Text + ": " + My.Resources.Branching.Branch_CompOpSel + " " & ChrW(13) & ChrW(10)
                End If
                If CDbl(nextItem.SubItems(6).Text) = -1 Then
                    m_sInvalid = m_sInvalid + nextItem.Text + ": " + My.Resources.Branching.Branch_ValSel + " " & ChrW(13) & ChrW(10)
                End If
            End If

            If nextItem.SubItems(5).Text = "" Or nextItem.SubItems(5).Text = "-1" Then
                m_sInvalid = m_sInvalid + nextItem.Text + ": " + My.Resources.Branching.Branch_SelAnsSel + " " & ChrW(13) & ChrW(10)
            End If

        End If

        If m_sInvalid = "" Then
            Return True
        End If
        ControlModule.TPMessageBox(m_sInvalid, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, Nothing)

        Return False
    End Function

    ''' <summary>
    ''' Checks every rule before saving: each condition needs a type, each rule's row must pass
    ''' ValidateLastRule, and the first destination must lie between 1 and the slide count. A
    ''' missing type or a failed row stops the check at once with False. A missing destination warns
    ''' and stops it only while a real row is selected. With no open presentation or no rules, the
    ''' result is True.
    ''' </summary>
    Public Function ValidateRules() As Boolean
        Dim rValid As Boolean = False
        If Common.PPApp.Presentations.Count = 0 Then
            Return True
        End If
        If Not m_acrtCurrent Is Nothing Then
            'for each rule
            Dim iIndex As Integer
            Dim iCIndex As Integer
            For iCIndex = 0 To m_acrtCurrent.Length - 1
                'For each condition
                For iIndex = 0 To m_acrtCurrent(iCIndex).iCount - 1
                    ' The row check runs once for each condition that has a type, each time
                    ' against the whole rule's row.
                    If m_acrtCurrent(iCIndex).oRule(iIndex).iTemplateID <> -1 Then
                        If Not ValidateLastRule(iCIndex) Then
                            Return False
                        End If
                    Else
                        ControlModule.TPMessageBox(My.Resources.Branching.Branch_CompAll, My.Application.Info.ProductName, MessageBoxButtons.OK,
                                                         MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, Nothing)
                        Return False
                    End If
                Next
                'check if valid destination slides
                If (m_acrtCurrent(iCIndex).iDestSlideID1 <> 0 And m_acrtCurrent(iCIndex).iDestSlideID1 <= Common.PPApp.ActivePresentation.Slides.Count) Then
                    rValid = True
                Else
                    If lvCBRules.SelectedIndices.Count > 0 Then
                        If lvCBRules.Items.Item(lvCBRules.SelectedIndices(0)).Selected = True And lvCBRules.Items.Item(lvCBRules.SelectedIndices(0)).Text <> " " Then
                            ControlModule.TPMessageBox(My.Resources.Branching.Branch_DestSlideSel, My.Application.Info.ProductName, MessageBoxButtons.OK,
                                                            MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, Nothing)
                            rValid = False
                            Exit For
                        Else
                            rValid = True
                        End If
                    Else
                        rValid = True
                    End If
                End If

            Next
            ' The result reflects the last rule checked, unless the check stopped at a row or
            ' destination warning.
            Return rValid
        End If
        Return True
    End Function

    Private Sub bRenameRule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bRenameRule.Click
        If Not isEmptyRule() Then
            showRename()
        Else
            ControlModule.TPMessageBox(My.Resources.Branching.Branch_EmptyRule, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, Nothing)

        End If
    End Sub

    ''' <summary>
    ''' Adds an AND condition to the rule at m_iLastRule, at most 29 times per rule. A real click
    ''' appends a placeholder condition and raises iCount; a call with a Nothing sender only changes
    ''' the sentence. The connector and a new placeholder go right after the last condition
    ''' placeholder, so &lt;If&gt; "^C" &lt;GoTo&gt; "^S" becomes &lt;If&gt; "^C" and "^C"
    ''' &lt;GoTo&gt; "^S". The row is reselected after the redraw.
    ''' </summary>
    Private Sub bAndRule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bAndRule.Click
        If m_acrtCurrent(m_iLastRule).iAndOrCount < 29 Then
            If Not sender Is Nothing Then
                ReDim Preserve m_acrtCurrent(m_iLastRule).oRule(m_acrtCurrent(m_iLastRule).iCount)
                m_acrtCurrent(m_iLastRule).oRule(m_acrtCurrent(m_iLastRule).iCount) = New CompoundRule(-1)
                m_acrtCurrent(m_iLastRule).iCount += 1
            End If
            m_acrtCurrent(m_iLastRule).sTemplate = m_acrtCurrent(m_iLastRule).sTemplate.Insert(m_acrtCurrent(m_iLastRule).sTemplate.LastIndexOf("""" & "^" & My.Resources.Branching.Branch_lblCond.ToString) + My.Resources.Branching.Branch_lblCond.ToString.Length + 4, "and " & """" & "^" & My.Resources.Branching.Branch_lblCond & """" & " ")
            createLabel()
            lvCBRules.Items(m_iLastRule).Selected = True
            m_acrtCurrent(m_iLastRule).iAndOrCount += 1
        Else
            ControlModule.TPMessageBox(My.Resources.Branching.Branch_ConditionCount, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Works like bAndRule_Click but with the word "or". Both buttons share the 29-addition limit
    ''' through iAndOrCount, and saveData later reads the connector back from this word.
    ''' </summary>
    Private Sub bOrRule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bOrRule.Click
        If m_acrtCurrent(m_iLastRule).iAndOrCount < 29 Then
            If Not sender Is Nothing Then
                ReDim Preserve m_acrtCurrent(m_iLastRule).oRule(m_acrtCurrent(m_iLastRule).iCount)
                m_acrtCurrent(m_iLastRule).oRule(m_acrtCurrent(m_iLastRule).iCount) = New CompoundRule(-1)
                m_acrtCurrent(m_iLastRule).iCount += 1
            End If
            m_acrtCurrent(m_iLastRule).sTemplate = m_acrtCurrent(m_iLastRule).sTemplate.Insert(m_acrtCurrent(m_iLastRule).sTemplate.LastIndexOf("""" & "^" & My.Resources.Branching.Branch_lblCond.ToString) + My.Resources.Branching.Branch_lblCond.ToString.Length + 4, "or " & """" & "^" & My.Resources.Branching.Branch_lblCond & """" & " ")
            createLabel()
            lvCBRules.Items(m_iLastRule).Selected = True
            m_acrtCurrent(m_iLastRule).iAndOrCount += 1
        Else
            ControlModule.TPMessageBox(My.Resources.Branching.Branch_ConditionCount, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Resets every rule in memory to an empty structure; the slide's tag is left as it is, so only
    ''' edits already saved remain.
    ''' </summary>
    Private Sub bCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bCancel.Click
        If Not m_acrtCurrent Is Nothing Then
            Dim iIndex As Integer
            For iIndex = 0 To m_acrtCurrent.Length - 1
                m_acrtCurrent(iIndex) = Nothing
            Next
        End If
    End Sub

    ''' <summary>
    ''' Brings this form to the front on every timer tick.
    ''' </summary>
    Private Sub tmrKeepOnTop_Tick(sender As Object, e As EventArgs) Handles tmrKeepOnTop.Tick
        Me.BringToFront()
    End Sub
End Class
