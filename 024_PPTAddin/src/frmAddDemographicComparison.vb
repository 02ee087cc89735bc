' A Windows Forms dialog that lets the user pair a demographic grouping with a polling question
' from the active presentation. On construction it fills the question list from multiple choice
' and true/false slides. It then builds demographic entries from two sources: groups returned over
' the named pipe client, and multiple choice slides marked for group assignment. Changing either
' combo box rebuilds the other, hiding any entry that shares the selected item's slide GUID, so a
' slide cannot be compared with itself. OK copies both selections into the public properties and
' closes with DialogResult.OK.
Imports System.Windows.Forms
Imports Microsoft.Office.Interop

Imports Lorvonia.TTSessionLibrary
Imports Turning.TTNamedPipe
Imports TTMessage = Turning.TTNamedPipe.TTMessage

Friend Class frmAddDemographicComparison
    Public Property Demographic As TPDemographicSlide.DemoData
    Public Property Question As TPPollingSlide

    ''' <summary>
    ''' Questions and Demos hold the full unfiltered lists; the rebuild methods refill the combo
    ''' boxes from them, so a combo box may show only a subset.
    ''' </summary>
    Private Property Questions As List(Of TPPollingSlide) = New List(Of TPPollingSlide)

    Private Property Demos As List(Of TPDemographicSlide.DemoData) = New List(Of TPDemographicSlide.DemoData)

    Public Sub New()


        ' This call is required by the designer.
        InitializeComponent()

        ' Questions are loaded first; PopulateDemographicList ends with
        ' RebuildDemographics(Nothing), which shows every demographic with no exclusion.
        PopulateQuestionList()
        PopulateDemographicList()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        ' The selected items are read again here rather than relying on the values the
        ' SelectedIndexChanged handlers stored.
        Demographic = DirectCast(cboDemographic.SelectedItem, TPDemographicSlide.DemoData)
        Question = DirectCast(cboQuestion.SelectedItem, TPPollingSlide)

        DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    Private Sub PopulateDemographicList()
        cboDemographic.Items.Clear()
        cboDemographic.DisplayMember = "ComboDisplay"

        Demos.Clear()

        ' If no reply arrives within the 2000 timeout, msg is Nothing and only slide-based
        ' demographics are added.
        Dim msg As TTMessage = g_oPipeClient.GetData(g_oPipeClient.CreateMessage(Messages.ClientMessages.GetDemographicQuestions), 2000)
        If msg IsNot Nothing Then
            ' The value is split into lines, and each line into tab-separated fields.
            Dim Groups() As String = Split(msg.Value("DemographicGroups"), vbNewLine)
            For Each Group As String In Groups
                Dim GroupItems() As String = Split(Group, vbTab)

                'there needs to be a name, enabled and plural of at least 1
                If GroupItems.Length > 2 Then
                    ' Only rows with at least three fields are kept. The first field is the name,
                    ' and every later field becomes a group. For example, the row "Age", "A", "B"
                    ' gives the name Age with groups A and B.
                    Dim nDemo As TPDemographicSlide.DemoData = New TPDemographicSlide.DemoData(GroupItems(0))
                    For i As Integer = 1 To GroupItems.Length - 1
                        nDemo.AddGroup(GroupItems(i))
                    Next
                    Demos.Add(nDemo)
                End If
            Next
        End If

        ' The keys detect duplicate slide GUIDs among polling slides in this pass; the string
        ' values are never read.
        Dim SlideGuids As SortedList(Of Guid, String) = New SortedList(Of Guid, String)

        For Each oPPtSlide As PowerPoint.Slide In PPApp.ActivePresentation.Slides
            Dim oSlide As ITPSlide = TPSlides.LoadSlide(oPPtSlide, False)
            If oSlide IsNot Nothing AndAlso oSlide.IsPollingSlide = True Then
                'if slide exists, then we need to create a new GUID and resave the slide
                If SlideGuids.ContainsKey(oSlide.SlideGUID) = True Then
                    ' A second slide carrying an already-seen GUID gets a new GUID saved back to
                    ' it. This keeps GUID-based exclusion from hiding or matching the wrong slide.
                    oSlide.SlideGUID = System.Guid.NewGuid
                    oSlide.SaveSlide()
                    SlideGuids.Add(oSlide.SlideGUID, "")
                Else
                    SlideGuids.Add(oSlide.SlideGUID, "")
                End If

                Select Case oSlide.SlideType
                    Case ITPSlide.TPSlideType.MultiChoiceSlide
                        Dim Question As MultiChoiceQuestion = CType(CType(oSlide, TPPollingSlide).Question, MultiChoiceQuestion)
                        If Question.GroupAssignment = True Then
                            Dim GroupName As String = Question.GroupName
                            If GroupName = "" Then
                                GroupName = Question.Text
                            End If
                            ' Long names are cut for display. A 45-character question text becomes
                            ' its first 30 characters plus "...", 33 characters in all.
                            If GroupName.Length > 30 Then
                                GroupName = GroupName.Substring(0, 30) & "..."
                            End If
                            Dim nDemo As TPDemographicSlide.DemoData = New TPDemographicSlide.DemoData(GroupName)
                            For Each oAns As TTAnswer In Question.Answers
                                nDemo.AddGroup(oAns.Text)
                            Next
                            ' Linking the demographic to its source slide lets RebuildQuestions
                            ' exclude that slide once this demographic is selected.
                            nDemo.SlideGUID = oSlide.SlideGUID
                            Demos.Add(nDemo)
                        End If
                End Select
            End If
        Next

        RebuildDemographics(Nothing)
    End Sub
    Private Sub PopulateQuestionList()
        cboQuestion.Items.Clear()
        Questions.Clear()
        cboQuestion.DisplayMember = "DisplayTitle"

        ' PowerPoint's Slides collection is 1-based, so indexing runs from 1 to Count.
        For i = 1 To PPApp.ActivePresentation.Slides.Count
            Dim oSlide As ITPSlide = TPSlides.LoadSlide(PPApp.ActivePresentation.Slides(i), False)

            If oSlide IsNot Nothing Then
                Select Case oSlide.SlideType
                    'only add polling slides
                    Case ITPSlide.TPSlideType.MultiChoiceSlide, ITPSlide.TPSlideType.TrueFalse
                        Questions.Add(DirectCast(oSlide, TPPollingSlide))
                        cboQuestion.Items.Add(oSlide)
                End Select
            End If
        Next
    End Sub

    Private Sub RebuildQuestions(excludedItem As TPDemographicSlide.DemoData)
        ' The current selection is captured before clearing and reassigned afterward, so the
        ' user's choice survives the rebuild.
        Dim [default] = DirectCast(cboQuestion.SelectedItem, TPPollingSlide)
        cboQuestion.Items.Clear()
        For i = 0 To Questions.Count - 1
            ' Passing Nothing keeps every question; otherwise only the slide whose GUID matches
            ' the chosen demographic is dropped.
            If excludedItem Is Nothing OrElse Questions(i).SlideGUID <> excludedItem.SlideGUID Then
                cboQuestion.Items.Add(Questions(i))
            End If
        Next
        cboQuestion.SelectedItem = [default]
    End Sub
    Private Sub RebuildDemographics(excludedItem As TPPollingSlide)
        Dim [default] = DirectCast(cboDemographic.SelectedItem, TPDemographicSlide.DemoData)
        cboDemographic.Items.Clear()
        For i = 0 To Demos.Count - 1
            If excludedItem Is Nothing OrElse Demos(i).SlideGUID <> excludedItem.SlideGUID Then
                cboDemographic.Items.Add(Demos(i))
            End If
        Next
        cboDemographic.SelectedItem = [default]
    End Sub

    Private Sub cboDemographic_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboDemographic.SelectedIndexChanged
        'if the item has change, then we need to rebuild the questions
        If Demographic IsNot cboDemographic.SelectedItem Then
            ' The rebuild runs only when the selection differs from the stored Demographic, which
            ' is updated just below after the rebuild.
            RebuildQuestions(DirectCast(cboDemographic.SelectedItem, TPDemographicSlide.DemoData))
        End If

        Demographic = DirectCast(cboDemographic.SelectedItem, TPDemographicSlide.DemoData)

        ' OK is enabled only when both a demographic and a question are set.
        If Demographic IsNot Nothing AndAlso Question IsNot Nothing Then
            OK_Button.Enabled = True
        Else
            OK_Button.Enabled = False
        End If
    End Sub

    Private Sub cboQuestion_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboQuestion.SelectedIndexChanged
        'if the item has change, then we need to rebuild the demograpahic
        If Question IsNot cboQuestion.SelectedItem Then
            ' The selected question's slide GUID hides the demographic built from that same slide.
            RebuildDemographics(DirectCast(cboQuestion.SelectedItem, TPPollingSlide))
        End If

        Question = DirectCast(cboQuestion.SelectedItem, TPPollingSlide)

        If Demographic IsNot Nothing AndAlso Question IsNot Nothing Then
            OK_Button.Enabled = True
        Else
            OK_Button.Enabled = False
        End If
    End Sub

    Private Sub tmrKeepOnTop_Tick(sender As Object, e As EventArgs) Handles tmrKeepOnTop.Tick
        ' Every timer tick brings the dialog back to the front of the z-order.
        Me.BringToFront()
    End Sub
End Class
