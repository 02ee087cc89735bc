''' <summary>A window with one cell per participant of the session list; a cell turns coloured when its participant has responded.</summary>
Public Class frmResponseGrid
    Inherits Form

    ''' <summary>Whose settings the grid reads: the showbar's (TP...) or the Anywhere bar's (TPAW...).</summary>
    Public Enum TTSettingsType
        ''' <summary>
        ''' Any value other than ShowBar makes UpdateSettings read the TPAW font size; in this class
        ''' the value only chooses between the two font sizes.
        ''' </summary>
        ShowBar
        frmResponseGrid
    End Enum

    ''' <summary>
    ''' A responded cell gets this dark green fill with white text, and a waiting cell gets light
    ''' grey with black text (see ShowCell).
    ''' </summary>
    Private Shared ReadOnly RespondedColor As Color = Color.FromArgb(0, 128, 64)
    Private Shared ReadOnly WaitingColor As Color = Color.Gainsboro

    Private ReadOnly _settings As iTTGridSettings
    Private ReadOnly _settingsType As TTSettingsType
    Private ReadOnly pnlCells As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoScroll = True, .BackColor = Color.White}
    Private ReadOnly _cells As New List(Of Label)
    ''' <summary>
    ''' Maps a participant's Key to the response text given. It is only cleared by Clear, so
    ''' LoadParticipants keeps earlier marks, matched again by Key.
    ''' </summary>
    Private ReadOnly _responses As New Dictionary(Of Integer, String)
    ''' <summary>
    ''' The defaults show names in every cell until SetDisplayType or ResponseGridType change them.
    ''' </summary>
    Private _displayType As iTTGridSettings.eCellText = iTTGridSettings.eCellText.Name
    Private _gridType As TTQuestion.TTResponseGrid = TTQuestion.TTResponseGrid.TABLE

    Public Sub New(ByVal settings As iTTGridSettings, ByVal settingsType As TTSettingsType)
        _settings = settings
        _settingsType = settingsType
        FormBorderStyle = FormBorderStyle.SizableToolWindow
        ShowInTaskbar = False
        TopMost = True
        Size = New Size(520, 360)
        ' The panel must be added before UpdateSettings, because RefreshCells sizes the cells from
        ' pnlCells.Font.
        Controls.Add(pnlCells)
        UpdateSettings()
        SetFormText()
    End Sub

    ''' <summary>TABLE shows every participant, RESPONSE only those who responded, NONRESPONSE only those who have not, NONE no one.</summary>
    Public Property ResponseGridType As TTQuestion.TTResponseGrid
        Get
            Return _gridType
        End Get
        Set(value As TTQuestion.TTResponseGrid)
            _gridType = value
            ' Changing the grid type re-runs ShowCell on every cell, so visibility follows the new
            ' rule at once.
            RefreshCells()
        End Set
    End Property

    ''' <summary>One cell per participant of the list, in list order; responses already marked stay marked.</summary>
    Public Sub LoadParticipants(ByVal participants As TTParticipantList)
        pnlCells.SuspendLayout()
        ' The old labels are taken off the panel before they are disposed, and layout stays
        ' suspended until every new cell is added.
        pnlCells.Controls.Clear()
        For Each cell As Label In _cells
            cell.Dispose()
        Next
        _cells.Clear()
        If participants IsNot Nothing Then
            For Each oParticipant As TTParticipant In participants.Participants
                Dim cell As New Label With {.Tag = oParticipant, .TextAlign = ContentAlignment.MiddleCenter, .AutoEllipsis = True, .Margin = New Padding(2), .BorderStyle = BorderStyle.FixedSingle}
                _cells.Add(cell)
                pnlCells.Controls.Add(cell)
            Next
        End If
        ' RefreshCells sizes the new cells, colours them from _responses and updates the title
        ' count.
        RefreshCells()
        pnlCells.ResumeLayout()
    End Sub

    ''' <summary>Marks the participant with this key as responded with the response given, or as not responded when it is Nothing.</summary>
    Public Sub Toggle(ByVal key As Integer, Optional ByVal response As String = Nothing)
        ' Responses may be reported off the UI thread, so the call is posted to the form's thread
        ' and returns without waiting.
        If InvokeRequired Then
            BeginInvoke(New Action(Of Integer, String)(AddressOf Toggle), key, response)
            Return
        End If
        If response Is Nothing Then
            ' Removing a key that was never marked does nothing.
            _responses.Remove(key)
        Else
            _responses(key) = response
        End If
        ' Every cell whose participant has this key is redrawn, not just the first one.
        For i As Integer = 0 To _cells.Count - 1
            If CType(_cells(i).Tag, TTParticipant).Key = key Then ShowCell(i)
        Next
        SetFormText()
    End Sub

    ''' <summary>Every participant back to not responded (a new poll).</summary>
    Public Sub Clear()
        _responses.Clear()
        RefreshCells()
    End Sub

    Public Sub SetDisplayType(ByVal displayType As iTTGridSettings.eCellText)
        _displayType = displayType
        RefreshCells()
    End Sub

    ''' <summary>Takes the font size of the bar's settings again.</summary>
    Public Sub UpdateSettings()
        ' A size of zero or less keeps the panel's current font.
        Dim size As Integer = If(_settingsType = TTSettingsType.ShowBar, _settings.TPFontSize, _settings.TPAWFontSize)
        If size > 0 Then pnlCells.Font = New Font(Font.FontFamily, size)
        RefreshCells()
    End Sub

    Public Sub SetFormText()
        ' Only cells with a matching key are counted. With 10 cells, 3 of them marked, and one
        ' more marked key not in the list, the title reads "3 of 10 responded".
        Text = String.Format("Response Grid - {0} of {1} responded", _cells.Where(Function(c) _responses.ContainsKey(CType(c.Tag, TTParticipant).Key)).Count, _cells.Count)
    End Sub

    Private Sub RefreshCells()
        Dim lineHeight As Integer = pnlCells.Font.Height
        ' Name, DeviceId and Number need one line of text; the other three display types need two.
        Dim lines As Integer = If(_displayType = iTTGridSettings.eCellText.Name OrElse _displayType = iTTGridSettings.eCellText.DeviceId OrElse _displayType = iTTGridSettings.eCellText.Number, 1, 2)
        For i As Integer = 0 To _cells.Count - 1
            ' Each cell is 8 line-heights wide. With a font height of 16 and two lines, a cell is
            ' 128 by 40.
            _cells(i).Size = New Size(lineHeight * 8, lineHeight * lines + 8)
            ShowCell(i)
        Next
        SetFormText()
    End Sub

    Private Sub ShowCell(ByVal index As Integer)
        Dim cell As Label = _cells(index)
        Dim oParticipant As TTParticipant = CType(cell.Tag, TTParticipant)
        Dim responded As Boolean = _responses.ContainsKey(oParticipant.Key)
        cell.BackColor = If(responded, RespondedColor, WaitingColor)
        cell.ForeColor = If(responded, Color.White, Color.Black)
        Select Case _displayType
            Case iTTGridSettings.eCellText.DeviceId
                cell.Text = oParticipant.FormatedDeviceID
            Case iTTGridSettings.eCellText.NameAndDeviceId
                cell.Text = oParticipant.DisplayName & vbCrLf & oParticipant.FormatedDeviceID
            Case iTTGridSettings.eCellText.Number
                cell.Text = CStr(index + 1)
            ' Both types show the stored response text under the name; the grid does not
            ' distinguish correct responses itself.
            Case iTTGridSettings.eCellText.AllResponses, iTTGridSettings.eCellText.CorrectResponses
                cell.Text = oParticipant.DisplayName & vbCrLf & If(responded, _responses(oParticipant.Key), "")
            Case Else
                cell.Text = oParticipant.DisplayName
        End Select
        ' A FlowLayoutPanel skips hidden controls, so the visible cells close up in list order.
        Select Case _gridType
            Case TTQuestion.TTResponseGrid.RESPONSE
                cell.Visible = responded
            Case TTQuestion.TTResponseGrid.NONRESPONSE
                cell.Visible = Not responded
            Case TTQuestion.TTResponseGrid.NONE
                cell.Visible = False
            Case Else
                cell.Visible = True
        End Select
    End Sub

End Class
