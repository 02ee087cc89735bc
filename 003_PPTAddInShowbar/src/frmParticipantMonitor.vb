' Shows three linked grids: questions with percent correct and maximum points, participants with
' their totals, and the selected participant's response to each question. Load restores the window
' position and fills the question grid, then the participant grid, which ends by filling the
' details grid. A flag stops participant selection changes from rebuilding the details during the
' participant refill, so the details are built once afterwards. While devices are polling, the
' current question is left out of the question and details grids. UpdateGrids repeats the refill,
' and closing the form saves its position.
Imports Lorvonia.TTSessionLibrary

Public Class frmParticipantMonitor

    ''' <summary>
    ''' While True, participant selection changes do not rebuild the details grid.
    ''' InitParticipantGrid sets it only for the length of its refill.
    ''' </summary>
    Private suppressInitQuestionDetailsGrid As Boolean = False

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Centering.CenterToPowerPoint(Me)

    End Sub

    Private Sub frmParticipantMonitor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        SaveWindowInformation()
    End Sub

    Private Sub frmParticipantMonitor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadWindowInformation()
        InitQuestionGrid()
        InitParticipantGrid()
        dgvQuestions.Select()
    End Sub

    Public Sub UpdateGrids()
        ' The details grid is cleared first because InitQuestionDetailsGrid clears it only when a
        ' participant row is selected. Without this, it could keep rows from before the update.
        dgvQuestionDetails.Rows.Clear()
        InitQuestionGrid()
        InitParticipantGrid()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub InitQuestionGrid()

        With dgvQuestions

            .Rows.Clear()

            For Each oQuestion As TTQuestion In DisplayableQuestions()
                ' Each row's Tag keeps the question's Index. The "P" format shows a stored
                ' fraction such as 0.75 as a percentage, 75.
                .Rows.Add(oQuestion.Text, oQuestion.PercentCorrect, oQuestion.MaxPoints)
                .Columns(1).DefaultCellStyle.Format = "P"
                .Rows(.RowCount - 1).Tag = oQuestion.Index
            Next

        End With

    End Sub

    Private Sub InitParticipantGrid()

        Dim i As Integer
        ' Clearing and adding rows can raise SelectionChanged repeatedly, and the flag keeps each
        ' of those from rebuilding the details.
        suppressInitQuestionDetailsGrid = True

        With dgvParticipants

            .Rows.Clear()

            For Each oParticipant As TTParticipant In ControlModule.m_oSession.Participants

                ' The counter runs 1, 2, 3. In anonymous sessions it gives the numbered label and
                ' stands in the device column in place of names and device IDs.
                i += 1
                Dim Row(5) As Object
                If ControlModule.m_oSession.IsAnonymous Then
                    Row(0) = Common.DisplayString(My.Resources.Localization.ParticipantX, i)
                    Row(1) = ""
                    Row(2) = i
                    Row(3) = ""
                Else
                    Row(0) = oParticipant.FirstName
                    Row(1) = oParticipant.LastName
                    Row(2) = oParticipant.FormatedDeviceID
                    Row(3) = oParticipant.Userinfo
                End If

                Row(4) = oParticipant.TotalPoints
                Row(5) = oParticipant.PercentCorrect
                .Rows.Add(Row)
                .Columns(5).DefaultCellStyle.Format = "P"

                ' The Tag keeps the real formatted device ID even in anonymous mode.
                ' InitQuestionDetailsGrid uses it as the key into Participants.
                .Rows(.RowCount - 1).Tag = oParticipant.FormatedDeviceID

            Next

        End With

        suppressInitQuestionDetailsGrid = False

        ' The details are rebuilt once here, for whichever row is selected after the refill.
        InitQuestionDetailsGrid()

    End Sub


    Private Function DisplayableQuestions() As List(Of TTQuestion)

        Dim questionsToDisplay As New List(Of TTQuestion)
        For Each question As TTQuestion In ControlModule.m_oSession.Questions
            ' The current question is kept out only while devices are polling. Otherwise every
            ' question is listed.
            If question IsNot ControlModule.m_oSession.CurrentQuestion OrElse Not ResponseDevices.IsPolling Then
                questionsToDisplay.Add(question)
            End If
        Next
        Return questionsToDisplay

    End Function

    Private Sub InitQuestionDetailsGrid()

        With dgvQuestionDetails

            Dim oQuestion As TTQuestion = Nothing
            Dim oSelectedParticipant As TTParticipant = Nothing

            ' With no selected participant nothing changes, and the grid keeps whatever rows it
            ' had.
            If dgvParticipants.SelectedRows.Count > 0 Then
                oSelectedParticipant = ControlModule.m_oSession.Participants(CStr(dgvParticipants.SelectedRows(0).Tag))

                .Rows.Clear()

                For Each oQuestion In DisplayableQuestions()

                    Dim oResponse As TTResponse = Nothing

                    Dim Row(2) As Object
                    Row(0) = oQuestion.Text
                    Row(1) = ""
                    ' These defaults stay for anonymous questions and for questions the
                    ' participant has no response to. They show an empty response and 0 points.
                    Row(2) = 0.0

                    If oQuestion.Anonymous Then
                        Row(1) = String.Empty
                    ElseIf oQuestion.TPQuestionType = TTQuestionType.Unknown OrElse oQuestion.TPQuestionType = TTQuestionType.Unknown Then
                        Row(1) = ""
                    ElseIf oSelectedParticipant IsNot Nothing AndAlso oSelectedParticipant.Responses IsNot Nothing Then

                        ' Responses are looked up by the question's Key converted to an integer.
                        oResponse = oSelectedParticipant.Responses(CInt(oQuestion.Key))

                        If oResponse IsNot Nothing Then
                            Row(1) = oResponse.Response
                            Row(2) = oResponse.Points
                        End If
                    End If

                    .Rows.Add(Row)

                    ' The response cell is white for no response or NoValue, light green for
                    ' Correct and salmon for Incorrect. Any other state keeps the default style.
                    If oResponse Is Nothing Then
                        .Rows(.RowCount - 1).Cells(1).Style.BackColor = System.Drawing.Color.White
                    Else
                        Select Case oResponse.State
                            Case TTValueType.Correct
                                .Rows(.RowCount - 1).Cells(1).Style.BackColor = System.Drawing.Color.LightGreen
                            Case TTValueType.Incorrect
                                .Rows(.RowCount - 1).Cells(1).Style.BackColor = System.Drawing.Color.Salmon
                            Case TTValueType.NoValue
                                .Rows(.RowCount - 1).Cells(1).Style.BackColor = System.Drawing.Color.White
                        End Select
                    End If

                Next
            End If

        End With

    End Sub

    Private Sub dgvParticipants_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dgvParticipants.SelectionChanged
        ' Skipped during InitParticipantGrid's refill, which rebuilds the details itself at its
        ' end.
        If Not suppressInitQuestionDetailsGrid Then
            InitQuestionDetailsGrid()
        End If
    End Sub

    Private Sub frmParticipantMonitor_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged

    End Sub

    Private Sub LoadWindowInformation()
        ' Runs on Load before the grids are filled. SaveWindowInformation runs on FormClosing, so
        ' the position carries over between openings.
        g_oSettings.LoadFormLocation(Me)
    End Sub

    Private Sub SaveWindowInformation()
        g_oSettings.SaveFormLocation(Me)
    End Sub
End Class
