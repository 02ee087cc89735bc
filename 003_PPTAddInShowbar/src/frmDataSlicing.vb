' Lets the user pick a question, or one of its answers or its correct/incorrect outcome, or a
' grouping participant header or one of its choices, and turns that pick into a TTDemographic
' shown by frmDataSlicingBar. The constructor calls SetSession, which fills both trees from the
' session. Only top-level nodes carry a Tag. Child nodes are resolved through their parent's Tag,
' and their position becomes the group index. Showing this form hides the bar, and a successful
' selection shows the bar again and closes this form.
Imports Lorvonia.TTSessionLibrary

Public Class frmDataSlicing

    ''' <summary>
    ''' Source of both trees' contents; assigned only through SetSession.
    ''' </summary>
    Private _Session As TTSession = Nothing

    ''' <summary>
    ''' Single-response questions get one child per answer, plus Correct and Incorrect when graded;
    ''' other question types appear only when graded, with just those two children. Labels number
    ''' from one, so Index 0 shows as "1. text".
    ''' </summary>
    Private Sub PopulateQuestions()
        trvQuestions.Nodes.Clear()
        For Each oQuestion As TTQuestion In _Session.Questions
            If oQuestion.BaseQuestionType = TTQuestionType.SingleResponse Then
                Dim oMCQ As MultiChoiceQuestion = CType(oQuestion, MultiChoiceQuestion)
                Dim oQuestionNode As TreeNode = trvQuestions.Nodes.Add(CStr(oMCQ.Index + 1) & ". " & oMCQ.Text)
                oQuestionNode.Tag = oMCQ
                For Each oAnswer As TTAnswer In oMCQ.Answers
                    oQuestionNode.Nodes.Add(oAnswer.Text)
                Next
                If oMCQ.IsGraded Then
                    oQuestionNode.Nodes.Add(My.Resources.Localization.Correct)
                    oQuestionNode.Nodes.Add(My.Resources.Localization.Incorrect)
                End If
            Else
                If oQuestion.IsGraded Then
                    Dim oQuestionNode As TreeNode = trvQuestions.Nodes.Add(CStr(oQuestion.Index + 1) & ". " & oQuestion.Text)
                    oQuestionNode.Tag = oQuestion
                    oQuestionNode.Nodes.Add(My.Resources.Localization.Correct)
                    oQuestionNode.Nodes.Add(My.Resources.Localization.Incorrect)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Only headers flagged as Group are listed, with choices added in order 0 to ChoiceCount-1, so
    ''' a child's index equals its choice index.
    ''' </summary>
    Private Sub PopulateHeaders()
        trvHeaders.Nodes.Clear()
        For Each oHeader As TTParticipantHeader In _Session.ParticipantList.Headers
            If oHeader.Group Then
                Dim oHeaderNode As TreeNode = trvHeaders.Nodes.Add(oHeader.Name)
                oHeaderNode.Tag = oHeader
                For n As Integer = 0 To oHeader.ChoiceCount - 1
                    oHeaderNode.Nodes.Add(oHeader.Choice(n))
                Next
            End If
        Next

    End Sub

    ''' <summary>
    ''' A child node yields its parent's tagged object and its own position as the group index (the
    ''' third answer gives 2); a top-level node starts at group 0; deeper levels do nothing.
    ''' </summary>
    Private Sub btnSelect_Click(sender As Object, e As System.EventArgs) Handles btnSelect.Click
        Dim oQuestion As TTQuestion = Nothing
        Dim oHeader As TTParticipantHeader = Nothing
        Dim oDemographic As TTDemographic = Nothing
        Dim nHeaderGroup As Integer

        If TabControl1.SelectedIndex = 0 Then
            If trvQuestions.SelectedNode Is Nothing Then Exit Sub
            If trvQuestions.SelectedNode.Level = 1 Then
                oQuestion = CType(trvQuestions.SelectedNode.Parent.Tag, TTQuestion)
                nHeaderGroup = trvQuestions.SelectedNode.Index
            ElseIf trvQuestions.SelectedNode.Level = 0 Then
                oQuestion = CType(trvQuestions.SelectedNode.Tag, TTQuestion)
                nHeaderGroup = 0
            Else
                Exit Sub
            End If
            oDemographic = TTDemographic.MakeDemographic(_Session.ParticipantList.Participants, oQuestion, False)
            ' Add number identifiers to distinguish answers with identical text
            For n = 0 To CType(oQuestion, MultiChoiceQuestion).AnswerCount - 1
                ' Prefixes each of the first AnswerCount group names with its one-based number
                ' through the GroupNameWithBullet resource, so the first group is numbered 1.
                oDemographic.GroupName(n) = Common.DisplayString(My.Resources.Localization.GroupNameWithBullet, CStr(n + 1), oDemographic.GroupName(n))
            Next
        Else
            If trvHeaders.SelectedNode Is Nothing Then Exit Sub
            If trvHeaders.SelectedNode.Level = 1 Then
                oHeader = CType(trvHeaders.SelectedNode.Parent.Tag, TTParticipantHeader)
                nHeaderGroup = trvHeaders.SelectedNode.Index
            ElseIf trvHeaders.SelectedNode.Level = 0 Then
                oHeader = CType(trvHeaders.SelectedNode.Tag, TTParticipantHeader)
                nHeaderGroup = 0
            Else
                Exit Sub
            End If
            oDemographic = TTDemographic.MakeDemographic(_Session.ParticipantList.Participants, oHeader)
        End If
        ' The form closes only when a demographic was produced; otherwise it stays open for
        ' another pick.
        If oDemographic IsNot Nothing Then
            frmDataSlicingBar.ShowDemographic(oDemographic, nHeaderGroup)
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Clears and rebuilds both trees, so calling this again replaces every earlier node.
    ''' </summary>
    Public Sub SetSession(ByVal oSession As TTSession)
        _Session = oSession
        PopulateQuestions()
        PopulateHeaders()
    End Sub

    Public Sub New(ByVal oSession As TTSession)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        SetSession(oSession)
        ' Keeps the picker above other windows.
        TopMost = True
    End Sub


    ''' <summary>
    ''' Any selection in the header tree enables the Select button.
    ''' </summary>
    Private Sub trvHeaders_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trvHeaders.AfterSelect
        If e.Node.Level >= 0 Then
            btnSelect.Enabled = True
        Else
            btnSelect.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Any selection in the question tree enables the Select button.
    ''' </summary>
    Private Sub trvQuestions_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trvQuestions.AfterSelect
        If e.Node.Level >= 0 Then
            btnSelect.Enabled = True
        Else
            btnSelect.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Recomputes the Select button from the chosen tree: disabled with no selection, enabled only
    ''' for a child node.
    ''' </summary>
    Private Sub TabControl1_TabIndexChanged(sender As Object, e As System.EventArgs) Handles TabControl1.TabIndexChanged
        If TabControl1.TabIndex = 0 Then
            If trvQuestions.SelectedNode Is Nothing Then
                btnSelect.Enabled = False
            Else
                btnSelect.Enabled = (trvQuestions.SelectedNode.Level > 0)
            End If
        Else
            If trvHeaders.SelectedNode Is Nothing Then
                btnSelect.Enabled = False
            Else
                btnSelect.Enabled = (trvHeaders.SelectedNode.Level > 0)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Hiding the bar while this form is visible; btnSelect brings it back through ShowDemographic.
    ''' </summary>
    Private Sub frmDataSlicing_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then
            frmDataSlicingBar.HideForm()
        End If
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Hiding keeps the instance and its trees alive, and because Closing is not raised, the
        ' window location is not saved on cancel.
        Me.Hide()
    End Sub

    Private Sub frmDataSlicing_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Stores the position restored by the Load handler below.
        g_oSettings.SaveFormLocation(Me)
    End Sub

    Private Sub frmDataSlicing_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Restores the position saved when the form last closed.
        g_oSettings.LoadFormLocation(Me)
    End Sub
End Class
