Imports Lorvonia.TTSessionLibrary
Imports System.ComponentModel
Imports System.Resources
Imports Turning

''' <summary>
''' GUI
''' </summary>
''' <remarks>
''' Creation and population of controls for the student progress and in process screen.
''' </remarks>
''' <history>
''' <revision date="02/07/2011">New page</revision>
''' </history>
Public Class frmProgressMonitor

#Region "Declarations"

    ''' <summary>
    ''' Maps a device ID to a row position in IndividualData. It is Nothing until InitIndividualGrid
    ''' runs.
    ''' </summary>
    Private _tableDeviceLookup As SortedList(Of String, Integer)
    ''' <summary>
    ''' Maps a participant key to a row position in IndividualData, and is kept in step with
    ''' _tableDeviceLookup.
    ''' </summary>
    Private oTableLookup As SortedList(Of Integer, Integer)

    Private WithEvents oInitTimer As System.Windows.Forms.Timer
    Private WithEvents oUpdateTimer As System.Windows.Forms.Timer
    Private oEventQueue As Queue(Of AKProgress)
    Private bInitializing As Boolean

    Private oAnimate As Animation.Property.IntegerProperty

    Private iNormalWidth As Integer
    Private iShrunkWidth As Integer

    Private eCurrentPanel As ActivePanel

    Private eSortOrder As SortOrder = SortOrder.None
    Private ilComplete As ImageList = Nothing
    Private Delegate Sub UpdateResponseDelegate(ByVal oParticipant As TTParticipant, ByVal oResponse As TTResponse, ByVal iQuestionIndex As Integer)
    Private Delegate Sub UpdateParticipantInfoDelegate(ByVal oParticipant As TTParticipant)
    Private Delegate Sub UpdateAverageScoreDelegate(ByVal sScore As String)
    Private Delegate Sub UpdateAverageAnsweredDelegate(ByVal sAnswered As String)
    Public Event UpdateFeedbackStatus(ByVal NewMessages As Boolean)
    Private IndividualData As New DataTable
    ''' <summary>
    ''' Holds one cached status code per data table row, at the same position.
    ''' </summary>
    Private ParticipantStatus As New List(Of Integer)
    Private _scaleFactor As New SizeF(1.0F, 1.0F)
    ''' <summary>
    ''' Font with wide Unicode coverage for the question cells, created once and released when
    ''' the form is disposed.
    ''' </summary>
    Private ReadOnly _questionCellFont As New Font("Arial Unicode MS", 8.25F)

    'These fallow along below. One set sets the flag, the other is referenced by the flag.
    Private bInitializingIndividualGrid As Boolean

    ''' <summary>
    ''' Devices that have responded at least once, keyed and valued by device ID.
    ''' </summary>
    Private oPreviousResponders As New SortedList(Of String, String)

    Private oUpdateResponse As New UpdateResponseDelegate(AddressOf UpdateResponse)
    Private oUpdateParticipantInfo As New UpdateParticipantInfoDelegate(AddressOf UpdateParticipantInfo)
    Private oUpdateAverageScore As New UpdateAverageScoreDelegate(AddressOf UpdateAverageScore)
    Private oUpdateAverageAnswered As New UpdateAverageAnsweredDelegate(AddressOf UpdateAverageAnswered)

    Public Enum ActivePanel
        IndividualProgress = 0
        OverallProgress = 1
        Feedback = 2
    End Enum

    Private Const LIVE_RESULTS_HELP_LINK = "http://help.example/Help8/PC/#Polling/SPP/ViewingtheLiveResultsMonitor.htm"

    Private Shared clearMessageTime As Date = Date.MinValue

#End Region

#Region "Form Display and Updating Events and Handlers"

    ''' <summary>
    ''' On form creation, setup the flag values for the GUI control,
    ''' setup the grid displays and start the timers that fill them.
    ''' </summary>
    Public Sub New(ByVal eActivePanel As frmProgressMonitor.ActivePanel)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' The flag makes DisplayPanel run even though eCurrentPanel already equals the requested
        ' panel by default. It also makes UpdateOverallGrid write its labels directly rather than
        ' through Invoke.
        bInitializing = True

        'This form CANNOT be set up if it is disposed.
        If Not Me.IsDisposed Then

            Me.DoubleBuffered = True

            Me.dgvIndividual.AlternatingRowsDefaultCellStyle.BackColor = Color.FromArgb(255, 237, 243, 254)
            Me.dgvIndividual.AlternatingRowsDefaultCellStyle.SelectionBackColor = Color.FromArgb(255, 51, 153, 255)
            Me.dgvOverall.AlternatingRowsDefaultCellStyle.BackColor = Color.FromArgb(255, 237, 243, 254)
            Me.dgvOverall.AlternatingRowsDefaultCellStyle.SelectionBackColor = Color.FromArgb(255, 237, 243, 254)

            ' DoubleBuffered is protected on DataGridView, so it is set through reflection to
            ' reduce flicker from the frequent updates.
            Me.dgvIndividual.GetType.GetProperty("DoubleBuffered", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(Me.dgvIndividual, True, Nothing)

            Me.DisplayPanel(eActivePanel)
            SetFormText()
            oEventQueue = New Queue(Of AKProgress)

            ' The init timer fills the individual grid once, shortly after the form is shown. The
            ' update timer then keeps draining queued events every 500 ms.
            oInitTimer = New Timer
            oInitTimer.Interval = 500

            oUpdateTimer = New Timer
            oUpdateTimer.Interval = 500

            Me.CreateParticipantColumns()

            Me.CreateQuestionColumns()

            oInitTimer.Start()
            oUpdateTimer.Start()

            ' The image order is fixed: 0 blank, 1 completed, 2 invalid, 3 ellipsis, 4 in testing.
            ' GetReceivedStatusImage reads the images by these indexes.
            If ilComplete Is Nothing Then
                ilComplete = New ImageList
                Dim img As Image
                img = My.Resources.Resources.BlankTest
                ilComplete.Images.Add(img)
                img = My.Resources.Resources._1_submittedCompleted
                ilComplete.Images.Add(img)
                img = My.Resources.Resources.InvalidTest
                ilComplete.Images.Add(img)
                img = My.Resources.Resources._1_elipsis
                ilComplete.Images.Add(img)
                img = My.Resources.Resources._1_inTesting
                ilComplete.Images.Add(img)
                ilComplete.TransparentColor = Color.White

            End If
        End If
        bInitializing = False
    End Sub

    ''' <summary>
    ''' The factor is 1,1 until the form is scaled. It is kept so that column and form sizes set in
    ''' code scale the same way as the designer layout.
    ''' </summary>
    Protected Overrides Sub ScaleControl(ByVal factor As System.Drawing.SizeF, ByVal specified As System.Windows.Forms.BoundsSpecified)
        _scaleFactor = factor
        MyBase.ScaleControl(factor, specified)
    End Sub

    ''' <summary>
    '''   Sets the form's text
    ''' </summary>
    ''' <history>
    '''   <revision date="02/26/2013" version="8.3.0">Works as is in languages other than English.</revision>
    ''' </history>
    Public Sub SetFormText()
        Me.Text = My.Resources.Localization.LiveResultsMonitor
        ' These characters must match the ones AddResponse writes and CellFormatting compares
        ' against.
        lblCheckmark.Text = ChrW(&H2713).ToString
        lblCheckmark.ForeColor = Color.Lime

        lblX.Text = ChrW(&H2717).ToString
        lblX.ForeColor = Color.Red

        lblCircleSlash.Text = ChrW(&H2298).ToString
        lblCircleSlash.ForeColor = Color.Gray

        Me.btnIndividual.ButtonText = My.Resources.Localization.IndividualProgress
        Me.btnOverall.ButtonText = My.Resources.Localization.OverallProgress


        Me.lblCorrect.Text = (My.Resources.Localization.EqualsCorrect)
        Me.lblIncorrect.Text = (My.Resources.Localization.EqualsIncorrect)
        Me.lblNoValue.Text = (My.Resources.Localization.EqualsNoValue)
        Me.lblNoResponse.Text = (My.Resources.Localization.EqualsNoResponse)

        Me.colAvgAns.HeaderText = My.Resources.Localization.AverageAnswered
        Me.colAvgScore.HeaderText = My.Resources.Localization.AverageScore
        Me.colVersion.HeaderText = My.Resources.Localization.Version

        Me.lblEntireTest.Text = My.Resources.Localization.EntireTest

    End Sub

    ''' <summary>
    ''' This functions helps recreate the datatable.  It may seem odd, but it does fix grid issues from
    ''' a Microsoft bug.
    ''' </summary>
    ''' <remarks>Helper used to fix a display error on the individual progress grid after
    ''' a anonymous test with no participants has started</remarks>
    Public Sub RepopulateIndividualGrid()
        'get rid of the current data in there
        IndividualData.Rows.Clear()
        ' The cached statuses are cleared together with the rows to keep them parallel.
        ParticipantStatus.Clear()
        IndividualData.Columns.Clear()
        dgvIndividual.DataBindings.Clear()
        dgvIndividual.Columns.Clear()

        'ok, do this all again
        CreateParticipantColumns()
        ' Participant columns must be built before question columns, because question columns are
        ' numbered from index 10.
        CreateQuestionColumns()
        Me.InitIndividualGrid()
    End Sub

    Private Sub SetIndividualColumns()

        ' Widths are multiplied by the factor recorded in ScaleControl. At a factor of 1.5, 70
        ' becomes 105. Columns 1 to 8 are frozen so identity and score stay in view while the
        ' question columns scroll.
        Me.dgvIndividual.Columns(1).Width = CInt(70 * _scaleFactor.Width)
        Me.dgvIndividual.Columns(1).Frozen = True
        Me.dgvIndividual.Columns(1).MinimumWidth = dgvIndividual.Columns(1).Width
        Me.dgvIndividual.Columns(1).HeaderText = My.Resources.Localization.Status

        Me.dgvIndividual.Columns(2).Width = CInt(85 * _scaleFactor.Width)
        Me.dgvIndividual.Columns(2).Frozen = True
        Me.dgvIndividual.Columns(2).MinimumWidth = dgvIndividual.Columns(2).Width

        Me.dgvIndividual.Columns(3).Width = CInt(85 * _scaleFactor.Width)
        Me.dgvIndividual.Columns(3).Frozen = True
        Me.dgvIndividual.Columns(3).MinimumWidth = dgvIndividual.Columns(3).Width

        Me.dgvIndividual.Columns(4).Width = CInt(85 * _scaleFactor.Width)
        Me.dgvIndividual.Columns(4).Frozen = True
        Me.dgvIndividual.Columns(4).MinimumWidth = dgvIndividual.Columns(4).Width

        Me.dgvIndividual.Columns(5).Width = CInt(85 * _scaleFactor.Width)
        Me.dgvIndividual.Columns(5).Frozen = True
        Me.dgvIndividual.Columns(5).MinimumWidth = dgvIndividual.Columns(5).Width

        Me.dgvIndividual.Columns(6).Width = CInt(60 * _scaleFactor.Width)
        Me.dgvIndividual.Columns(6).Frozen = True
        Me.dgvIndividual.Columns(6).MinimumWidth = dgvIndividual.Columns(6).Width

        Me.dgvIndividual.Columns(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        ' The version column is sortable only when the session has versions.
        If m_oSession.HasVersions Then
            Me.dgvIndividual.Columns(6).SortMode = DataGridViewColumnSortMode.Automatic
        Else
            Me.dgvIndividual.Columns(6).SortMode = DataGridViewColumnSortMode.NotSortable
        End If

        Me.dgvIndividual.Columns(7).Width = CInt(80 * _scaleFactor.Width)
        Me.dgvIndividual.Columns(7).Frozen = True
        Me.dgvIndividual.Columns(7).MinimumWidth = dgvIndividual.Columns(7).Width
        Me.dgvIndividual.Columns(7).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        Me.dgvIndividual.Columns(7).SortMode = DataGridViewColumnSortMode.Automatic

        Me.dgvIndividual.Columns(8).Width = CInt(90 * _scaleFactor.Width)
        Me.dgvIndividual.Columns(8).Frozen = True
        Me.dgvIndividual.Columns(8).MinimumWidth = dgvIndividual.Columns(8).Width
        Me.dgvIndividual.Columns(8).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        If m_oSession.IsAnonymous Then
            Me.dgvIndividual.Columns(8).SortMode = DataGridViewColumnSortMode.NotSortable
        Else
            Me.dgvIndividual.Columns(8).SortMode = DataGridViewColumnSortMode.Automatic
        End If

        ' Column 9 holds tooltip text only and is never shown.
        Me.dgvIndividual.Columns(9).Frozen = True
        Me.dgvIndividual.Columns(9).Visible = False

        ' This requires at least HighestQuestionCount question columns, which
        ' CreateQuestionColumns provides.
        For i As Integer = 0 To m_oSession.HighestQuestionCount - 1
            Me.dgvIndividual.Columns(i + 10).Width = CInt(30 * _scaleFactor.Width)
            Me.dgvIndividual.Columns(i + 10).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            Me.dgvIndividual.Columns(i + 10).SortMode = DataGridViewColumnSortMode.NotSortable
            Me.dgvIndividual.Columns(i + 10).Resizable = DataGridViewTriState.[False]
        Next

    End Sub

    ' 7/30/13 - Created this sub to create and set up the bound data grid view for the individuals.  Created 
    ' a couple of subs to help with resizing, pull this info out of the form load.
    Private Sub CreateParticipantColumns()
        Me.dgvIndividual.Columns.Clear()

        'Unbind
        Me.dgvIndividual.DataSource = Nothing

        ' Later code addresses grid columns by index, with 0 to 9 fixed and questions from 10 up,
        ' matching the data table's order.
        Me.dgvIndividual.Columns.Add(My.Resources.Localization.ParticipantID, "")
        Me.dgvIndividual.Columns(0).Visible = False
        Me.dgvIndividual.Columns(0).DataPropertyName = My.Resources.Localization.ParticipantID

        Dim dgvicStatus As DataGridViewColumn = (New DataGridViewImageColumn)
        dgvicStatus.DataPropertyName = My.Resources.Localization.Status
        dgvicStatus.HeaderText = My.Resources.Localization.Status
        dgvicStatus.SortMode = DataGridViewColumnSortMode.Automatic
        Me.dgvIndividual.Columns.Add(dgvicStatus)
        ' The table's other columns, its ToolTip column (9) among them, are generated on binding
        ' after these two, in the table's order.

        'Set all data
        Me.IndividualData.DefaultView.Sort = ""

        Me.IndividualData.Columns.Clear()
        Me.IndividualData.Rows.Clear()
        Me.ParticipantStatus.Clear()

        Me.IndividualData.Columns.Add(My.Resources.Localization.ParticipantID, Type.GetType("System.String"))
        ' The status column is typed as a byte array, so the image column renders the PNG bytes
        ' that GetReceivedStatusImage returns.
        Me.IndividualData.Columns.Add(My.Resources.Localization.Status, Type.GetType("System.Byte[]"))
        Me.IndividualData.Columns.Add(My.Resources.Localization.FieldDevID)
        Me.IndividualData.Columns.Add(My.Resources.Localization.FieldFName)
        Me.IndividualData.Columns.Add(My.Resources.Localization.FieldLName)
        Me.IndividualData.Columns.Add(My.Resources.Localization.FieldUserData)
        Me.IndividualData.Columns.Add(My.Resources.Localization.Version)
        Me.IndividualData.Columns.Add(My.Resources.Localization.Progress, GetType(ProgressType))
        ' The score is a Double so that sorting is numeric. Anonymous sessions store an empty
        ' string instead, and their score column is not sortable.
        If m_oSession.IsAnonymous Then
            Me.IndividualData.Columns.Add(My.Resources.Localization.Score, GetType(String))
        Else
            Me.IndividualData.Columns.Add(My.Resources.Localization.Score, GetType(Double))
        End If
        Me.IndividualData.Columns.Add("ToolTip")

    End Sub

    ' 7/30/13 - Also added this event to handle dgv column resizing.
    Private Sub dgvIndividual_ColumnWidthChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles dgvIndividual.ColumnWidthChanged
        ' Widening columns 1 to 8 beyond their cap snaps them back. Setting Width raises this
        ' event again, but the width then equals the cap, so it stops. Columns 0, 9 and the
        ' question columns are not capped.
        If Not bInitializing Then

            Dim iColumnIndex As Integer = e.Column.Index
            Dim iAutoWidth As Integer = -1

            'Given the column, find out the auto width.
            'Note, only set the auto width values, not the mins or maxes.
            Select Case iColumnIndex
                Case 1
                    iAutoWidth = CInt(70 * _scaleFactor.Width)
                Case 2 To 5
                    iAutoWidth = CInt(115 * _scaleFactor.Width)
                Case 6
                    iAutoWidth = CInt(60 * _scaleFactor.Width)
                Case 7 To 8
                    iAutoWidth = CInt(90 * _scaleFactor.Width)
            End Select

            'Given the iAutoWidth, check the new width and adjust appropriately.
            If iAutoWidth >= 0 Then
                If (Me.dgvIndividual.Columns(iColumnIndex).Width > iAutoWidth) Then
                    Me.dgvIndividual.Columns(iColumnIndex).Width = iAutoWidth
                End If
            End If

        End If
    End Sub

    ' 7/30/13 - Created this sub to create and set up the questions for the bound data grid view for the individuals.
    ' Also, because of the profile versioning stuff needed a sub to handle that.
    Public Sub CreateQuestionColumns()
        If m_oSession IsNot Nothing Then

            'supress the binding before making any changes to column setup to prevent binding errors
            dgvIndividual.SuspendLayout()

            'Unbind (added for surge build 308US5974 track 128490)
            Me.dgvIndividual.DataSource = Nothing

            'add necessary columns
            If m_oSession.HighestQuestionCount >= (IndividualData.Columns.Count - 10) Then
                ' The question columns come after the ten fixed columns (0 to 9) and are named
                ' from 1 up. With ten columns, the first one added is named "1" at index 10, so
                ' question index q always lives in column q + 10. This requires
                ' CreateParticipantColumns to have built the fixed columns first.
                While ((IndividualData.Columns.Count - 10) < m_oSession.HighestQuestionCount)
                    Me.IndividualData.Columns.Add(((IndividualData.Columns.Count - 9).ToString))
                End While
            Else
                ' Surplus question columns are removed from the end until the count matches
                ' HighestQuestionCount again.
                While ((IndividualData.Columns.Count - 10) > m_oSession.HighestQuestionCount)
                    Me.IndividualData.Columns.RemoveAt(IndividualData.Columns.Count - 1)
                End While
            End If
            'alllow the datagridview to start living again
            dgvIndividual.ResumeLayout()
        End If
    End Sub

    ''' <summary>
    ''' Step through each participant registered with the Response Sources.
    ''' For each one found, add their data to the table via the delegated update function.
    ''' Then step through all questions and update all responses as indicated.
    ''' </summary>
    ''' <remarks>
    ''' Changed to call to R_S and delegate the population of the table via UpdateResponse
    ''' </remarks>
    ''' <history>
    ''' <revision date="02/19/2013" version="8.3.0">Fixed incorrect response displaying within the individual monitor.</revision>
    ''' <revision date="06/13/2014" version="8.5.0">Fixed index for questions when versions are active and you open the live monitor</revision>
    ''' </history>
    Public Sub InitIndividualGrid()
        Dim oParticipant As TTParticipant
        Dim oResponse As TTResponse

        'Initialize flags
        bInitializingIndividualGrid = True

        'This method CANNOT be run if the form is disposed.
        If Not Me.IsDisposed Then

            ' The response tracking and both lookups start empty here. The data table is expected
            ' to have no rows; otherwise each participant would get a second row.
            Me.oPreviousResponders = New SortedList(Of String, String)

            'fix (8.3.0): Clear out all existing rows in the gridview to avoid incorrectly displaying cached data within the individual monitor
            If m_oSession IsNot Nothing Then
                'Create the new tables
                Me.oTableLookup = New SortedList(Of Integer, Integer)
                Me._tableDeviceLookup = New SortedList(Of String, Integer)

                'Add all existing participants
                For Each oParticipant In m_oSession.ParticipantList.Participants
                    ' Participants are added before responses so that each response finds its row.
                    Me.UpdateParticipantInfo(oParticipant)
                Next

                ' The table is bound only after the participant rows exist. SetIndividualColumns
                ' needs the bound columns to be present.
                Me.dgvIndividual.DataSource = IndividualData

                SetIndividualColumns()

                'fill in the responses
                If m_oSession.HasVersions Then
                    For Each ver As TTVersion In m_oSession.Versions
                        For q As Integer = 0 To ver.QuestionCount - 1
                            For Each resp As TTResponse In ver.Questions(q).Responses
                                ' Only responses from participants assigned to this version are
                                ' applied. The column comes from the question's own Index rather
                                ' than the loop counter q.
                                If resp.Responder.Participant IsNot Nothing AndAlso resp.Responder.Participant.ValidVersionRef Is ver Then

                                    'Fix 06/13/2014 - Set the question index to the correct index based on the question.
                                    Me.Invoke(oUpdateResponse, resp.Responder.Participant, resp, ver.Questions(q).Index)

                                End If
                            Next
                        Next
                    Next
                Else
                    ' Without versions, the loop position q is the question index.
                    For q As Integer = 0 To m_oSession.QuestionCount - 1
                        For Each resp As TTResponse In m_oSession.Question(q).Responses()
                            If resp.Responder IsNot Nothing Then
                                Me.Invoke(oUpdateResponse, resp.Responder.Participant, resp, q)
                            End If
                        Next
                    Next
                End If
            End If
        End If

        'Disable flags
        bInitializingIndividualGrid = False
        If m_oSession.HasResponses Then
            UpdateOverallGrid()
        End If
    End Sub

    Private Sub frmProgressMonitor_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Disposed
        ' Stops the update timer so no further ticks run against the disposed form.
        If oUpdateTimer IsNot Nothing Then
            oUpdateTimer.Stop()
        End If
        _questionCellFont.Dispose()
    End Sub

    Private Sub frmProgressMonitor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        m_ofrmProgress = Nothing
    End Sub

    Public ReadOnly Property CurrentPanel() As ActivePanel
        Get
            Return Me.eCurrentPanel
        End Get
    End Property

    ''' <summary>
    ''' Stop the initialization timer, and then call InitIndividualGrid
    ''' </summary>
    Private Sub oInitTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles oInitTimer.Tick
        ' The timer is stopped first, so the full grid load runs exactly once, even if it takes
        ' longer than the interval.
        oInitTimer.Stop()
        InitIndividualGrid()
    End Sub

    ''' <summary>
    ''' Runs on a timer every half second.  Each time it checks the event
    ''' queue frm Response Sources.  Any accumulated updates or events are
    ''' removed from the queue and processed to update the display.  
    ''' </summary>
    ''' <remarks>
    ''' Gets queue items from R_S.  Processes each one.
    ''' </remarks>
    Private Sub oUpdateTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles oUpdateTimer.Tick
        'We begin by capturing the current time we enter this sub
        Dim dTimeEntered As Date = Now

        ' Any exception ends this tick's draining. The event that threw has already been dequeued
        ' and is not retried.
        Try
            If Not IsDisposed Then
                'Check that we have !not! gone over 100ms since we started this sub, and check the event queue to proccess all of our events
                While (oEventQueue.Count > 0 AndAlso (Now - dTimeEntered).TotalMilliseconds < 100)
                    ProcessEvent(oEventQueue.Dequeue)
                End While
            End If
            'fix (8.3.2): The application must 'process' the next UI event in the Main UI's Event Queue to allow for the thread 
            '           to respond to all Queued UI events from previous operations in a timely manner.
            Application.DoEvents()
        Catch ex As Exception
            Repository.TTLog.LogMessage(Repository.TTLog.LogEventType.ErrorType, "oUpdateTimer_Tick", ex.ToString())
        End Try
    End Sub

    Private Sub btnIndividual_ButtonClicked() Handles btnIndividual.Click
        DisplayPanel(ActivePanel.IndividualProgress)
    End Sub

    Private Sub btnOverall_ButtonClicked() Handles btnOverall.Click
        DisplayPanel(ActivePanel.OverallProgress)
    End Sub

    ''' <summary>
    ''' This function allows you to compare the column value and the sort order on an
    ''' column click by the user on the individual data screen.
    ''' </summary>
    Private Sub dgvIndividual_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgvIndividual.ColumnHeaderMouseClick

        'update sort order for our status image column
        If (e.ColumnIndex = 1) AndAlso ColumnContainsData(e.ColumnIndex) Then
            ' The first click on the status header sorts descending, and later clicks alternate.
            If eSortOrder = SortOrder.None OrElse eSortOrder = SortOrder.Ascending Then
                eSortOrder = SortOrder.Descending
            Else
                eSortOrder = SortOrder.Ascending
            End If

            ' Set the column comparer.
            Dim drc As RowComparer = New RowComparer(eSortOrder)
            drc.ColumnIndex = e.ColumnIndex
        End If
    End Sub
    Private Function ColumnContainsData(ColumnIndex As Integer) As Boolean
        'Go through every row in the passed in column and check if there's a valid vote
        For i = 0 To dgvIndividual.Rows.Count - 1
            ' A cell counts as data when it has a Tag other than "NoSubmit".
            If dgvIndividual.Rows(i).Cells(ColumnIndex).Tag IsNot Nothing AndAlso dgvIndividual.Rows(i).Cells(ColumnIndex).Tag.ToString <> "NoSubmit" Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Over ride the cell formatting to display the correct bit of stuff as the response
    ''' </summary>
    ''' <history>
    ''' <revision version="8.5.0" date="5/12/2014">Work with versions when finding response.</revision>
    ''' </history>
    Private Sub dgvIndividual_CellFormatting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles dgvIndividual.CellFormatting

        'Ignore the header row
        If e.RowIndex >= 0 AndAlso dgvIndividual.Columns.Count > 0 AndAlso e.ColumnIndex >= 10 Then
            Dim resp As TTResponse = Nothing
            Dim p As TTParticipant
            Dim strResponse As String = "-"

            ' A font with wide Unicode coverage is needed for the check, X and circled slash
            ' characters.
            e.CellStyle.Font = _questionCellFont

            ' The column 2 value of the row is used as the key into the participant list. A
            ' missing participant leaves the tooltip unchanged.
            If dgvIndividual.Rows(e.RowIndex).Cells(2).Value IsNot Nothing Then
                p = m_oSession.ParticipantList.Participants(dgvIndividual.Rows(e.RowIndex).Cells(2).Value.ToString)

                'Show the response in the tooltip, truncated if needed
                If p IsNot Nothing AndAlso Not m_oSession.IsAnonymous Then
                    If p.ValidVersionRef IsNot Nothing Then
                        ' Question columns start at index 10, so the question index is the column
                        ' index minus 10.
                        If p.ValidVersionRef.Questions(e.ColumnIndex - 10) IsNot Nothing Then
                            resp = p.ValidVersionRef.Questions(e.ColumnIndex - 10).Responses(p.AssignedDeviceID)
                            If resp IsNot Nothing Then
                                strResponse = Join(resp.Answers(True, False, True, True), ", ")
                            End If
                        End If
                    Else
                        If m_oSession.Question(e.ColumnIndex - 10) IsNot Nothing Then
                            resp = m_oSession.Question(e.ColumnIndex - 10).Responses(p.AssignedDeviceID)
                            If resp IsNot Nothing Then
                                strResponse = Join(resp.Answers(False, False, True, True), ", ")
                            End If
                        End If
                    End If

                    ' The tooltip text is cut to 100 characters, trailing spaces are trimmed, and
                    ' "..." is appended. A 150-character answer list becomes 100 characters plus
                    ' "...".
                    If strResponse Is Nothing Then
                        strResponse = ""
                    ElseIf strResponse.Length > 100 Then
                        strResponse = Trim(strResponse.Substring(0, 100)) & "..."
                    End If

                    dgvIndividual.Rows(e.RowIndex).Cells(e.ColumnIndex).ToolTipText = ControlModule.DisplayString(My.Resources.Localization.ResponseX, strResponse)
                End If

                'A response can have an assigned answer row and correct and value and have different bits of data to show,
                'but the one display only one char for the answer. The correct/value/no value will be in the progress bar.


                If dgvIndividual.Rows(e.RowIndex).Cells(e.ColumnIndex).Value Is DBNull.Value Then
                    dgvIndividual.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.ForeColor = Color.Black
                    dgvIndividual.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.SelectionForeColor = Color.Black

                ElseIf dgvIndividual.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = ChrW(&H2713) Then
                    dgvIndividual.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.ForeColor = Color.Green
                    dgvIndividual.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.SelectionForeColor = Color.Green

                ElseIf dgvIndividual.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = ChrW(&H2298) Then

                    dgvIndividual.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.ForeColor = Color.Gray
                    dgvIndividual.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.SelectionForeColor = Color.Gray


                ElseIf dgvIndividual.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = ChrW(&H2717) Then
                    dgvIndividual.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.ForeColor = Color.Red
                    dgvIndividual.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.SelectionForeColor = Color.Red
                Else
                    dgvIndividual.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.ForeColor = Color.Black
                    dgvIndividual.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.SelectionForeColor = Color.Black
                End If
            End If
        End If

    End Sub

#End Region

#Region "User Interface"
    ''' <summary>
    ''' If we are switching to a different panel, then hide all panels and then 
    ''' display just the panel indicated.
    ''' </summary>
    ''' <param name="ePanel">The panel to display</param>
    Public Sub DisplayPanel(ByVal ePanel As ActivePanel)
        'If the panel to display is the currently displayed panel, there is nothing to do, otherwise, proceed to set up the panel.
        'The extra flag handles the initial display of the screen. If we are in that initialization, then sort out what to box to check.
        If Me.eCurrentPanel <> ePanel OrElse bInitializing Then
            'Activate correct panel and check appropriate button
            Select Case ePanel
                Case ActivePanel.IndividualProgress
                    btnIndividual.Selected = True

                    btnOverall.Selected = False

                    Me.MinimumSize = New Size(CInt(650 * Me._scaleFactor.Width), MinimumSize.Height * _scaleFactor.Height)
                    Me.Height = 685 * Me._scaleFactor.Height
                    Me.Width = 950 * Me._scaleFactor.Width

                    pnlIndividual.BringToFront()
                    pnlIndividual.Dock = DockStyle.Fill

                    Me.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable
                    Me.MaximizeBox = True

                Case ActivePanel.OverallProgress
                    Me.InitOverallGrid()
                    ' The overall panel has no maximize box, so a maximized window is restored
                    ' first.
                    Me.WindowState = FormWindowState.Normal
                    btnIndividual.Selected = False
                    btnOverall.Selected = True

                    ' MinimumSize is set before Width and Height. With the individual panel's 650
                    ' minimum still in place, a width of 540 would be raised to 650.
                    Me.MinimumSize = New Size(540 * Me._scaleFactor.Width, 640 * Me._scaleFactor.Height)
                    Me.Width = 540 * Me._scaleFactor.Width
                    Me.Height = 640 * Me._scaleFactor.Height

                    pnlOverall.BringToFront()
                    pnlOverall.Dock = DockStyle.Fill

                    Me.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable
                    Me.MaximizeBox = False
                    InitOverallGrid()
            End Select

        End If

        ' The panel is recorded even when no case matches, as for Feedback.
        Me.eCurrentPanel = ePanel

    End Sub

    ' Helps setup the code (and causes me nothing but pure crap) for the overall progress grid.
    Public Sub InitOverallGrid()

        Dim i As Integer

        'Populate in the version numbers (if there are multiple version) and the counts
        Me.dgvOverall.Rows.Clear()
        ' Twenty blank rows are created, but only the first VersionCount rows (or one row without
        ' versions) get a Tag. UpdateOverallGrid stops at the first untagged row. VersionCount
        ' above 20 would make Rows(i) go out of range.
        Me.dgvOverall.Rows.Add(20)
        If m_oSession.HasVersions Then
            For i = 0 To m_oSession.VersionCount - 1
                'This needed to be in place since we need some means to confirm that all rows have been added and we have something to reference when sorting and such and such
                Me.dgvOverall.Rows(i).Tag = m_oSession.Version(i).Code

                'fix (8.3.0): Display the version string with a space between "Version" and the version number
                Me.dgvOverall.Rows(i).Cells(0).Value = ControlModule.DisplayString(My.Resources.Localization.VersionSpaceNumber, m_oSession.Version(i).Code)
                Me.dgvOverall.Rows(i).Cells(0).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                Me.dgvOverall.Rows(i).Cells(1).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                Me.dgvOverall.Rows(i).Cells(2).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            Next
        Else
            ' Without versions, a non-empty Tag still marks this single row as in use.
            Me.dgvOverall.Rows(0).Tag = "0"
            Me.dgvOverall.Rows(0).Cells(0).Value = My.Resources.Localization.NA
            Me.dgvOverall.Rows(0).Cells(0).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            Me.dgvOverall.Rows(0).Cells(1).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            Me.dgvOverall.Rows(0).Cells(2).Style.Alignment = DataGridViewContentAlignment.MiddleCenter

        End If

        UpdateOverallGrid()

    End Sub

    ''' <summary>
    ''' Step through the grid and set all participant counts,averages and calculate the
    ''' average score.
    ''' </summary>
    ''' <history>
    ''' <revision date="12/9/2015" version="8.9.1">
    ''' Added handling for Participation Scoring for bottom bar components; generating string for displaying average score
    ''' </revision>
    ''' </history>
    Private Sub UpdateOverallGrid()
        Dim sVer As String
        Dim i As Integer
        Dim dScores As New List(Of Double)
        Dim iWeights As New List(Of Integer)
        Dim dScoreTotal As Double = 0
        Dim iWeightsTotal As Integer = 0
        Dim iResponseCountTotal As Integer = 0

        If m_oSession.HasVersions Then
            For i = 0 To dgvOverall.Rows.Count - 1
                sVer = dgvOverall.Rows(i).Tag

                ' The first row with an empty Tag marks the end of the rows in use.
                If sVer Is Nothing OrElse sVer = "" Then
                    Exit For
                End If

                ' calculate subtotals for overall averages
                iResponseCountTotal = iResponseCountTotal + m_oSession.Version(sVer).AverageResponseCountPerResponder
                dScores.Add(m_oSession.Version(sVer).AverageCalculatedScore)
                iWeights.Add(m_oSession.Version(sVer).HighestResponseCount)

                If dgvOverall.RowCount > 0 Then
                    ' This produces "answered / questions" with at most two decimals, such as "7.5
                    ' / 20". The score is a fraction times 100 rounded to two places: 0.83333
                    ' becomes 83.33.
                    dgvOverall.Rows(i).Cells(1).Value = ControlModule.DisplayString(My.Resources.Localization.XSlashY, Format(m_oSession.Version(sVer).AverageResponseCountPerResponder, "0.##"), CStr(m_oSession.Version(sVer).QuestionCount))
                    dgvOverall.Rows(i).Cells(2).Value = ControlModule.DisplayString(My.Resources.Localization.XPercent, CStr(Math.Round(m_oSession.Version(sVer).AverageCalculatedScore * 100, 2)))
                End If
            Next
        Else

            iResponseCountTotal = iResponseCountTotal + m_oSession.AverageResponseCountPerResponder
            dScores.Add(m_oSession.AverageCalculatedScore)
            iWeights.Add(m_oSession.HighestResponseCount)
            If dgvOverall.RowCount > 0 Then
                dgvOverall.Rows(0).Cells(1).Value = ControlModule.DisplayString(My.Resources.Localization.XSlashY, Format(m_oSession.AverageResponseCountPerResponder, "0.##"), CStr(m_oSession.QuestionCount))
                dgvOverall.Rows(0).Cells(2).Value = ControlModule.DisplayString(My.Resources.Localization.XPercent, CStr(Math.Round((m_oSession.AverageCalculatedScore * 100), 2)))
            End If
        End If


        ' Determine the Overall Average Score
        For i = 0 To dScores.Count - 1
            ' This is an average of the per-version scores weighted by each version's
            ' HighestResponseCount. For example, scores 0.8 with weight 10 and 0.5 with weight 30
            ' give (8 + 15) / 40 = 0.575, shown as 57.5.
            dScoreTotal = dScoreTotal + (dScores(i) * iWeights(i))
            iWeightsTotal = iWeightsTotal + iWeights(i)
        Next

        ' With no weights at all, for example when nothing has been answered, the score is
        ' reported as 0 instead of dividing by zero.
        If iWeightsTotal = 0 Then
            dScoreTotal = 0
        Else
            dScoreTotal = dScoreTotal / iWeightsTotal
        End If

        ' Determine the Overall Average Answered
        Dim dResponseCountAverage As Double
        If m_oSession.RespondedVersionCount = 0 Then
            dResponseCountAverage = 0
        Else
            ' The whole-test average answered is the sum of the per-version averages divided by
            ' the number of versions that have responses. For example, 6 and 8 over 2 versions
            ' give 7.
            dResponseCountAverage = CDbl(iResponseCountTotal) / CDbl(m_oSession.RespondedVersionCount)
        End If

        'I found this later in the Adament Thread code, and figured I fix it here
        'if the initialization flag is active, do NOT invoke here.

        'The counts are not updating correctly for the overall tab.

        ' Update the UI
        If bInitializing Then

            UpdateAverageScore(ControlModule.DisplayString(My.Resources.Localization.AverageScoreNumber, CStr(Math.Round(dScoreTotal * 100, 2))))

            UpdateAverageAnswered(ControlModule.DisplayString(My.Resources.Localization.AvgNumberAnsQuestionsColon, Format(dResponseCountAverage, "0.##") & " / " & CStr(m_oSession.HighestQuestionCount)))

        Else

            ' Invoke takes its arguments as an Object array, and a String array is passed in that
            ' place as the array itself, so sScoreArgs(0) becomes the sScore parameter and sAnsweredArgs(0) the
            ' sAnswered parameter. Each array must hold exactly one element to match the delegate.
            Dim sScoreArgs(0) As String
            Dim sAnsweredArgs(0) As String

            sScoreArgs(0) = ControlModule.DisplayString(My.Resources.Localization.AverageScoreNumber, CStr(Math.Round(dScoreTotal * 100, 2)))
            Me.Invoke(oUpdateAverageScore, sScoreArgs)
            sAnsweredArgs(0) = ControlModule.DisplayString(My.Resources.Localization.AvgNumberAnsQuestionsColon, Format(dResponseCountAverage, "0.##") & " / " & CStr(m_oSession.HighestQuestionCount))
            Me.Invoke(oUpdateAverageAnswered, sAnsweredArgs)

        End If

    End Sub

    ''' <summary>
    ''' Given a progress object add it to the queue of items
    ''' to process in on the next timer pass.
    ''' </summary>
    ''' <param name="oProgress">The progress object to be added</param>
    ''' <history>
    ''' <revision version="8.3.2" date="09/13/2013">Fixed the Polling Monitor for external monitors display issue.
    ''' </revision>
    ''' </history>
    Public Sub QueueEvent(oProgress As AKProgress)
        If oProgress Is Nothing Then Exit Sub
        oEventQueue.Enqueue(oProgress)
    End Sub

    ''' <summary>
    ''' When running, on a timer, it loops through AK's event queue coming in to 
    ''' access any delta updates to the control.  The returned events are processed
    ''' by their validity.  
    ''' Responses and Participant updates
    ''' also convey what device assigned to which participant.
    ''' Responses are also tracked to make sure all answers are collected (some responses
    ''' that occur join the test late might not have a participant assigned to it yet.
    ''' </summary>
    ''' <param name="oProgress">The delta update event to be processed</param>
    ''' <history>
    ''' <revision date="04/09/2015" version="8.8.0">work with versions</revision>
    ''' </history>
    Private Sub ProcessEvent(ByVal oProgress As AKProgress)
        If Not Me.IsDisposed AndAlso oProgress IsNot Nothing Then

            Select Case oProgress.ProgressType
                ' Feedback updates are accepted but change nothing on this form.
                Case AKProgressType.UpdateFeedback

                Case AKProgressType.UpdateParticipantInfo
                    ' A participant whose submit status is None is taken off the grid. Every other
                    ' update, including one with no participant, goes through AddParticipantInfo,
                    ' which ignores rows it cannot place.
                    If oProgress.Participant IsNot Nothing AndAlso oProgress.Participant.TestSubmitStatus = TTSubmitStatus.NoSubmit Then
                        'we need to remove this user from the grid because we got the command to remove them!
                        RemoveParticipantFromGrid(oProgress.Participant)
                    Else
                        AddParticipantInfo(oProgress.Participant)
                    End If

                Case AKProgressType.UpdateResponse
                    AddResponse(oProgress.Participant, oProgress.Response, oProgress.QuestionIndex)

                Case AKProgressType.UpdateAnswer
                    AddAnswer(oProgress.Participant, oProgress.Question)

            End Select
        End If
    End Sub

    ''' <summary>
    ''' Find the spot in the datasource that matches the participant id
    ''' </summary>
    ''' <param name="oParticipant">The participant</param>
    ''' <returns>The row index of the participant's row</returns>
    Private Function FindPartMatch(ByVal oParticipant As TTParticipant) As Integer
        Dim i As Integer

        'This method cannot be run if the flag to initialize the table flag has been set
        If Me.bInitializingIndividualGrid Then Return -1

        ' Returns -1 during the bulk load, for a missing participant or an empty ID.
        If oParticipant Is Nothing OrElse oParticipant.ID = "" Then
            Return -1
        End If

        For i = 0 To Me.IndividualData.Rows.Count - 1
            'Track 62304 - We need to compare to make sure ID in the data table matches the part id we are trying to add to the individual grid.
            If Me.IndividualData.Rows(i).Item(0) = oParticipant.ID Then
                Return i
            End If
        Next

        Return -1
    End Function

    ''' <summary>
    ''' Find the spot in the datasource that matches the participant, adding a row if there is none
    ''' </summary>
    ''' <param name="oParticipant">The participant</param>
    ''' <returns>The row index of the participant's row</returns>
    Private Function AddParticipantToGrid(ByVal oParticipant As TTParticipant) As Integer

        ' Participants without a device ID get no row. Before InitIndividualGrid creates the
        ' lookups, nothing is added and -1 is returned.
        If oParticipant Is Nothing OrElse String.IsNullOrEmpty(ControlModule.GetParticipantDeviceID(oParticipant)) OrElse oTableLookup Is Nothing OrElse _tableDeviceLookup Is Nothing Then
            AddParticipantToGrid = -1
            Exit Function
        End If

        Dim iRow As Integer = 0

        ' A device already in the table keeps its row. Any participant key pointing at that row is
        ' replaced by the new participant's key. If the new key already maps to another row, Add
        ' throws.
        If _tableDeviceLookup.ContainsKey(ControlModule.GetParticipantDeviceID(oParticipant)) Then
            'the device was there but we got a different participant to them.  We first need to get rid of the old one.
            iRow = _tableDeviceLookup(ControlModule.GetParticipantDeviceID(oParticipant))
            If oTableLookup.ContainsValue(iRow) Then
                ' IndexOfValue gives a position in the sorted list, not a key, so RemoveAt is the
                ' matching call.
                Dim iOldPartID As Integer = oTableLookup.IndexOfValue(iRow)
                oTableLookup.RemoveAt(iOldPartID)

                'we need to add this to its device representative.
                oTableLookup.Add(oParticipant.Key, iRow)

            End If

        ElseIf oTableLookup.ContainsKey(oParticipant.Key) Then
            iRow = oTableLookup.Item(oParticipant.Key)
        Else
            'adding something that's not getting paired with a device yet.
            Dim oDR As DataRow
            ' The values must follow the data table's column order 0 to 9: ID, status image,
            ' device, first name, last name, user data, version, progress, score, tooltip.
            oDR = Me.IndividualData.Rows.Add(oParticipant.ID,
                                             GetReceivedStatusImage(oParticipant, Nothing),
                                             ControlModule.GetParticipantDeviceID(oParticipant),
                                             oParticipant.FirstName,
                                             oParticipant.LastName,
                                             oParticipant.Userinfo,
                                             GetVersionNumber(oParticipant),
                                             New ProgressType(oParticipant.ResponseCount, m_oSession.HighestQuestionCount),
                                             oParticipant.CalculatedPoints,
                                             GetStatusTooltip(oParticipant, Me.IndividualData.Rows.Count + 1))
            ' ParticipantStatus must stay parallel to the data table rows. Every add and remove on
            ' the table is mirrored here.
            ParticipantStatus.Add(-1)
            ' The lookups store positions in the data table. Sorting in the grid changes only the
            ' view, so these positions are unaffected.
            iRow = Me.IndividualData.Rows.IndexOf(oDR)
            oTableLookup.Add(oParticipant.Key, iRow)
            _tableDeviceLookup.Add(ControlModule.GetParticipantDeviceID(oParticipant), iRow)
        End If
        Return iRow
    End Function


    ''' <summary>
    ''' Remove the participant's row from the datasource and renumber the lookups
    ''' </summary>
    ''' <param name="oParticipant">The participant</param>
    Private Sub RemoveParticipantFromGrid(ByVal oParticipant As TTParticipant)
        ' This needs the lookups created by InitIndividualGrid; oTableLookup is Nothing before
        ' that.
        If oParticipant IsNot Nothing AndAlso oTableLookup.ContainsKey(oParticipant.Key) Then
            Dim iRow As Integer = oTableLookup.Item(oParticipant.Key)
            ' The device ID is read before the row is removed, because it is needed to clear the
            ' device lookup afterwards.
            Dim sDeviceID As String = Me.IndividualData.Rows(iRow).Item(2).ToString
            Me.IndividualData.Rows.RemoveAt(iRow)
            Me.ParticipantStatus.RemoveAt(iRow)
            Me.oTableLookup.Remove(oParticipant.Key)

            ' Removing a row moves every later row up by one, so stored positions above iRow are
            ' decremented. For example, removing row 2 of 5 turns 3 and 4 into 2 and 3.
            Dim oNewRowLookup As New SortedList(Of Integer, Integer)
            For Each Key As Integer In Me.oTableLookup.Keys
                'why was I using CStr(OldTable1.Key)?  That was not needed for odl code.  Just changed these to Ints (same as before)
                If Me.oTableLookup.Item(Key) > iRow Then
                    oNewRowLookup.Add(Key, Me.oTableLookup.Item(Key) - 1)
                Else
                    oNewRowLookup.Add(Key, Me.oTableLookup.Item(Key))
                End If
            Next

            Me.oTableLookup = oNewRowLookup

            'Now do the device versions
            Me._tableDeviceLookup.Remove(sDeviceID)

            Dim oNewDeviceLookup As New SortedList(Of String, Integer)
            For Each Key As String In Me._tableDeviceLookup.Keys
                If Me._tableDeviceLookup.Item(Key) > iRow Then
                    oNewDeviceLookup.Add(Key, Me._tableDeviceLookup.Item(Key) - 1)
                Else
                    oNewDeviceLookup.Add(Key, Me._tableDeviceLookup.Item(Key))
                End If
            Next

            Me._tableDeviceLookup = oNewDeviceLookup


        End If
    End Sub
    ''' <summary>
    ''' Given the participant, add them to the table if the participant is valid and set all recorded
    ''' cells.
    ''' </summary>
    ''' <param name="oParticipant">The participant to be added to the grid</param>
    ''' <history>
    ''' <revision date="12/9/2015" version="8.9.1">
    ''' Updated CalculatedPoints string for Participation Scoring
    ''' </revision>
    ''' <revision date="07/23/2015" version="8.7.0">
    ''' Added code to show "-" in the progress column if non-anonymous or if there is a score.
    ''' </revision>
    ''' </history>
    Private Sub AddParticipantInfo(ByVal oParticipant As TTParticipant)
        ' should this check for validity here? Or someplace else like client link? I say here. Lets do it at the service level so it's easy on the client
        Dim iRow As Integer = AddParticipantToGrid(oParticipant)

        ' Only rows the grid already shows are refreshed. Before the table is bound the grid has
        ' no rows, and the values written by AddParticipantToGrid stand.
        If iRow < Me.dgvIndividual.RowCount AndAlso iRow >= 0 Then
            Me.IndividualData.Rows(iRow).Item(0) = oParticipant.ID
            Me.IndividualData.Rows(iRow).Item(1) = GetReceivedStatusImage(oParticipant, Me.dgvIndividual.Rows(iRow))
            Me.IndividualData.Rows(iRow).Item(2) = ControlModule.GetParticipantDeviceID(oParticipant)
            Me.IndividualData.Rows(iRow).Item(3) = oParticipant.FirstName
            Me.IndividualData.Rows(iRow).Item(4) = oParticipant.LastName
            Me.IndividualData.Rows(iRow).Item(5) = oParticipant.Userinfo
            Me.IndividualData.Rows(iRow).Item(6) = GetVersionNumber(oParticipant)
            Me.IndividualData.Rows(iRow).Item(7) = New ProgressType(oParticipant.ResponseCount, m_oSession.HighestQuestionCount)
            If Not m_oSession.IsAnonymous Then
                Me.IndividualData.Rows(iRow).Item(8) = oParticipant.RunningPoints()
            Else
                ' An empty score is written only in anonymous mode, where the Score column is
                ' typed String.
                Me.IndividualData.Rows(iRow).Item(8) = ""
            End If
            Me.IndividualData.Rows(iRow).Item(9) = GetStatusTooltip(oParticipant, iRow)
        End If
    End Sub
    ''' <summary>
    ''' Given the participant, add them to the table if the participant is valid and set the cell indicated
    ''' by the response.
    ''' </summary>
    ''' <param name="oParticipant">The participant to be added or updated</param>
    ''' <param name="oResponse">The response that has occurred or been answered</param>
    ''' <param name="UpdateSameResponse">True when a question is activated with responses to the
    ''' question that have occured prior to activation being populated.
    ''' </param>
    ''' <history>
    ''' <revision date="01/30/2015" version="8.8.1">
    ''' Fixed bug in the individual progress tab when answers show up on the "next qustions" after a student clobbers a previous, submitted response.
    ''' </revision>
    ''' <revision date="08/30/2013" version="8.4.1">Updated AddParticipantInfo function</revision>
    ''' <revision date="09/17/2013" version="8.4.1">work with answers instead of values</revision>
    ''' </history>
    Private Sub AddResponse(ByVal oParticipant As TTParticipant,
                            ByVal oResponse As TTResponse,
                            ByVal iQuestionIndex As Integer,
                            Optional ByVal UpdateSameResponse As Boolean = False)
        'Add the participant first... if they are already there, this function won't add a second copy.
        Dim iRow As Integer = AddParticipantToGrid(oParticipant)

        If (iRow >= 0) Then
            ' A question index whose column does not exist skips the whole update. That includes
            ' the status, progress and score for this participant.
            If ((iQuestionIndex + 10) < Me.IndividualData.Columns.Count) Then 'boundary validation. Index out of bounds happens because one is an index and the other is a count, start them both at the same place to validate
                ' set the version number here now that we know we have a participant with data to show.
                'Make sure the version does not change when a response is reset. Otherwise this moves a response to
                '          the next question. This can cause a shift in the response slide for the participant in the grid. 
                Me.IndividualData.Rows(iRow).Item(6) = GetVersionNumber(oParticipant)

                'We need to reuse the function to set REsponseDevices.ParticipationScoringEnabled
                Dim varRespQuestion As ITTMultiChoiceQuestion = Nothing  'For Participation Scoring in Individual Visual Data

                If oResponse IsNot Nothing Then  'For Participation Scoring in Individual Visual Data
                    If oResponse.Question IsNot Nothing AndAlso ((oResponse.Question.BaseQuestionType = TTQuestionType.SingleResponse) Or (oResponse.Question.BaseQuestionType = TTQuestionType.SingleResponse)) Then
                        varRespQuestion = oResponse.Question
                    End If

                    ' Anonymous sessions, responses without a question, and choice questions with
                    ' no answer defined cannot be judged. A non-empty response to any of these
                    ' shows the circled slash instead of a right or wrong mark.
                    If (m_oSession.IsAnonymous OrElse oResponse.Question Is Nothing OrElse (varRespQuestion IsNot Nothing AndAlso varRespQuestion.AnswerCount = 0)) Then  'Added OrElse (varRespQuestion IsNot Nothing AndAlso varRespQuestion.AnswerCount = 0)
                        If oResponse.Response = "" Then
                            Me.IndividualData.Rows(iRow).Item(iQuestionIndex + 10) = "-"
                        Else
                            Me.IndividualData.Rows(iRow).Item(iQuestionIndex + 10) = ChrW(&H2298)
                        End If
                    Else
                        ' An empty response always shows "-". A non-empty one shows a check for
                        ' True, a circled slash for NoValue, and an X for anything else.
                        ' CellFormatting colours the cell by these same characters.
                        If oResponse.Response = "" Then
                            Me.IndividualData.Rows(iRow).Item(iQuestionIndex + 10) = "-"
                        Else
                            If oResponse.State = TTValueType.Correct Then
                                Me.IndividualData.Rows(iRow).Item(iQuestionIndex + 10) = ChrW(&H2713) 'CheckMark
                            ElseIf oResponse.State = TTValueType.NoValue Then
                                Me.IndividualData.Rows(iRow).Item(iQuestionIndex + 10) = ChrW(&H2298)
                            Else
                                Me.IndividualData.Rows(iRow).Item(iQuestionIndex + 10) = ChrW(&H2717) 'X mark
                            End If

                        End If
                    End If
                Else
                    ' A missing response object is shown the same as an empty one.
                    Me.IndividualData.Rows(iRow).Item(iQuestionIndex + 10) = "-"
                End If

                'Update Status (image) Row 1
                If Me.ParticipantStatus(iRow) <> Me.GetReceivedStatus(oParticipant) Then
                    Me.IndividualData.Rows(iRow).Item(1) = GetReceivedStatusImage(oParticipant, Me.dgvIndividual.Rows(iRow))
                    Me.ParticipantStatus(iRow) = Me.GetReceivedStatus(oParticipant)
                End If

                ' The progress denominator is the participant's own version length when there is
                ' one. For example, 12 answered in a 15-question version shows 12 of 15 rather
                ' than 12 of the longest version's 20.
                Dim QuestCount As Integer = m_oSession.HighestQuestionCount
                If m_oSession.HasVersions AndAlso oParticipant.ValidVersionRef IsNot Nothing Then
                    QuestCount = oParticipant.ValidVersionRef.QuestionCount
                End If

                'Update Progress (ProgressType) Row 7
                Me.IndividualData.Rows(iRow).Item(7) = New ProgressType(oParticipant.ResponseCount, QuestCount)

                'Update Points Row 8
                If Not m_oSession.IsAnonymous Then
                    Me.IndividualData.Rows(iRow).Item(8) = oParticipant.CalculatedPoints
                Else
                    Me.IndividualData.Rows(iRow).Item(8) = ""
                End If


                'Make sure you suplly the generic id, so that participants can be identified.
                'The first time a participant responds, add a "-" to every empty response cell.

                If Me.oPreviousResponders.ContainsKey(ControlModule.GetParticipantDeviceID(oParticipant)) = False Then

                    For i As Integer = 10 To Me.IndividualData.Columns.Count - 1
                        If Me.IndividualData.Rows(iRow).Item(i) Is DBNull.Value Then
                            Me.IndividualData.Rows(iRow).Item(i) = "-"
                        End If
                    Next i
                    Me.oPreviousResponders.Add(ControlModule.GetParticipantDeviceID(oParticipant), ControlModule.GetParticipantDeviceID(oParticipant))
                End If

                ' During the bulk load in InitIndividualGrid, the overall grid is refreshed once
                ' at the end rather than once per response.
                If Me.eCurrentPanel = ActivePanel.OverallProgress AndAlso Not bInitializingIndividualGrid Then
                    UpdateOverallGrid()

                End If
            End If
        End If
    End Sub

    Private Sub AddAnswer(ByVal oParticipant As TTParticipant, ByVal oQuestion As TTQuestion)
        ' oQuestion must not be Nothing. Each of its responses is written to the column given by
        ' the question's Index.
        For Each Response As TTResponse In oQuestion.Responses
            AddResponse(oParticipant, Response, oQuestion.Index, True)
        Next
    End Sub

    ''' <summary>
    ''' The codes match the ilComplete image indexes and are used only to detect status changes.
    ''' LoggedIn gives 3 while polling is open and 4 otherwise.
    ''' </summary>
    Private Function GetReceivedStatus(ByVal oParticipant As TTParticipant) As Integer
        Select Case oParticipant.TestSubmitStatus
            Case TTSubmitStatus.SubmitValid
                Return 1
            Case TTSubmitStatus.SubmitInvalid
                Return 2
            Case TTSubmitStatus.InProgress
                If ResponseDevices.PollingState = TTPollingState.PollingOpen Then
                    Return 3
                Else
                    Return 4
                End If
            Case Else
                Return 0
        End Select

    End Function
    ''' <summary>
    ''' When dRow is Nothing, as for a row not yet in the grid, only the bytes are returned and no
    ''' tooltip is set. Each call encodes a fresh PNG.
    ''' </summary>
    Private Function GetReceivedStatusImage(ByVal oParticipant As TTParticipant, ByVal dRow As DataGridViewRow) As Byte()
        Dim oStream As System.IO.MemoryStream = Nothing
        Dim oImage As Image = Nothing
        Dim returnImageArray() As Byte = Nothing

        Dim NoCompleteImageArray() As Byte = Nothing
        Dim CompleteImageArray() As Byte = Nothing
        Dim ElipsisImageArray() As Byte = Nothing
        Dim InTestImageArray() As Byte = Nothing

        Select Case oParticipant.TestSubmitStatus
            Case TTSubmitStatus.SubmitValid

                oImage = ilComplete.Images(1)
                If CompleteImageArray Is Nothing Then
                    oStream = New System.IO.MemoryStream
                    oImage.Save(oStream, System.Drawing.Imaging.ImageFormat.Png)
                    CompleteImageArray = oStream.ToArray()
                End If
                returnImageArray = CompleteImageArray
                If dRow IsNot Nothing Then
                    dRow.Cells(1).ToolTipText = My.Resources.Localization.TestReceived
                End If

            Case TTSubmitStatus.SubmitInvalid
                oImage = ilComplete.Images(2)
                If CompleteImageArray Is Nothing Then
                    oStream = New System.IO.MemoryStream
                    oImage.Save(oStream, System.Drawing.Imaging.ImageFormat.Png)
                    CompleteImageArray = oStream.ToArray()
                End If
                returnImageArray = CompleteImageArray
            Case TTSubmitStatus.InProgress
                If ResponseDevices.PollingState = TTPollingState.PollingOpen Then
                    oImage = ilComplete.Images(3)
                    If ElipsisImageArray Is Nothing Then
                        oStream = New System.IO.MemoryStream
                        oImage.Save(oStream, System.Drawing.Imaging.ImageFormat.Png)
                        ElipsisImageArray = oStream.ToArray()
                    End If
                    returnImageArray = ElipsisImageArray
                    If dRow IsNot Nothing Then
                        dRow.Cells(1).ToolTipText = My.Resources.Localization.LoggedIn
                    End If

                Else
                    oImage = ilComplete.Images(4)
                    If InTestImageArray Is Nothing Then
                        oStream = New System.IO.MemoryStream
                        oImage.Save(oStream, System.Drawing.Imaging.ImageFormat.Png)
                        InTestImageArray = oStream.ToArray()
                    End If
                    returnImageArray = InTestImageArray
                    If dRow IsNot Nothing Then
                        dRow.Cells(1).ToolTipText = My.Resources.Localization.InProgress
                    End If
                End If
            Case Else
                oImage = ilComplete.Images(0)
                If NoCompleteImageArray Is Nothing Then
                    oStream = New System.IO.MemoryStream
                    oImage.Save(oStream, System.Drawing.Imaging.ImageFormat.Png)
                    NoCompleteImageArray = oStream.ToArray()
                End If
                returnImageArray = NoCompleteImageArray
        End Select
        GetReceivedStatusImage = returnImageArray
    End Function
    ''' <summary>
    ''' This text is stored in hidden column 9, and RowsAdded copies it into the status cell's
    ''' tooltip.
    ''' </summary>
    Private Function GetStatusTooltip(ByVal oParticipant As TTParticipant, Optional ByVal Index As Integer = 0) As String
        Select Case oParticipant.TestSubmitStatus
            Case TTSubmitStatus.SubmitValid
                Return My.Resources.Localization.TestReceived
            Case TTSubmitStatus.SubmitInvalid
                Return ""
            Case TTSubmitStatus.InProgress
                If ResponseDevices.PollingState = TTPollingState.PollingOpen Then
                    Return My.Resources.Localization.LoggedIn
                Else
                    Return My.Resources.Localization.InProgress
                End If
            Case Else
                Return ""
        End Select

    End Function

    ''' <summary>
    ''' Get the version of the participant.
    ''' </summary>
    ''' <param name="oParticipant">The participant to get the version of.</param>
    ''' <returns>The version of the participant</returns>
    ''' <history>
    ''' <revision date="04/15/2013" version="8.3.3">Work with Surge (versions)</revision>
    ''' </history>
    Private Function GetVersionNumber(ByVal oParticipant As TTParticipant) As String
        ' A participant without a version shows an empty version cell.
        If oParticipant.ValidVersionRef IsNot Nothing Then
            Return oParticipant.ValidVersionRef.Code
        Else
            Return ""
        End If
    End Function
#End Region

#Region "Update UI Delegates"
    Private Sub UpdateResponse(ByVal oParticipant As TTParticipant, ByVal oResponse As TTResponse, ByVal iQuestionIndex As Integer)
        AddResponse(oParticipant, oResponse, iQuestionIndex)
    End Sub

    Private Sub UpdateParticipantInfo(ByVal oParticipant As TTParticipant)
        'remove a participant that is not valid yet
        If oParticipant.TestSubmitStatus = TTSubmitStatus.NoSubmit Then
            RemoveParticipantFromGrid(oParticipant)
        Else
            AddParticipantInfo(oParticipant)
        End If
    End Sub

    Private Sub UpdateAverageScore(ByVal sScore As String)
        lblAvgScore.Text = sScore
    End Sub

    Private Sub UpdateAverageAnswered(ByVal sAnswered As String)
        lblAvgAnswered.Text = sAnswered
    End Sub

#End Region

#Region "Helper Methods"

    Private Sub dgvIndividual_DataBindingComplete(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewBindingCompleteEventArgs) Handles dgvIndividual.DataBindingComplete
    End Sub

    Private Sub dgvIndividual_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles dgvIndividual.RowsAdded
        'For each row that is newly added, set the tooltip.
        For i As Integer = 0 To e.RowCount - 1
            ' Column 9 holds the tooltip text written with the row.
            Me.dgvIndividual.Rows(i + e.RowIndex).Cells(1).ToolTipText = Me.dgvIndividual.Rows(i + e.RowIndex).Cells(9).Value
        Next
    End Sub

#End Region

    Private Sub btnIndividual_ButtonClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIndividual.Click
    End Sub

    Private Sub btnOverall_ButtonClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOverall.Click
    End Sub


    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnHelp.Click
        Turning.Repository.Repository.OpenHelpLink(LIVE_RESULTS_HELP_LINK)
    End Sub
End Class
