' Adds or edits a manual session of the gradebook: name, description, points, attendance points and date.
Public Class frmAddManualSession
    Inherits TTChoiceForm

    ''' <summary>
    ''' Both boxes are filled by Display each time it is called, and are read back only when the
    ''' dialog returns OK.
    ''' </summary>
    Private ReadOnly txtName As New TextBox With {.Width = 220}, txtDescription As New TextBox With {.Width = 220}
    ''' <summary>
    ''' Both spinners accept 0 to 100000 with two decimals (0 is the NumericUpDown default minimum),
    ''' so Display clamps incoming values into this range before assigning them.
    ''' </summary>
    Private ReadOnly nudPoints As New NumericUpDown With {.Maximum = 100000, .DecimalPlaces = 2}, nudAttendance As New NumericUpDown With {.Maximum = 100000, .DecimalPlaces = 2}
    Private ReadOnly dtpDate As New DateTimePicker With {.Width = 220}

    Public Sub New()
        ClientSize = New Size(380, 230)
        lblMessage.Dock = DockStyle.None
        Dim grid As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .Padding = New Padding(8)}
        ' The TableLayoutPanel has two columns and fills row by row, so adding a label and then
        ' its control in pair order puts each caption to the left of its field.
        For Each oPair In {Tuple.Create("Name", CType(txtName, Control)), Tuple.Create("Description", CType(txtDescription, Control)),
                           Tuple.Create("Points", CType(nudPoints, Control)), Tuple.Create("Attendance points", CType(nudAttendance, Control)),
                           Tuple.Create("Date", CType(dtpDate, Control))}
            grid.Controls.Add(New Label With {.Text = oPair.Item1, .AutoSize = True})
            grid.Controls.Add(oPair.Item2)
        Next
        Controls.Add(grid)
        ' Bringing the Fill-docked grid to the front makes it dock last, so it takes only the
        ' space that other docked controls leave.
        grid.BringToFront()
        CancelButton = AddChoice(My.Resources.Localization.Cancel, DialogResult.Cancel)
        AcceptButton = AddChoice(My.Resources.Localization.OK, DialogResult.OK)
    End Sub

    ''' <summary>Shows the values; on OK they are handed back through the ByRef arguments. A new session may also get its date.</summary>
    Public Function Display(ByVal bNew As Boolean, ByRef sName As String, ByRef sDescription As String, ByRef dPoints As Double,
                            ByRef dAttendance As Double, ByRef dtDate As Date) As DialogResult
        Text = If(bNew, "Add manual session", "Edit manual session")
        txtName.Text = sName
        txtDescription.Text = sDescription
        ' NumericUpDown.Value throws outside Minimum..Maximum, so values are clamped first: -5
        ' becomes 0 and 250000 becomes 100000.
        nudPoints.Value = CDec(Math.Max(0, Math.Min(dPoints, 100000)))
        nudAttendance.Value = CDec(Math.Max(0, Math.Min(dAttendance, 100000)))
        ' A date earlier than the picker's MinDate, such as an unset Date, would throw, so the
        ' current time is shown instead.
        dtpDate.Value = If(dtDate < dtpDate.MinDate, Now, dtDate)
        ' Only a new session can have its date chosen; when editing, the date is shown but locked.
        dtpDate.Enabled = bNew
        Dim eResult As DialogResult = ShowDialog()
        If eResult = DialogResult.OK Then
            ' A blank or all-space name leaves the caller's name as it was, while the description
            ' is handed back untrimmed. On Cancel, none of the ByRef arguments change.
            If txtName.Text.Trim() <> "" Then sName = txtName.Text.Trim()
            sDescription = txtDescription.Text
            dPoints = CDbl(nudPoints.Value)
            dAttendance = CDbl(nudAttendance.Value)
            dtDate = dtpDate.Value
        End If
        Return eResult
    End Function
End Class
