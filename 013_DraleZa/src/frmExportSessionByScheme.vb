' Lets the user pick an export scheme for one session of a course and writes that session's
' results to a file they choose. On load it fills the scheme combo and preselects the scheme whose
' Id equals DefaultSchemeGuid. The Export button runs ExportSession, which asks for a path, builds
' the whole output in the shared _exportString buffer, then writes it in one step.
' Column-described schemes go through AddHeaders and AddParticipantRows, which format each cell by
' column type and wrap it in the scheme's qualifier and delimiter. Two hard-coded scheme Ids go
' either to a DataWise layout built on the same column code or to a copy of the saved session, and
' the dialog returns OK only after the file is written.
Imports Lorvonia.TTCore.TTImport
Imports Turning.Repository
Imports Lorvonia.TTSessionLibrary
Imports System.Text
Imports CYVIRO

Public Class frmExportSessionByScheme

    Private _course As TTCourse
    Private _sessionMetaData As TTSessionMetaData
    ''' <summary>
    ''' Full session with its questions and responses, loaded by GetSession only when a scheme needs
    ''' it; AddQuestionResponseHeaders and HandleQuestionResponseColumns read it and assume it is
    ''' already loaded.
    ''' </summary>
    Private _session As TTSession
    ''' <summary>
    ''' Read before load to preselect a scheme, and overwritten on each combo change, so after the
    ''' dialog closes it holds the Id of the last scheme chosen.
    ''' </summary>
    Private _defaultSchemeGuid As String
    Private _selectedScheme As TTExportScheme
    ''' <summary>
    ''' Output buffer shared by all builder methods; header, rows and any preamble are appended in
    ''' call order and written as one string by WriteExportFile.
    ''' </summary>
    Private _exportString As StringBuilder
    ''' <summary>
    ''' Set by the field lookups whenever a row is dropped for a missing required value;
    ''' AddParticipantRows uses it to pick its message and WriteExportFile uses it to warn after
    ''' writing.
    ''' </summary>
    Private _participantSkipped As Boolean = False
    ''' <summary>
    ''' When not Nothing, BuildParticipantRow appends it after the last cell of every participant
    ''' row; only the DataWise export sets it.
    ''' </summary>
    Private _lineDelimiter As String = Nothing
    ''' <summary>
    ''' Remembers which scheme object already had the DataWise columns added, so repeated exports in
    ''' one dialog do not add them twice.
    ''' </summary>
    Private _datawiseScheme As TTExportScheme = Nothing

    ''' <summary>
    ''' Format patterns that drop trailing zeros: 66.6667 becomes "66.67" with two decimals, and 70
    ''' becomes "70".
    ''' </summary>
    Private Const DOUBLE_FORMAT_TWO_DECIMALS As String = "0.##"
    Private Const DOUBLE_FORMAT_FOUR_DECIMALS As String = "0.####"

#Region "Properties"

    Public Property Course() As TTCourse
        Get
            Return Me._course
        End Get
        Set(ByVal value As TTCourse)
            Me._course = value
        End Set
    End Property

    Public Property SessionMetaData() As TTSessionMetaData
        Get
            Return Me._sessionMetaData
        End Get
        Set(ByVal value As TTSessionMetaData)
            Me._sessionMetaData = value
        End Set
    End Property

    Public Property DefaultSchemeGuid() As String
        Get
            Return Me._defaultSchemeGuid
        End Get
        Set(ByVal value As String)
            Me._defaultSchemeGuid = value
        End Set
    End Property

#End Region

#Region "Main"

    Private Sub frmExportSessionByScheme_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Needs SessionMetaData set by the caller before the form is shown.
        Me.lblSessionName.Text = _sessionMetaData.Name
        GetExportSchemes()
    End Sub

    Private Sub GetExportSchemes()
        Dim schemeList As New TTSchemeList
        ' Only export schemes are loaded, so every combo item can be cast to TTExportScheme.
        schemeList.LoadSchemes(TTSchemeList.eSchemeLoadType.ExportsOnly)

        cboExportScheme.Items.Clear()

        For Each scheme As TTExportScheme In schemeList.ExportSchemes
            cboExportScheme.Items.Add(scheme)
            If scheme.Id = _defaultSchemeGuid Then
                ' Setting SelectedItem raises SelectedIndexChanged, which fills _selectedScheme
                ' before any export can run.
                cboExportScheme.SelectedItem = scheme
            End If
        Next

        'Just in case the default is not found - though it should be
        If IsNothing(cboExportScheme.SelectedItem) AndAlso cboExportScheme.Items.Count > 0 Then
            cboExportScheme.SelectedIndex = 0
        End If
        If cboExportScheme.Items.Count = 0 Then
            ' With no schemes, disabling Export keeps ExportSession from running with no
            ' _selectedScheme.
            btnExport.Enabled = False
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub cboExportScheme_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboExportScheme.SelectedIndexChanged
        ' Each selection change moves both the scheme used for export and the Id reported back
        ' through DefaultSchemeGuid.
        _selectedScheme = CType(cboExportScheme.SelectedItem, TTExportScheme)
        _defaultSchemeGuid = _selectedScheme.Id
    End Sub

    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        ExportSession()
    End Sub

    ''' <summary>
    ''' Turns a session name into a file-name stem: lower case, spaces to hyphens, only letters,
    ''' digits, backslash and hyphen kept, cut to 49 characters past 50, and leading or trailing
    ''' hyphens and dots trimmed. Example: "My  Quiz 1" becomes "my--quiz-1", then "my-quiz-1" after
    ''' the loop.
    ''' </summary>
    Private Function MakeFileName(ByVal fileName As String) As String
        Dim result As String = fileName.Trim
        result = result.Replace(" ", "-").ToLower
        If result.IndexOf("--") > 1 Then
            ' Repeats because a single Replace of "---" leaves "--"; the loop stops once no
            ' doubled hyphen is left.
            Do Until result.IndexOf("--") = -1
                result = result.Replace("--", "-")
            Loop
        End If
        result = System.Text.RegularExpressions.Regex.Replace(result, "[^a-z0-9\\-]", "")
        If result.Length > 50 Then
            result = result.Substring(0, 49)
        End If
        Dim removeChars() As Char = {CChar("-"), CChar(".")}
        result = result.TrimStart(removeChars)
        result = result.TrimEnd(removeChars)
        Return result
    End Function

#End Region

#Region "Exports"

#Region "exports generic"

    Private Sub ExportSession()
        ' The path is asked for first, so cancelling the dialog builds nothing.
        Dim exportFileName As String = DisplayFileSavePrompt()
        If String.IsNullOrEmpty(exportFileName) Then
            Exit Sub
        End If

        ' A fresh buffer, and no line ending left from a failed attempt, for each attempt. The
        ' export is built fully in memory and written only once every step succeeded, so a failed
        ' step leaves no file.
        _exportString = New StringBuilder("")
        _lineDelimiter = Nothing

        'Do we have a scheme file? If so, process
        If Not _selectedScheme.Hardcoded Then
            If Not HandleSchemeFileExport() Then
                Exit Sub
            End If
        Else 'Must be a hard-coded format
            If Not HandleHardcodedExport() Then
                Exit Sub
            End If
        End If

        'If we get this far, then we're ready to write
        If Not WriteExportFile(exportFileName) Then
            Exit Sub
        End If

        ' Every failure path above exits with the dialog still open, so the user can choose
        ' another scheme or path and retry; only a written file closes it with OK.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Function HandleSchemeFileExport() As Boolean
        ' A session is loaded only when the scheme says it needs one, since question response
        ' columns read it.
        If _selectedScheme.RequiresSession Then
            If Not GetSession() Then
                Return False
            End If
        End If

        If Not AddHeaders() Then
            Return False
        End If

        If Not AddParticipantRows() Then
            Return False
        End If

        Return True
    End Function

    Private Function HandleHardcodedExport() As Boolean
        ' Two fixed scheme Ids pick a layout: the first goes to the DataWise export and the second
        ' to the session copy. Any other hard-coded Id returns False, so nothing is written.
        Select Case _selectedScheme.Id
            Case "C9677E09AD72445497B62C96451B33FC"
                Return HandleDatawiseExport()
            Case "8706488D383342CA8F2D9F3ECCB514CD"
                Return HandleDraleZaXMLExport()
        End Select
        Return False
    End Function

    Private Function DisplayFileSavePrompt() As String
        Dim FileSaver As New SaveFileDialog
        FileSaver.Filter = DisplayString(My.Resources.Localization.GenericFileFilter, _selectedScheme.Name, _selectedScheme.Extension)
        FileSaver.FilterIndex = 0
        ' Suggested name is the cleaned session name plus the current short date and time, with
        ' "/" and ":" turned into "-" because Windows file names cannot contain those characters.
        FileSaver.FileName = System.IO.Path.Combine(FileSaver.InitialDirectory, MakeFileName(Me._sessionMetaData.Name) & " " & Now.ToShortDateString.Replace("/", "-") & " " & Now.ToShortTimeString().Replace(":", "-"))

        If FileSaver.ShowDialog = Windows.Forms.DialogResult.OK Then
            Return FileSaver.FileName
        Else
            Return Nothing
        End If
    End Function

    Private Function WriteExportFile(ByVal fileName As String) As Boolean
        Try
            ' StreamWriter with a path replaces any existing file; the buffer goes out in one
            ' Write call.
            Using sw As IO.StreamWriter = New IO.StreamWriter(fileName)
                sw.Write(_exportString.ToString)
            End Using
        Catch ex As Exception
            ' A write failure shows an error and returns False, so ExportSession leaves the dialog
            ' open.
            TTMsgBox.ShowForm(My.Resources.Localization.ErrorWhileExporting, MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")
            Return False
        End Try

        If _participantSkipped Then
            ' The file is still written; this only warns that some rows were left out for missing
            ' data.
            TTMsgBox.ShowForm(My.Resources.Localization.Export_MissingParticipantData, MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")
        End If

        Return True
    End Function

    ''' <summary>
    ''' Writes the single header line. Join columns add their text with no qualifier or delimiter,
    ''' question response columns expand to one cell per question, and any other column gets a
    ''' constant or the session name. Returns True in every case.
    ''' </summary>
    Private Function AddHeaders() As Boolean
        Dim headerColumns As List(Of TTSchemeColumn) = _selectedScheme.HeaderColumns
        Dim column As TTSchemeColumn
        Dim columnValue As String
        Dim num As Integer
        Dim previousIsJoin As Boolean = False
        Dim nextIsJoin As Boolean = False
        Dim needsQualifier As Boolean = False
        columnValue = Nothing

        For num = 0 To headerColumns.Count - 1
            column = headerColumns.Item(num)
            If column.Type = TTSchemeColumn.eColumnType.Join Then
                _exportString.Append(column.Value)
            ElseIf column.Type = TTSchemeColumn.eColumnType.QuestionResponses Then
                ' The expanded block separates its own cells; the delimiter here only follows the
                ' block when more columns come after it.
                AddQuestionResponseHeaders(column.Value)
                If Not String.IsNullOrEmpty(_selectedScheme.Delimiter) AndAlso num < headerColumns.Count - 1 Then
                    _exportString.Append(_selectedScheme.Delimiter)
                End If
            Else
                previousIsJoin = False
                If num > 0 Then
                    ' A neighbouring Join column fuses cells into one field: the opening qualifier
                    ' goes only before the first fused cell and the closing one only after the
                    ' last. With qualifier " and a Join of "-", columns A and B give "A-B" inside
                    ' one pair of quotes.
                    previousIsJoin = (headerColumns.Item(num - 1).Type = TTSchemeColumn.eColumnType.Join)
                End If
                nextIsJoin = False
                If num < headerColumns.Count - 1 Then
                    nextIsJoin = (headerColumns.Item(num + 1).Type = TTSchemeColumn.eColumnType.Join)
                End If
                Select Case column.Type
                    Case TTSchemeColumn.eColumnType.ConstantString
                        columnValue = column.Value
                    Case TTSchemeColumn.eColumnType.SessionName
                        columnValue = _sessionMetaData.Name
                End Select
                needsQualifier = IsQualifierNeeded(columnValue, previousIsJoin, nextIsJoin)
                If needsQualifier AndAlso Not previousIsJoin Then
                    _exportString.Append(_selectedScheme.Qualifier)
                End If
                _exportString.Append(columnValue)
                If needsQualifier AndAlso Not nextIsJoin Then
                    _exportString.Append(_selectedScheme.Qualifier)
                End If
                ' No delimiter goes before a Join, because the join text itself sits between the
                ' two cells.
                If Not String.IsNullOrEmpty(_selectedScheme.Delimiter) AndAlso num < headerColumns.Count - 1 AndAlso Not nextIsJoin Then
                    _exportString.Append(_selectedScheme.Delimiter)
                End If
            End If
        Next

        ' Length counts the whole buffer, so when the DataWise test ID lines come first the line
        ' break is added even if no header cell was written.
        If _exportString.Length > 0 Then
            _exportString.Append(ControlChars.NewLine)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Returns False when the scheme has no qualifier and True when qualifiers are mandatory or a
    ''' Join column is adjacent. Otherwise it returns True only if the value contains the delimiter,
    ''' ignoring case, so with "," "Smith, J" is quoted and "Smith" is not.
    ''' </summary>
    Private Function IsQualifierNeeded(ByVal value As String, ByVal isPreviousJoin As Boolean, ByVal isNextJoin As Boolean) As Object
        'if no qualifier is defined then unnecessary if there is no delimiter
        If String.IsNullOrEmpty(_selectedScheme.Qualifier) Then
            Return False
        End If

        If Not _selectedScheme.IsQualifierOptional OrElse (isPreviousJoin OrElse isNextJoin) Then
            Return True
        End If

        Return value.ToUpper.Contains(_selectedScheme.Delimiter.ToUpper)
    End Function

    ''' <summary>
    ''' Adds one line per exportable grade entry, participants from the master list first in list
    ''' order, then grade entries with no participant ID. It returns False and shows a message when
    ''' no row was produced, which stops ExportSession before writing.
    ''' </summary>
    Private Function AddParticipantRows(Optional lineDelimiter As String = Nothing) As Boolean
        Dim columns As List(Of TTSchemeColumn) = _selectedScheme.Columns
        Dim gradeEntry As TTGradeEntry = Nothing
        Dim row As String
        Dim rowCount As Integer = 0

#Region "ExportParticipantsFirst"

        For Each participant As TTParticipant In _course.MasterList.Participants
            ' GradeEntry is looked up by participant ID here; an empty row from
            ' BuildParticipantRow (no entry, inactive or missing field) is skipped and not
            ' counted.
            row = BuildParticipantRow(_sessionMetaData.GradeEntry(participant.ID), columns)
            If Not String.IsNullOrEmpty(row) Then
                _exportString.AppendLine(row)
                rowCount += 1
            End If
        Next

        'Now the rest of the listed responses - these will not have participants, except those
        'participants that have been deleted
        For idx As Integer = 0 To _sessionMetaData.GradeEntryCount - 1
            gradeEntry = _sessionMetaData.GradeEntry(idx)
            ' Entries with a participant ID were handled by the loop above, so only those without
            ' one are added here, which avoids duplicate rows.
            If String.IsNullOrEmpty(gradeEntry.ParticipantID) Then
                row = BuildParticipantRow(gradeEntry, columns)
                If Not String.IsNullOrEmpty(row) Then
                    _exportString.AppendLine(row)
                    rowCount += 1
                End If
            End If
        Next

#End Region

        If rowCount = 0 Then
            ' The message tells apart rows dropped for missing required fields from a session that
            ' had no rows at all.
            If _participantSkipped Then
                TTMsgBox.ShowForm(My.Resources.Localization.Export_NoValidParticipants, MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")
            Else
                TTMsgBox.ShowForm(My.Resources.Localization.Export_NoParticipants, MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")
            End If
            Return False
        End If
        Return True
    End Function

    Private Function BuildParticipantRow(ByVal gradeEntry As TTGradeEntry, ByVal columns As List(Of TTSchemeColumn)) As String
        ' An empty string tells the caller to skip the row: no grade entry, an entry without a
        ' score when only active participants are wanted, or a required field missing below.
        If IsNothing(gradeEntry) OrElse (_selectedScheme.ActiveParticipantsOnly AndAlso Not gradeEntry.HasScore) Then
            Return ""
        End If

        Dim row As New StringBuilder("")
        Dim column As TTSchemeColumn
        Dim lColVal As String = Nothing
        Dim previousIsJoin As Boolean = False
        Dim nextIsJoin As Boolean = False
        Dim responseTotal As Double = gradeEntry.Total
        Dim percentageCorrect As Double = 0
        Dim needsQualifier As Boolean = False
        'getting percentage correct
        If _sessionMetaData.TotalPoints <> 0 Then
            ' Fraction of the session's points, 0 to 1; with Total 7 of 10 points it is 0.7, and
            ' it stays 0 when the session has no points so nothing is divided by zero.
            percentageCorrect = responseTotal / _sessionMetaData.TotalPoints
        End If

        For num As Integer = 0 To columns.Count - 1
            column = columns.Item(num)
            If column.Type = TTSchemeColumn.eColumnType.Join Then
                row.Append(column.Value)
            ElseIf column.Type = TTSchemeColumn.eColumnType.QuestionResponses Then
                ' Writes one cell per session question, in the same order as
                ' AddQuestionResponseHeaders, so row cells line up with the header cells.
                HandleQuestionResponseColumns(gradeEntry, row)
                If Not String.IsNullOrEmpty(_selectedScheme.Delimiter) AndAlso num < columns.Count - 1 Then
                    row.Append(_selectedScheme.Delimiter)
                End If
            Else
                previousIsJoin = False
                If num > 0 Then
                    previousIsJoin = (columns.Item(num - 1).Type = TTSchemeColumn.eColumnType.Join)
                End If
                nextIsJoin = False
                If num < columns.Count - 1 Then
                    nextIsJoin = (columns.Item(num + 1).Type = TTSchemeColumn.eColumnType.Join)
                End If

                Select Case column.Type
                    Case TTSchemeColumn.eColumnType.BuiltInParticipantField
                        If Not GetBuiltInParticipantField(column, gradeEntry, lColVal) Then
                            ' A required field that is missing drops the whole row, not just the
                            ' cell.
                            Return ""
                        End If
                    Case TTSchemeColumn.eColumnType.ConstantString
                        lColVal = column.Value
                    Case TTSchemeColumn.eColumnType.CustomParticipantField
                        If Not HandleCustomParticipantField(column, gradeEntry, lColVal) Then
                            Return ""
                        End If
                    Case TTSchemeColumn.eColumnType.TotalPointsEarned
                        lColVal = Format(responseTotal, DOUBLE_FORMAT_FOUR_DECIMALS)
                    Case TTSchemeColumn.eColumnType.Percentage_PointsEarned_MaxPoints
                        ' Shown on a 0 to 100 scale: 0.7 gives "70", or "70%" when the column
                        ' value is "%".
                        lColVal = Format(percentageCorrect * 100, DOUBLE_FORMAT_TWO_DECIMALS)
                        If column.Value = "%" Then
                            lColVal += "%"
                        End If
                    Case TTSchemeColumn.eColumnType.PerformanceScaleValue
                        ' The performance scale lookup receives the same 0 to 100 percentage.
                        lColVal = _course.GetPerformance(percentageCorrect * 100)
                    Case TTSchemeColumn.eColumnType.TotalPointsPossible
                        lColVal = Format(_sessionMetaData.TotalPoints, DOUBLE_FORMAT_FOUR_DECIMALS)
                End Select

                'all of this is for the qualifier, whether or not it's even needed
                needsQualifier = IsQualifierNeeded(lColVal, previousIsJoin, nextIsJoin)
                If needsQualifier AndAlso Not previousIsJoin Then
                    row.Append(_selectedScheme.Qualifier)
                End If
                row.Append(lColVal)
                If needsQualifier AndAlso Not nextIsJoin Then
                    row.Append(_selectedScheme.Qualifier)
                End If

                'if there's another column, and delimiter is required, add it here
                If Not String.IsNullOrEmpty(_selectedScheme.Delimiter) AndAlso num < columns.Count - 1 AndAlso Not nextIsJoin Then
                    row.Append(_selectedScheme.Delimiter)
                End If
            End If
        Next

        'a line delimiter is a delimiter that is appended to the end of each line [column of columns]
        If Not IsNothing(_lineDelimiter) Then
            row.Append(_lineDelimiter)
        End If

        Return row.ToString
    End Function

    ''' <summary>
    ''' Reads the participant's value for the custom header named by the column. A missing
    ''' participant or empty value gives an empty cell, or returns False to drop the row when the
    ''' scheme requires every field.
    ''' </summary>
    Private Function HandleCustomParticipantField(ByVal column As TTSchemeColumn, ByVal gradeEntry As TTGradeEntry, ByRef result As String) As Boolean
        Dim participant As TTParticipant = _course.FindParticipant(gradeEntry.ParticipantID)
        Dim customHeader As String = Nothing
        Dim customColumnValue As New StringBuilder
        result = ""

        'If we got a header value, it could still be nothing or empty, so need to check column is in participant object first
        If Not IsNothing(participant) Then
            customHeader = participant.Header(column.Value)
        End If
        If Not String.IsNullOrEmpty(customHeader) Then
            result = customHeader
        Else
            If _selectedScheme.AllExportFieldsRequired Then
                _participantSkipped = True
                Return False
            End If
        End If

        Return True
    End Function

    Private Function GetBuiltInParticipantField(ByVal column As TTSchemeColumn, ByVal gradeEntry As TTGradeEntry, ByRef result As String) As Boolean
        Dim participant As TTParticipant = _course.FindParticipant(gradeEntry.ParticipantID)
        result = ""
        ' The column value holds the participant field code as text, so it is converted to a
        ' number before matching the enum.
        Select Case CInt(column.Value)
            Case TTSchemeColumn.eParticipantField.DeviceId
                ' Device IDs come from the grade entry, so they are exported even for entries that
                ' have no participant.
                result = gradeEntry.AssignedDevice
            Case TTSchemeColumn.eParticipantField.PaddedDeviceId
                ' Left-padded to six characters with zeros: "1A2" becomes "0001A2"; longer IDs are
                ' left unchanged.
                result = gradeEntry.AssignedDevice.PadLeft(6, "0"c)
            Case TTSchemeColumn.eParticipantField.FirstName
                'need to handle the case where there is no valid participant
                If Not IsNothing(participant) AndAlso Not String.IsNullOrEmpty(participant.FirstName) Then
                    result = participant.FirstName
                Else
                    If _selectedScheme.AllExportFieldsRequired Then
                        _participantSkipped = True
                        Return False
                    End If
                End If
            Case TTSchemeColumn.eParticipantField.LastName
                If Not IsNothing(participant) AndAlso Not String.IsNullOrEmpty(participant.LastName) Then
                    result = participant.LastName
                Else
                    If _selectedScheme.AllExportFieldsRequired Then
                        _participantSkipped = True
                        Return False
                    End If
                End If
            Case TTSchemeColumn.eParticipantField.UserId
                If Not IsNothing(participant) AndAlso Not String.IsNullOrEmpty(participant.Userinfo) Then
                    result = participant.Userinfo
                Else
                    If _selectedScheme.AllExportFieldsRequired Then
                        _participantSkipped = True
                        Return False
                    End If
                End If
            Case TTSchemeColumn.eParticipantField.VotingWeight
                ' Voting weight counts as present only when the course master list has a
                ' "votingweight" header, not just when the participant has a value.
                If Not IsNothing(participant) AndAlso Not IsNothing(_course.MasterList.Header("votingweight")) Then
                    result = Format(participant.VotingWeight, DOUBLE_FORMAT_FOUR_DECIMALS)
                Else
                    If _selectedScheme.AllExportFieldsRequired Then
                        _participantSkipped = True
                        Return False
                    End If
                End If
            Case TTSchemeColumn.eParticipantField.InitialPoints
                ' Initial points likewise need an "initialpoints" header in the master list.
                If Not IsNothing(participant) AndAlso Not IsNothing(_course.MasterList.Header("initialpoints")) Then
                    result = Format(participant.InitialPoints, DOUBLE_FORMAT_FOUR_DECIMALS)
                Else
                    If _selectedScheme.AllExportFieldsRequired Then
                        _participantSkipped = True
                        Return False
                    End If
                End If
            Case TTSchemeColumn.eParticipantField.CombinedName
                If Not IsNothing(participant) Then
                    Dim combinedName As String = GetCombinedName(participant)
                    If Not String.IsNullOrEmpty(combinedName) Then
                        result = combinedName
                    Else
                        ' Unlike the other fields, a found participant with no first or last name
                        ' drops the row even when the scheme does not require every field.
                        _participantSkipped = True
                        Return False
                    End If
                Else
                    If _selectedScheme.AllExportFieldsRequired Then
                        _participantSkipped = True
                        Return False
                    End If
                End If
        End Select

        Return True
    End Function

    ''' <summary>
    ''' Writes one header cell per session question, filling [TTIndex] with the 1-based question
    ''' number and [TTQuestionText] with the question text: "Q[TTIndex]" over three questions gives
    ''' Q1, Q2, Q3. Delimiters go only between these cells; the caller adds the one after the block.
    ''' </summary>
    Private Sub AddQuestionResponseHeaders(ByVal headerVal As String)
        Dim num As Integer
        Dim colVal As String = Nothing
        Dim needsQualifier As Boolean = False

        For num = 0 To _session.QuestionCount - 1
            colVal = headerVal.Replace("[TTIndex]", CStr(num + 1)).Replace("[TTQuestionText]", _session.Question(num).Text)
            needsQualifier = IsQualifierNeeded(colVal, False, False)
            If needsQualifier Then
                _exportString.Append(_selectedScheme.Qualifier)
            End If
            _exportString.Append(colVal)
            If needsQualifier Then
                _exportString.Append(_selectedScheme.Qualifier)
            End If
            If num < _session.QuestionCount - 1 AndAlso Not String.IsNullOrEmpty(_selectedScheme.Delimiter) Then
                _exportString.Append(_selectedScheme.Delimiter)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Loads the full session for the selected metadata, returning False with a message for manual
    ''' sessions or when the course has no session stored under the repository GUID.
    ''' </summary>
    Private Function GetSession() As Boolean
        _session = Nothing

        ' Manual sessions are refused before any lookup.
        If _sessionMetaData.IsManual Then
            TTMsgBox.ShowForm(My.Resources.Localization.Export_NoValidSession, MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")
            Return False
        End If

        Dim sessionInfo As TTSessionInfo = _course.Info.Session(_sessionMetaData.RepositoryGUID)
        If Not IsNothing(sessionInfo) Then
            _session = sessionInfo.Session
        End If

        If IsNothing(_session) Then
            TTMsgBox.ShowForm(My.Resources.Localization.Export_NoValidSession, MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Builds "Last, First" when both names exist, or just the one present, so "Doe" and "Jane"
    ''' give "Doe, Jane". It returns an empty string, never Nothing, when both are empty, which
    ''' GetBuiltInParticipantField treats as missing.
    ''' </summary>
    Private Function GetCombinedName(ByVal participant As TTParticipant) As String
        Dim retVal As String = Nothing

        If Not (String.IsNullOrEmpty(participant.LastName)) Then
            retVal = participant.LastName
        End If

        If Not (String.IsNullOrEmpty(participant.FirstName)) Then
            If Not IsNothing(retVal) Then
                retVal = retVal & ", " & participant.FirstName
            Else
                retVal = participant.FirstName
            End If
        End If

        If IsNothing(retVal) Then
            retVal = ""
        End If

        Return retVal
    End Function

    Private Sub HandleQuestionResponseColumns(ByVal gradeEntry As TTGradeEntry, ByRef row As StringBuilder)
        Dim questionResponse As TTResponse = Nothing
        Dim colVal As String = Nothing
        Dim needsQualifier As Boolean = False

        For num As Integer = 0 To _session.QuestionCount - 1
            ' Responses are found by the grade entry's assigned device, so the match rests on the
            ' device and not the participant.
            questionResponse = _session.Question(num).Responses(gradeEntry.AssignedDevice)
            If Not IsNothing(questionResponse) Then
                ' The selected answers are joined with no separator into one cell; a question with
                ' no response from that device gets an empty cell, so the column count still
                ' matches the headers.
                colVal = Join(questionResponse.Answers(False, False, True), "")
            Else
                colVal = ""
            End If
            needsQualifier = IsQualifierNeeded(colVal, False, False)
            If needsQualifier Then
                row.Append(_selectedScheme.Qualifier)
            End If
            row.Append(colVal)
            If needsQualifier Then
                row.Append(_selectedScheme.Qualifier)
            End If
            If num < _session.QuestionCount - 1 AndAlso Not String.IsNullOrEmpty(_selectedScheme.Delimiter) Then
                row.Append(_selectedScheme.Delimiter)
            End If
        Next
    End Sub

#End Region

#Region "DraleZa XML Export"

    ''' <summary>
    ''' Builds no columns: the saved session stream is decoded as UTF-8 and appended as the whole
    ''' export.
    ''' </summary>
    Private Function HandleDraleZaXMLExport() As Boolean
        If Not GetSession() Then
            Return False
        End If

        Try
            Dim memStream As IO.MemoryStream = _session.Save
            ' Sized from the stream's position after Save, so it covers the bytes written so far:
            ' a position of 100 gives a 100-element array, indices 0 to 99, before rewinding to
            ' read them.
            Dim fileBytes(CInt(memStream.Position - 1)) As Byte
            memStream.Position = 0
            memStream.Read(fileBytes, 0, fileBytes.Length)
            _exportString.Append(System.Text.Encoding.UTF8.GetString(fileBytes))
        Catch
            ' Any failure while saving or reading returns False, and no file is written.
            Return False
        End Try

        Return True
    End Function

#End Region

#Region "DataWise Export"

    Private Function HandleDatawiseExport() As Boolean
        ' The vendor layout is built onto the selected scheme, once per scheme: a later attempt in
        ' the same dialog finds it already there. Header and row columns are added in matching
        ' order, comma-delimited: First Name, Last Name, ID, then Q1 to Qn. Row codes 3, 4 and 5
        ' are first name, last name and Userinfo.
        _selectedScheme.Delimiter = ","
        If _datawiseScheme IsNot _selectedScheme Then
            _selectedScheme.AddHeaderColumn(TTSchemeColumn.eColumnType.ConstantString, "First Name")
            _selectedScheme.AddHeaderColumn(TTSchemeColumn.eColumnType.ConstantString, "Last Name")
            _selectedScheme.AddHeaderColumn(TTSchemeColumn.eColumnType.ConstantString, "ID")
            _selectedScheme.AddHeaderColumn(TTSchemeColumn.eColumnType.QuestionResponses, "Q[TTIndex]")

            _selectedScheme.AddColumn(TTSchemeColumn.eColumnType.BuiltInParticipantField, CStr(3)) 'First Name
            _selectedScheme.AddColumn(TTSchemeColumn.eColumnType.BuiltInParticipantField, CStr(4)) 'Last Name
            _selectedScheme.AddColumn(TTSchemeColumn.eColumnType.BuiltInParticipantField, CStr(5)) 'Identifier
            _selectedScheme.AddColumn(TTSchemeColumn.eColumnType.QuestionResponses, "") 'All question responses
            _datawiseScheme = _selectedScheme
        End If

        'NOTE: then need to have a session object
        If _selectedScheme.RequiresSession Then
            If Not GetSession() Then
                Return False
            End If
        End If

        ' A session without a "testid" question list source is not a DataWise test, so the export
        ' stops with a message before any header is built.
        Dim questionTestID As String = _session.QuestionListSource("testid")
        If String.IsNullOrEmpty(questionTestID) Then
            TTMsgBox.ShowForm(My.Resources.Localization.Export_NotDatawise, MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")
            Return False
        Else
            _exportString.AppendLine(questionTestID)
            ' The test ID line and a blank line come before the header row in the file.
            _exportString.AppendLine()
        End If

        If Not AddHeaders() Then
            Return False
        End If

        ' Each participant row ends with this suffix after its last response cell; it is cleared
        ' after the rows are built so it does not carry into another export.
        _lineDelimiter = ",,,"
        If Not AddParticipantRows() Then
            Return False
        End If
        _lineDelimiter = Nothing
        Return True
    End Function

#End Region

#End Region

End Class
