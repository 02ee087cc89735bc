' Lets participants from a participant list claim grid rows by sending numeric responses from
' response devices. CheckParticipants filters the list, PopulateInternalPages splits it into pages
' of five or ten, and ShowNewPage draws the current page into a fixed ten-row grid. While polling
' is on, each Response call maps the digit received to a grid row, records the sending device ID
' on that row's participant and moves the device's highlight there. ApplyRegistrations later turns
' those pending assignments into registrations on the list. The grid's ten rows must exist before
' any page is loaded, and pages are rebuilt whenever the page size changes.
Imports Lorvonia.TTResponseSources
Imports Lorvonia.TTSessionLibrary
Imports CYVIRO

Public Class frmRegistration
    Implements TTPollingObject

#Region "Class level variables"

    ' The TTSession object that will contain these participants
    Friend m_oSession As TTSession

    ''' <summary>
    ''' Set to True by SetDevice as soon as a numeric response arrives, even one that is then
    ''' rejected.
    ''' </summary>
    Private bIsDirty As Boolean
    ''' <summary>
    ''' The list passed to the constructor; CheckParticipants reads from it and ApplyRegistrations
    ''' writes registrations back into it.
    ''' </summary>
    Private oPartList As TTParticipantList
    ''' <summary>
    ''' Participants from oPartList that passed the filter in CheckParticipants, in list order; this
    ''' is what gets paged.
    ''' </summary>
    Private oList As List(Of TTParticipant)
    ''' <summary>
    ''' Pages built by PopulateInternalPages, each holding up to _participantsPerPage participants,
    ''' indexed by iCurrentPage.
    ''' </summary>
    Private oPagesList As List(Of List(Of TTParticipant))
    ''' <summary>
    ''' Zero-based index into oPagesList of the page shown in the grid; reset to 0 on every reload
    ''' and wrapped around by ChangePage.
    ''' </summary>
    Private iCurrentPage As Integer
    Private iPartsMatchedCount As Integer
    Private bCurrentSessionList As Boolean
    ''' <summary>
    ''' Filled by CheckParticipants with the participants left out of oList.
    ''' </summary>
    Private oNoNameParts As List(Of TTParticipant)

#End Region


#Region "Properties"

    Public Event EndPolling As TTPollingObject.EndPollingEventHandler Implements TTPollingObject.EndPolling
    Public Event StartPolling As TTPollingObject.StartPollingEventHandler Implements TTPollingObject.StartPolling
    ''' <summary>
    ''' Raises DevicesChanged, which refreshes the connection label.
    ''' </summary>
    Public WithEvents oChannelManager As TTChannelManager

    Private _RS As TTResponseSource

    Public ReadOnly Property HasPolled() As Boolean
        Get
            Return _hasPolled
        End Get
    End Property
#End Region

#Region "Private Fields"

    ''' <summary>
    ''' Becomes True on the first response received and then stays True.
    ''' </summary>
    Private _hasPolled As Boolean = False
    ''' <summary>
    ''' Page size used by PopulateInternalPages, either 5 or 10; the grid always has ten rows, so a
    ''' five-participant page leaves the lower five blank.
    ''' </summary>
    Private _participantsPerPage As Integer = 10

    ''' <summary>
    ''' Holds the stored page size; it is assigned last in the constructor, so nothing before that
    ''' point may read it.
    ''' </summary>
    Private _settings As iTTUserControlSettings

#End Region

#Region "Form Methods---------------------------------------------------------------------------------------"

    ''' <summary>
    ''' Disposes the form once it has closed, so the same instance cannot be shown again.
    ''' </summary>
    Private Sub frmRegistration_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Me.Dispose()
    End Sub

    Private Sub frmRegistration_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Raises EndPolling whenever the window closes, whether or not polling is on, so any
        ' listener is told before the form is disposed.
        RaiseEvent EndPolling()
    End Sub

    Private Sub frmRegistration_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' The ten grid rows have to exist before LoadParticipantList, because ShowNewPage and
        ' ClearPage index rows 0 through 9 directly.
        Me.InitializeGrid()
        Me.btnBack.Enabled = False
        Me.btnForward.Enabled = False
        ' This first load uses the default page size of 10; setting the combo box index below
        ' fires its change handler, which reloads with the stored size.
        LoadParticipantList()

        ' Only 5 and 10 are supported, and any other stored value falls back to ten per page.
        ' SetFormText rebuilt the combo box items, so its index starts at -1 and setting it here
        ' always fires the change handler.
        If _settings.RegistrationParticipantsPerPage = 10 Then
            cboParticipantsPerPage.SelectedIndex = 1
        ElseIf _settings.RegistrationParticipantsPerPage = 5 Then
            cboParticipantsPerPage.SelectedIndex = 0
        Else
            cboParticipantsPerPage.SelectedIndex = 1
        End If

    End Sub

    ''' <summary>
    ''' The order of steps matters: SetFormText fills the combo boxes before cboFieldDisplay's index
    ''' is set, and _RS must be assigned before UpdateConnectionInfo reads it. Setting
    ''' cboFieldDisplay to index 0 fires its handler, which shows the name column.
    ''' </summary>
    Public Sub New(ByRef partList As TTParticipantList, ByRef responseSource As TTResponseSource, ByRef settings As iTTUserControlSettings)
        InitializeComponent()

        Me.SetFormText()

        ' Initialization updates
        Me.bIsDirty = False
        Me.iCurrentPage = 0
        Me.bCurrentSessionList = False
        Me.iPartsMatchedCount = 0
        Me.oNoNameParts = New List(Of TTParticipant)

        ' Status of list
        Me.oPartList = partList
        ' partList must not be Nothing, because its Name is read here.
        Me.lblParticipantListName.Text = Me.oPartList.Name

        'this is to init the format of the combo box
        Me.cboFieldDisplay.SelectedIndex = 0

        _RS = responseSource
        Me.oChannelManager = Me._RS.ChannelManager

        Me.UpdateConnectionInfo()

        _settings = settings
    End Sub

    Public Sub UpdateConnectionInfo()

        ' Connection info may span several lines; each CR/LF pair becomes "; " so it fits the
        ' one-line label, for example lines "A" and "B" show as "A; B".
        Me.lblChannel.Text = Replace(_RS.ConnectionInfo, vbCrLf, "; ")

    End Sub

    ''' <summary>
    ''' Rebuilds all pages from oPartList and shows the first one. It runs on load and on every
    ''' page-size change, so the view always returns to page 0.
    ''' </summary>
    Public Sub LoadParticipantList()

        If oPartList IsNot Nothing Then

            Me.iCurrentPage = 0

            Me.oPagesList = New List(Of List(Of TTParticipant))
            Me.PopulateInternalPages()

            Me.ShowNewPage()

            ' Recolours the grid's current row to match whether it holds a device.
            Me.SetRowColor(Me.dgvRegistration.CurrentRow.Index)

            ' Paging only makes sense with two or more pages; with one page both buttons stay
            ' disabled.
            Me.btnBack.Enabled = (Me.oPagesList.Count > 1)
            Me.btnForward.Enabled = (Me.oPagesList.Count > 1)

        End If


    End Sub

    ''' <summary>
    ''' Fills all visible text from localized resources. The item order matters: for cboFieldDisplay
    ''' index 0 is name and 1 is user data, and for cboParticipantsPerPage index 0 is five and 1 is
    ''' ten, which is what the change handlers below rely on.
    ''' </summary>
    Private Sub SetFormText()

        Me.Text = My.Resources.Localization.RegToolHeader

        Me.lblRegistration.Text = My.Resources.Localization.RegistrationClosed
        Me.lblRegistration.Visible = False
        Me.colDevID.HeaderText = My.Resources.Localization.FieldDevID

        Me.colName.HeaderText = My.Resources.Localization.FieldName
        Me.colUserID.HeaderText = My.Resources.Localization.FieldUserData

        Me.cboFieldDisplay.Items.Clear()
        Me.cboFieldDisplay.Items.Add(My.Resources.Localization.FieldName)
        Me.cboFieldDisplay.Items.Add(My.Resources.Localization.FieldUserData)

        Me.cboParticipantsPerPage.Items.Clear()
        Me.cboParticipantsPerPage.Items.Add(My.Resources.Localization.FiveParticipants)
        Me.cboParticipantsPerPage.Items.Add(My.Resources.Localization.TenParticipants)
        SetToolTips()
    End Sub

    Private Sub SetToolTips()
        RegisterToolTip.SetToolTip(btnForward, My.Resources.Localization.TT_RegForward)
        RegisterToolTip.SetToolTip(btnBack, My.Resources.Localization.TT_RegBack)
    End Sub

    Private Sub InitializeGrid()
        ' Exactly ten rows, the maximum page size; everything that writes to the grid assumes rows
        ' 0 to 9 exist.
        Me.dgvRegistration.Rows.Add(10)
    End Sub

    Private Sub frmRegistration_Resize(sender As Object, e As EventArgs) Handles Me.Resize

        ' The name and user-data columns both get 70 percent because only one of them is visible
        ' at a time, so the visible widths add up to 100 percent.
        Me.colRegNum.Width = CInt(Me.dgvRegistration.Width * 0.1)
        Me.colName.Width = CInt(Me.dgvRegistration.Width * 0.7)
        Me.colUserID.Width = CInt(Me.dgvRegistration.Width * 0.7)
        Me.colDevID.Width = CInt(Me.dgvRegistration.Width * 0.2)

        For Each oRow As DataGridViewRow In Me.dgvRegistration.Rows

            ' Splits the height below the header, less a 10-pixel margin, across ten rows; for a
            ' grid 410 high with a 30-pixel header each row is (410 - 30 - 10) * 0.1 = 37.
            oRow.Height = CInt((Me.dgvRegistration.Height - Me.dgvRegistration.ColumnHeadersHeight - 10) * 0.1)

        Next

    End Sub

    ''' <summary>
    ''' Index 0 shows the name column and index 1 the user-data column, never both.
    ''' CheckParticipants sets this index automatically on each reload.
    ''' </summary>
    Private Sub cboFieldDisplay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboFieldDisplay.SelectedIndexChanged

        'sets the column we want to display
        If Me.cboFieldDisplay.SelectedIndex = 0 Then

            Me.colUserID.Visible = False
            Me.colName.Visible = True

        ElseIf Me.cboFieldDisplay.SelectedIndex = 1 Then

            Me.colName.Visible = False
            Me.colUserID.Visible = True

        End If

    End Sub

    ''' <summary>
    ''' Stores the chosen size in the settings and rebuilds the pages, which sends the view back to
    ''' the first page.
    ''' </summary>
    Private Sub cboParticipantsPerPage_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboParticipantsPerPage.SelectedIndexChanged

        'sets the number of participants we want per page
        If Me.cboParticipantsPerPage.SelectedIndex = 0 Then
            _participantsPerPage = 5
            _settings.RegistrationParticipantsPerPage = 5
        ElseIf Me.cboParticipantsPerPage.SelectedIndex = 1 Then
            _participantsPerPage = 10
            _settings.RegistrationParticipantsPerPage = 10
        End If

        LoadParticipantList()

    End Sub

    Private Sub dgvRegistration_SelectionChanged(sender As Object, e As EventArgs) Handles dgvRegistration.SelectionChanged

        ' Reapplies the row's colours on every selection change, so selecting a row never changes
        ' how it looks.
        Me.SetRowColor(Me.dgvRegistration.CurrentRow.Index)

    End Sub

    ''' <summary>
    ''' Colours one row by whether column 3, the device ID, holds a value: white when it is empty
    ''' and light blue when it is assigned. Selection colours get the same values as the normal
    ''' colours, so a selected row looks like an unselected one.
    ''' </summary>
    Private Sub SetRowColor(RowIndex As Integer)

        If Me.dgvRegistration.Rows(RowIndex) IsNot Nothing Then

            'this is to un-highlight the row in the dgv if nothing is assigned there
            If (Me.dgvRegistration.Rows(RowIndex).Cells(3).Value Is Nothing) OrElse (Me.dgvRegistration.Rows(RowIndex).Cells(3).Value.ToString = "") Then

                Me.dgvRegistration.Rows(RowIndex).Cells(0).Style.BackColor = Color.White
                Me.dgvRegistration.Rows(RowIndex).Cells(1).Style.BackColor = Color.White
                Me.dgvRegistration.Rows(RowIndex).Cells(2).Style.BackColor = Color.White
                Me.dgvRegistration.Rows(RowIndex).Cells(3).Style.BackColor = Color.White
                Me.dgvRegistration.Rows(RowIndex).Cells(0).Style.SelectionBackColor = Color.White
                Me.dgvRegistration.Rows(RowIndex).Cells(1).Style.SelectionBackColor = Color.White
                Me.dgvRegistration.Rows(RowIndex).Cells(2).Style.SelectionBackColor = Color.White
                Me.dgvRegistration.Rows(RowIndex).Cells(3).Style.SelectionBackColor = Color.White

                Me.dgvRegistration.Rows(RowIndex).Cells(0).Style.ForeColor = Color.Black
                Me.dgvRegistration.Rows(RowIndex).Cells(1).Style.ForeColor = Color.Black
                Me.dgvRegistration.Rows(RowIndex).Cells(2).Style.ForeColor = Color.Black
                Me.dgvRegistration.Rows(RowIndex).Cells(3).Style.ForeColor = Color.Black
                Me.dgvRegistration.Rows(RowIndex).Cells(0).Style.SelectionForeColor = Color.Black
                Me.dgvRegistration.Rows(RowIndex).Cells(1).Style.SelectionForeColor = Color.Black
                Me.dgvRegistration.Rows(RowIndex).Cells(2).Style.SelectionForeColor = Color.Black
                Me.dgvRegistration.Rows(RowIndex).Cells(3).Style.SelectionForeColor = Color.Black
            Else
                'this set the color of the row
                Me.dgvRegistration.Rows(RowIndex).Cells(0).Style.BackColor = Color.FromArgb(196, 217, 244)
                Me.dgvRegistration.Rows(RowIndex).Cells(1).Style.BackColor = Color.FromArgb(196, 217, 244)
                Me.dgvRegistration.Rows(RowIndex).Cells(2).Style.BackColor = Color.FromArgb(196, 217, 244)
                Me.dgvRegistration.Rows(RowIndex).Cells(3).Style.BackColor = Color.FromArgb(196, 217, 244)
                Me.dgvRegistration.Rows(RowIndex).Cells(0).Style.SelectionBackColor = Color.FromArgb(196, 217, 244)
                Me.dgvRegistration.Rows(RowIndex).Cells(1).Style.SelectionBackColor = Color.FromArgb(196, 217, 244)
                Me.dgvRegistration.Rows(RowIndex).Cells(2).Style.SelectionBackColor = Color.FromArgb(196, 217, 244)
                Me.dgvRegistration.Rows(RowIndex).Cells(3).Style.SelectionBackColor = Color.FromArgb(196, 217, 244)

                Me.dgvRegistration.Rows(RowIndex).Cells(0).Style.ForeColor = Color.Black
                Me.dgvRegistration.Rows(RowIndex).Cells(1).Style.ForeColor = Color.Black
                Me.dgvRegistration.Rows(RowIndex).Cells(2).Style.ForeColor = Color.Black
                Me.dgvRegistration.Rows(RowIndex).Cells(3).Style.ForeColor = Color.Black
                Me.dgvRegistration.Rows(RowIndex).Cells(0).Style.SelectionForeColor = Color.Black
                Me.dgvRegistration.Rows(RowIndex).Cells(1).Style.SelectionForeColor = Color.Black
                Me.dgvRegistration.Rows(RowIndex).Cells(2).Style.SelectionForeColor = Color.Black
                Me.dgvRegistration.Rows(RowIndex).Cells(3).Style.SelectionForeColor = Color.Black
            End If

        End If

    End Sub

    ''' <summary>
    ''' Finds the first grid row on the current page whose device cell matches DeviceID, comparing
    ''' both after LTrimZeros, and blanks that cell. Only the grid changes; the participant behind
    ''' that row keeps its AssignedDeviceID.
    ''' </summary>
    Private Sub UnsetRow(DeviceID As String)

        For i = 0 To Me.dgvRegistration.Rows.Count - 1

            If LTrimZeros(Me.dgvRegistration.Rows(i).Cells(3).Value.ToString) = LTrimZeros(DeviceID) Then

                Me.dgvRegistration.Rows(i).Cells(3).Value = ""
                Me.SetRowColor(i)
                ' Stops at the first match, so a device is expected to appear on at most one row.
                Return

            End If

        Next

    End Sub

#End Region

#Region "Member Methods---------------------------------------------------------------------------------------"

    ''' <summary>
    ''' Splits oList into consecutive pages of _participantsPerPage. A page is added to oPagesList
    ''' as soon as it fills, and a partly filled last page is added after the loop. For 23
    ''' participants at 10 per page this gives pages of 10, 10 and 3, and an empty oList leaves
    ''' oPagesList empty.
    ''' </summary>
    Private Sub PopulateInternalPages()

        Dim iPagePosition As Integer = 0
        Dim iParticipantIndex As Integer = 0
        Dim oPageParticipants As List(Of TTParticipant) = Nothing

        ' Rebuilds oList first, so the pages always reflect the current contents of oPartList.
        Me.CheckParticipants()

        Do While iParticipantIndex <= (Me.oList.Count - 1)

            If iPagePosition = 0 Then
                oPageParticipants = New List(Of TTParticipant)
            End If

            oPageParticipants.Add(Me.oList(iParticipantIndex))

            ' iPagePosition goes to -1, and the increment below brings it back to 0, so the next
            ' participant starts a new page.
            If iPagePosition = _participantsPerPage - 1 Then
                iPagePosition = -1
                Me.oPagesList.Add(oPageParticipants)
            End If
            iPagePosition += 1

            iParticipantIndex += 1

        Loop

        'adds an extra set of registers if the number of pages is incomplete
        If oPageParticipants IsNot Nothing AndAlso oPageParticipants.Count > 0 Then

            ' When the count is an exact multiple of the page size, the last page was already
            ' added inside the loop; for 20 participants at 10 per page this check keeps page two
            ' from being added twice.
            If Not Me.oPagesList.Contains(oPageParticipants) Then
                Me.oPagesList.Add(oPageParticipants)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Sorts oPartList into oList, which gets paged, and oNoNameParts. A participant is left out
    ''' when its ID is empty, or when first name, last name and user info are all empty. Among the
    ''' kept participants it counts those with any name and those with user info, and shows
    ''' whichever column has the larger count.
    ''' </summary>
    Private Sub CheckParticipants()
        Dim partCounter As Integer = 0
        Dim iNameCounter As Integer = 0
        Dim iIDCounter As Integer = 0

        'check the participants to see if there are any fields with values
        Me.oList = New List(Of TTParticipant)
        Do While partCounter < Me.oPartList.Count
            ' In Visual Basic a Nothing string compares equal to "", so an ID of Nothing also
            ' sends the participant to oNoNameParts.
            If Me.oPartList.Participants(partCounter).ID = "" OrElse (((Me.oPartList.Participants(partCounter).FirstName Is Nothing) OrElse (Me.oPartList.Participants(partCounter).FirstName = "")) AndAlso ((Me.oPartList.Participants(partCounter).LastName Is Nothing) OrElse (Me.oPartList.Participants(partCounter).LastName = "")) AndAlso ((Me.oPartList.Participants(partCounter).Userinfo Is Nothing) OrElse (Me.oPartList.Participants(partCounter).Userinfo = ""))) Then
                Me.oNoNameParts.Add(Me.oPartList.Participants(partCounter))
            Else
                Me.oList.Add(Me.oPartList.Participants(partCounter))

                If ((Me.oPartList.Participants(partCounter).FirstName IsNot Nothing) AndAlso (Me.oPartList.Participants(partCounter).FirstName <> "")) Or ((Me.oPartList.Participants(partCounter).LastName IsNot Nothing) AndAlso (Me.oPartList.Participants(partCounter).LastName <> "")) Then
                    iNameCounter = iNameCounter + 1
                End If

                If (Me.oPartList.Participants(partCounter).Userinfo IsNot Nothing) AndAlso (Me.oPartList.Participants(partCounter).Userinfo <> "") Then
                    iIDCounter = iIDCounter + 1
                End If

            End If

            partCounter = partCounter + 1
        Loop

        'Determines which column to display in dgv
        If iIDCounter > iNameCounter Then
            ' Ties go to the name column: with 3 kept participants having user info and 2 having a
            ' name, user data is shown; with 2 and 2, names are shown.
            Me.cboFieldDisplay.SelectedIndex = 1
        Else
            Me.cboFieldDisplay.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Clears all ten rows and then writes the current page. Rows are labelled 1 to 9, and a tenth
    ''' participant is labelled 0, which matches SetDevice mapping a response of 0 to row 9. A
    ''' shorter page fills only its own rows.
    ''' </summary>
    Private Sub ShowNewPage()

        ' With no pages the method returns before ClearPage, so the grid keeps whatever it showed
        ' before.
        If Me.oPagesList.Count = 0 Then

            Return

        End If

        'makes sure we dont try to show more than 10 parts for a page
        Dim iRow As Integer
        Dim iLastRow As Integer

        ' For a full page of ten the loop stops at row 8 and row 9 is written separately below
        ' with label 0; a page of 7 gives iLastRow 6 and rows labelled 1 to 7.
        If Me.oPagesList(Me.iCurrentPage).Count = 10 Then
            iLastRow = Me.oPagesList(Me.iCurrentPage).Count - 2
        Else
            iLastRow = Me.oPagesList(Me.iCurrentPage).Count - 1
        End If

        Me.ClearPage()

        For iRow = 0 To iLastRow

            Me.dgvRegistration.Rows(iRow).Cells(0).Value = iRow + 1
            Me.dgvRegistration.Rows(iRow).Cells(1).Value = Me.oPagesList(Me.iCurrentPage)(iRow).FirstName & " " & Me.oPagesList(Me.iCurrentPage)(iRow).LastName
            Me.dgvRegistration.Rows(iRow).Cells(2).Value = Me.oPagesList(Me.iCurrentPage)(iRow).Userinfo

            If (Me.oPagesList(Me.iCurrentPage)(iRow).AssignedDeviceID IsNot Nothing) AndAlso (Me.oPagesList(Me.iCurrentPage)(iRow).AssignedDeviceID <> "") Then
                Me.dgvRegistration.Rows(iRow).Cells(3).Value = Me.oPagesList(Me.iCurrentPage)(iRow).AssignedDeviceID
                'this is to highlight the row in the dgv if something is assigned there
                Me.dgvRegistration.Rows(iRow).Cells(0).Style.BackColor = Color.FromArgb(196, 217, 244)
                Me.dgvRegistration.Rows(iRow).Cells(1).Style.BackColor = Color.FromArgb(196, 217, 244)
                Me.dgvRegistration.Rows(iRow).Cells(2).Style.BackColor = Color.FromArgb(196, 217, 244)
                Me.dgvRegistration.Rows(iRow).Cells(3).Style.BackColor = Color.FromArgb(196, 217, 244)
                Me.dgvRegistration.Rows(iRow).Cells(0).Style.SelectionBackColor = Color.FromArgb(196, 217, 244)
                Me.dgvRegistration.Rows(iRow).Cells(1).Style.SelectionBackColor = Color.FromArgb(196, 217, 244)
                Me.dgvRegistration.Rows(iRow).Cells(2).Style.SelectionBackColor = Color.FromArgb(196, 217, 244)
                Me.dgvRegistration.Rows(iRow).Cells(3).Style.SelectionBackColor = Color.FromArgb(196, 217, 244)
            End If

        Next

        'sets the number 10 if the page is full
        If Me.oPagesList(Me.iCurrentPage).Count = 10 Then

            ' After the For loop, iRow is one past iLastRow, which is 9, so this
            ' writes the last grid row.
            Me.dgvRegistration.Rows(iRow).Cells(0).Value = 0
            Me.dgvRegistration.Rows(iRow).Cells(1).Value = Me.oPagesList(Me.iCurrentPage)(9).FirstName & " " & Me.oPagesList(Me.iCurrentPage)(9).LastName
            Me.dgvRegistration.Rows(iRow).Cells(2).Value = Me.oPagesList(Me.iCurrentPage)(9).Userinfo

            If (Me.oPagesList(Me.iCurrentPage)(9).AssignedDeviceID IsNot Nothing) AndAlso (Me.oPagesList(Me.iCurrentPage)(9).AssignedDeviceID <> "") Then
                Me.dgvRegistration.Rows(iRow).Cells(3).Value = Me.oPagesList(Me.iCurrentPage)(9).AssignedDeviceID
                'this is to highlight the row in the dgv if something is assigned there
                Me.dgvRegistration.Rows(9).Cells(0).Style.BackColor = Color.FromArgb(196, 217, 244)
                Me.dgvRegistration.Rows(9).Cells(1).Style.BackColor = Color.FromArgb(196, 217, 244)
                Me.dgvRegistration.Rows(9).Cells(2).Style.BackColor = Color.FromArgb(196, 217, 244)
                Me.dgvRegistration.Rows(9).Cells(3).Style.BackColor = Color.FromArgb(196, 217, 244)
                Me.dgvRegistration.Rows(iRow).Cells(0).Style.SelectionBackColor = Color.FromArgb(196, 217, 244)
                Me.dgvRegistration.Rows(iRow).Cells(1).Style.SelectionBackColor = Color.FromArgb(196, 217, 244)
                Me.dgvRegistration.Rows(iRow).Cells(2).Style.SelectionBackColor = Color.FromArgb(196, 217, 244)
                Me.dgvRegistration.Rows(iRow).Cells(3).Style.SelectionBackColor = Color.FromArgb(196, 217, 244)
            End If

        End If
        ' Runs row 0 through SetRowColor, so its colours and selection colours follow its device
        ' cell.
        Me.SetRowColor(0)
    End Sub

    ''' <summary>
    ''' Blanks the values and background colours of all ten rows regardless of page size, so nothing
    ''' from a longer page is left behind. Foreground colours are not touched.
    ''' </summary>
    Private Sub ClearPage()

        For iRow = 0 To 9

            Me.dgvRegistration.Rows(iRow).Cells(0).Value = ""
            Me.dgvRegistration.Rows(iRow).Cells(1).Value = ""
            Me.dgvRegistration.Rows(iRow).Cells(2).Value = ""
            Me.dgvRegistration.Rows(iRow).Cells(3).Value = ""
            'this is to unhighlight the rows
            Me.dgvRegistration.Rows(iRow).Cells(0).Style.BackColor = Color.White
            Me.dgvRegistration.Rows(iRow).Cells(1).Style.BackColor = Color.White
            Me.dgvRegistration.Rows(iRow).Cells(2).Style.BackColor = Color.White
            Me.dgvRegistration.Rows(iRow).Cells(3).Style.BackColor = Color.White
            Me.dgvRegistration.Rows(iRow).Cells(0).Style.SelectionBackColor = Color.White
            Me.dgvRegistration.Rows(iRow).Cells(1).Style.SelectionBackColor = Color.White
            Me.dgvRegistration.Rows(iRow).Cells(2).Style.SelectionBackColor = Color.White
            Me.dgvRegistration.Rows(iRow).Cells(3).Style.SelectionBackColor = Color.White

        Next

    End Sub

    Private Sub btnForward_Click(sender As Object, e As EventArgs) Handles btnForward.Click

        ChangePage(True)

    End Sub

    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click

        Me.ChangePage(False)

    End Sub

    ''' <summary>
    ''' Moves one page with wrap-around: forward from the last page goes to page 0, and back from
    ''' page 0 goes to the last page. With three pages, going back from page 0 lands on page 2.
    ''' </summary>
    Private Sub ChangePage(bMoveForward As Boolean)

        If bMoveForward Then

            If Me.oPagesList IsNot Nothing Then

                If (Me.iCurrentPage + 1) <= Me.oPagesList.Count - 1 Then
                    Me.iCurrentPage += 1
                Else
                    Me.iCurrentPage = 0
                End If

                Me.ShowNewPage()

            End If

        Else

            If Me.oPagesList IsNot Nothing Then

                If (Me.iCurrentPage - 1) >= 0 Then
                    Me.iCurrentPage -= 1
                Else
                    Me.iCurrentPage = Me.oPagesList.Count - 1
                End If

                Me.ShowNewPage()

            End If

        End If

    End Sub

    Private Sub btnPoll_Click(sender As Object, e As EventArgs) Handles btnPoll.Click

        Me.TogglePolling()

    End Sub

#Region "Polling Override Members"

    ''' <summary>
    ''' Reported to polling listeners; it defaults to numeric bullets and is only stored here.
    ''' </summary>
    Private _BulletStyle As TTBulletStyle = TTBulletStyle.NUMERIC
    Public Property BulletStyle() As TTBulletStyle Implements TTPollingObject.BulletStyle
        Get
            Return Me._BulletStyle
        End Get
        Set(ByVal Value As TTBulletStyle)
            Me._BulletStyle = Value
        End Set
    End Property

    Private _IsPolling As Boolean = False
    Public Property IsPolling() As Boolean Implements TTPollingObject.IsPolling
        Get
            Return Me._IsPolling
        End Get
        Set(ByVal Value As Boolean)
            Me._IsPolling = Value
        End Set
    End Property

    ''' <summary>
    ''' Switches registration polling on or off. Polling only starts when at least one page exists
    ''' and either simulation is on or a response source is present. While polling, the page-size
    ''' combo box is disabled, so a page-size change cannot rearrange the rows that responses map
    ''' to.
    ''' </summary>
    Private Sub TogglePolling()

        If Me.oPagesList IsNot Nothing AndAlso Me.oPagesList.Count > 0 Then
            If Me.IsPolling Then
                ' EndPolling is raised before IsPolling is cleared.
                RaiseEvent EndPolling()
                Me.IsPolling = False

                Me.lblRegistration.Text = My.Resources.Localization.RegistrationClosed
                Me.lblRegistration.Visible = False
                Me.lblRegistration.ForeColor = Color.Red
                Me.btnPoll.Image = My.Resources.Resources.poll4
                Me.cboParticipantsPerPage.Enabled = True

            Else
                If (Not Me._RS.UseSimulated) AndAlso (Not Me._RS.HasResponseSource) Then
                    TTMsgBox.ShowForm(My.Resources.Localization.NoResponseSources, MsgBoxStyle.OkOnly, "", Nothing, "OK")
                Else

                    RaiseEvent StartPolling(Me)
                    Me.IsPolling = True

                    Me.lblRegistration.Text = My.Resources.Localization.RegistrationOpen
                    Me.lblRegistration.Visible = True
                    Me.lblRegistration.ForeColor = Color.Green
                    Me.btnPoll.Image = My.Resources.Resources.pause
                    Me.cboParticipantsPerPage.Enabled = False
                End If
            End If
        Else
            ' TopMost is dropped while the message shows, so the message box is not hidden behind
            ' this form; it is set back to True afterwards whatever its earlier value.
            Me.TopMost = False
            TTMsgBox.ShowForm(My.Resources.Localization.LoadBeforeRegister,
                              MsgBoxStyle.OkOnly,
                              My.Application.Info.ProductName, Nothing, "OK")
            Me.TopMost = True
        End If
    End Sub

    ''' <summary>
    ''' Uses the same localized text as the open-registration label.
    ''' </summary>
    Public ReadOnly Property Title() As String Implements TTPollingObject.Title
        Get
            Return My.Resources.Localization.RegistrationOpen
        End Get
    End Property

    Public Sub Feedback(ByVal Source As String,
                        ByVal DeviceID As String,
                        ByVal Feedback As String) Implements TTPollingObject.Feedback
        'not used
    End Sub

    ''' <summary>
    ''' Called for each device response: records that a response arrived and passes the device and
    ''' its text to SetDevice.
    ''' </summary>
    Public Sub Response(ByVal Source As String,
                        ByVal DeviceID As String,
                        ByVal Response As String) Implements TTPollingObject.Response
        Me._hasPolled = True

        Me.SetDevice(DeviceID, Response)
    End Sub

#Region "Private Methods"
    ''' <summary>
    ''' Assigns the sending device to a row on the current page. Responses 1 to 9 select rows 0 to 8
    ''' and 0 selects row 9, matching the labels from ShowNewPage; for example "3" picks row 2. The
    ''' chosen participant gets the device ID, the device's old row is blanked in the grid, and the
    ''' new row shows the device and is highlighted.
    ''' </summary>
    Public Sub SetDevice(ByVal DeviceID As String, ByVal Response As String)

        'should force a page refresh each time someone new registers
        DeviceID = LTrimZeros(DeviceID)
        If IsNumeric(Response) Then
            Me.bIsDirty = True

            Dim iGridUpdateRowNum As Integer
            Dim iResponse As Integer
            ' IsNumeric also accepts values such as "3.5", which fail this parse and are ignored.
            If Not Integer.TryParse(Response, iResponse) Then
                Return
            End If

            If iResponse <> 0 Then
                iGridUpdateRowNum = iResponse - 1
            Else
                iGridUpdateRowNum = 9
            End If

            If iGridUpdateRowNum < 0 OrElse iGridUpdateRowNum >= Me.dgvRegistration.Rows.Count Then
                Return
            End If

            ' Drops responses that arrive before pages exist or that point past the end of a short
            ' page; with a page of 4, a response of 7 (row 6) is ignored.
            If Me.oPagesList Is Nothing OrElse Me.iCurrentPage < 0 OrElse Me.iCurrentPage >= Me.oPagesList.Count OrElse iGridUpdateRowNum >= Me.oPagesList(Me.iCurrentPage).Count Then
                Return
            End If

            ' Only rows that show a participant name are assigned. The device is given to the
            ' participant before UnsetRow runs and written to the new cell after it, so UnsetRow
            ' blanks the device's previous row and not the new one.
            If Me.dgvRegistration.Rows(iGridUpdateRowNum).Cells(1).Value IsNot Nothing AndAlso Me.dgvRegistration.Rows(iGridUpdateRowNum).Cells(1).Value <> "" Then
                Me.oPagesList(Me.iCurrentPage)(iGridUpdateRowNum).AssignDeviceID(Nothing)
                Me.oPagesList(Me.iCurrentPage)(iGridUpdateRowNum).AssignDeviceID(LTrimZeros(DeviceID))
                Me.UnsetRow(LTrimZeros(DeviceID))
                Me.dgvRegistration.Rows(iGridUpdateRowNum).Cells(3).Value = LTrimZeros(DeviceID)
                Me.SetRowColor(iGridUpdateRowNum)

            End If
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Turns pending AssignedDeviceID values into registrations on oPartList. When several
    ''' participants hold the same device, the one that comes last in Participants keeps it, because
    ''' each later one overwrites the earlier entry for that key. Each device's existing
    ''' registrations are removed before it is registered to its participant.
    ''' </summary>
    Public Sub ApplyRegistrations()
        Dim oPart As TTParticipant

        Dim oParts As New SortedList(Of String, TTParticipant)

        ' First, remove any duplicates in the registration list
        ' (if two participants are last registered to the same deviceID)
        For Each oPart In Me.oPartList.Participants
            If String.IsNullOrEmpty(oPart.AssignedDeviceID) = False Then
                oParts(oPart.AssignedDeviceID) = oPart
            End If
        Next

        ' Next, apply the information from the list, last participant wins
        For Each oPart In oParts.Values
            ' Clear any other assignments of this deviceID
            Me.oPartList.RemoveRegistrationsForDevice(oPart.AssignedDeviceID)

            ' Then register the device to this participant
            oPart.Register(oPart.AssignedDeviceID)
        Next
    End Sub

#Region "Unused Properties and Methods"

    ''' <summary>
    ''' Returns the one-based answer label as text, so index 0 gives "1".
    ''' </summary>
    Public ReadOnly Property Answer(ByVal Index As Integer) As String Implements TTPollingObject.Answer
        Get
            Return (Index + 1)
        End Get
    End Property

    ''' <summary>
    ''' Reports the page size, 5 or 10, as the number of possible answers.
    ''' </summary>
    Public ReadOnly Property AnswerCount() As Integer Implements TTPollingObject.AnswerCount
        Get
            Return _participantsPerPage
        End Get
    End Property

    ''' <summary>
    ''' Keeps the connection label current when the channel manager's devices change.
    ''' </summary>
    Private Sub oChannelManager_DevicesChanged() Handles oChannelManager.DevicesChanged
        Me.UpdateConnectionInfo()
    End Sub

    Public ReadOnly Property OverrideHTML() As String Implements TTPollingObject.OverrideHTML
        Get
            Return "" ' forces the use of automatic HTML
        End Get
    End Property


#Region "Unused Methods"
    Public Sub OnEndPolling() Implements TTPollingObject.OnEndPolling
        'Does Nothing
    End Sub
#End Region
#End Region

#End Region
#End Region

End Class
