' Writes the results manager's grid, or a participant report, to a CSV file the user names; it works as soon as it loads.
Imports System.IO
Imports System.Text
Imports Lorvonia.TTSessionLibrary
Imports Turning.Repository
Imports Turning.TTReports

''' <summary>
''' Each constructor builds _rows, and OnLoad writes them out and then closes the form. A caller
''' sets TargetFile before showing the form to skip the dialog, and reads FileName afterwards.
''' </summary>
Public Class frmExportToCSV
    Inherits Form

    ''' <summary>
    ''' Each array becomes one CSV line, and lines may have different numbers of cells.
    ''' </summary>
    Private ReadOnly _rows As New List(Of String())
    ''' <summary>The file written last (Nothing until a file was chosen and written).</summary>
    Public Property FileName As String
    ''' <summary>Set by a caller that already knows the file, so no save dialog is shown.</summary>
    Public Property TargetFile As String

    ''' <summary>The grid as shown: its header lines, then one row per grid row with the visible columns.</summary>
    Public Sub New(ByVal oGrid As DataGridView, ByVal sCourse As String, ByVal sDateCreated As String, ByVal sCount As String, ByVal sParticipants As String,
                   ByVal sMaxPoints As String, ByVal sAvgScore As String, ByVal nUnassigned As Integer, ByVal nRemoved As Integer, ByVal oSettings As TCSettings)
        Init()
        ' Each of the six summary strings becomes a line with a single cell, followed by two
        ' label-and-count lines.
        For Each sLine In {sCourse, sDateCreated, sCount, sParticipants, sMaxPoints, sAvgScore}
            _rows.Add({sLine})
        Next
        _rows.Add({"Unassigned", CStr(nUnassigned)})
        _rows.Add({"Removed", CStr(nRemoved)})
        ' Only visible columns are taken, sorted by DisplayIndex, so the file matches the column
        ' order the user sees even after reordering.
        Dim oColumns = oGrid.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible).OrderBy(Function(c) c.DisplayIndex).ToList()
        _rows.Add(oColumns.Select(Function(c) c.HeaderText).ToArray())
        For Each oRow As DataGridViewRow In oGrid.Rows
            ' Hidden rows and the grid's new-row placeholder are skipped, and a Nothing formatted
            ' value is written as an empty cell.
            If oRow.Visible AndAlso Not oRow.IsNewRow Then _rows.Add(oColumns.Select(Function(c) CStr(If(oRow.Cells(c.Index).FormattedValue, ""))).ToArray())
        Next
    End Sub

    ''' <summary>One row per participant (or the one given): a column per included session, then the chosen totals.</summary>
    Public Sub New(ByVal oCourse As TTCourse, ByVal oParticipant As TTParticipant, ByVal eInfo As TTParticipantReport.ParticipantInfoType,
                   ByVal eDetails As TTParticipantReport.SessionDetailsType, ByVal bPerformance As Boolean, ByVal bAttendance As Boolean,
                   ByVal bBenchmark As Boolean, ByVal bPerformanceScale As Boolean, ByVal oSettings As TCSettings)
        Init()
        ' Excluded sessions drop out of both the columns and the totals.
        Dim oSessions = oCourse.Sessions.Where(Function(m) Not m.IsExcluded).ToList()
        Dim oHeader As New List(Of String) From {"ID"}
        If eInfo = TTParticipantReport.ParticipantInfoType.IDNamePhoto Then oHeader.Add("Name")
        oHeader.AddRange(oSessions.Select(Function(m) m.Name))
        If bPerformance Then oHeader.Add("Performance points")
        If bAttendance Then oHeader.Add("Attendance points")
        If bBenchmark Then oHeader.Add("Benchmark")
        If bPerformanceScale Then oHeader.Add("Performance")
        _rows.Add(oHeader.ToArray())
        ' The report covers the given participant only, or else everyone on the course's master
        ' list.
        Dim oParticipants = If(oParticipant Is Nothing, oCourse.MasterList.Participants.ToList(), New List(Of TTParticipant) From {oParticipant})
        For Each oPart In oParticipants
            Dim oRow As New List(Of String) From {oPart.ID}
            If eInfo = TTParticipantReport.ParticipantInfoType.IDNamePhoto Then oRow.Add(oPart.DisplayName)
            Dim dScore As Double = 0, dAttendance As Double = 0
            For Each oMeta In oSessions
                Dim oEntry As TTGradeEntry = oMeta.GradeEntry(oPart.ID)
                ' A session with no entry for this participant gets an empty cell and adds nothing
                ' to the totals.
                If oEntry Is Nothing Then
                    oRow.Add("")
                Else
                    dScore += oEntry.Score
                    dAttendance += oEntry.ParticipationPoints
                    ' The cell shows Score or Total as eDetails chooses, but the totals always add
                    ' Score and ParticipationPoints.
                    oRow.Add(CStr(If(eDetails = TTParticipantReport.SessionDetailsType.Score, oEntry.Score, oEntry.Total)))
                End If
            Next
            If bPerformance Then oRow.Add(CStr(dScore))
            If bAttendance Then oRow.Add(CStr(dAttendance))
            ' For example, a score of 30 plus attendance of 10 against TotalPoints 50 gives 80. A
            ' course with no total points gives 0 rather than dividing by zero.
            Dim dPercent As Double = If(oCourse.TotalPoints > 0, (dScore + dAttendance) * 100 / (oCourse.TotalPoints), 0)
            ' Benchmark is "Yes" when the percentage is at least the course benchmark; for
            ' example, 80 against 80 gives "Yes".
            If bBenchmark Then oRow.Add(If(dPercent >= oCourse.Benchmark, "Yes", "No"))
            If bPerformanceScale Then oRow.Add(oCourse.GetPerformance(dPercent))
            _rows.Add(oRow.ToArray())
        Next
    End Sub

    Private Sub Init()
        Text = "DraleZa"
        ShowInTaskbar = False
        ' The form is only 1 by 1 pixel, so it is barely visible while the save dialog runs.
        Size = New Size(1, 1)
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        ' With no TargetFile, a save dialog asks for one. If that dialog is cancelled, nothing is
        ' written and FileName stays Nothing.
        Dim sFile As String = TargetFile
        If String.IsNullOrEmpty(sFile) Then
            Using oDialog As New SaveFileDialog With {.Filter = "CSV (*.csv)|*.csv", .DefaultExt = "csv"}
                If oDialog.ShowDialog() = DialogResult.OK Then sFile = oDialog.FileName
            End Using
        End If
        If Not String.IsNullOrEmpty(sFile) Then
            Try
                WriteCsv(sFile, _rows)
                ' FileName is set only after the write succeeds. A failure shows the exception
                ' message instead.
                FileName = sFile
            Catch ex As Exception
                CYVIRO.TTMsgBox.ShowForm(ex.Message, MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")
            End Try
        End If
        ' Close is posted to run after OnLoad returns, rather than closing the form while it is
        ' still loading.
        BeginInvoke(New MethodInvoker(AddressOf Close))
    End Sub

    Public Shared Sub WriteCsv(ByVal sFile As String, ByVal oRows As IEnumerable(Of String()))
        Dim sb As New StringBuilder
        For Each oRow In oRows
            ' Every field is quoted and inner quotes are doubled, and Nothing is written as "".
            ' For example, He said "hi" becomes "He said ""hi""".
            sb.AppendLine(String.Join(",", oRow.Select(Function(s) """" & If(s, "").Replace("""", """""") & """")))
        Next
        ' The file is overwritten if it exists. Encoding.UTF8 writes a byte order mark at the
        ' start.
        File.WriteAllText(sFile, sb.ToString(), Encoding.UTF8)
    End Sub
End Class
