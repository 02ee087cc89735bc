' Shows the progress of a gradebook upload by polling the task's status on a timer and turning
' each new state into a message and alert style. The timer stops once the task is Completed,
' Failed or Cancelled. Closing the form clears the task unless it never started.
Imports Lorvonia.TTSessionLibrary
Imports Turning.Repository
Imports System.ComponentModel

Public Class frmTaskStatus
    Private task As Turning.Repository.GradebookTask
    Private lastStatus As ITurningTask.TaskState = ITurningTask.TaskState.None
    Public Sub New(taskToMonitor As GradebookTask)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        task = taskToMonitor

    End Sub

    Private Sub tmrWatch_Tick(sender As System.Object, e As System.EventArgs) Handles tmrWatch.Tick
        ' lastStatus starts at None, so a task still at None leaves the designer's label untouched
        ' until its state first changes.
        If task.Status <> lastStatus Then
            lastStatus = task.Status

            Select Case lastStatus
                Case ITurningTask.TaskState.None, ITurningTask.TaskState.NotStarted
                    lblStatus.Text = My.Resources.Localization.UploadingGrades
                    lblStatus.AlertStyle = TurningControls.TurningAlertStyle.Info

                Case ITurningTask.TaskState.Completed
                    lblStatus.Text = My.Resources.Localization.GradesUploaded
                    lblStatus.AlertStyle = TurningControls.TurningAlertStyle.Success

                    tmrWatch.Enabled = False

                Case ITurningTask.TaskState.Failed, ITurningTask.TaskState.Cancelled
                    lblStatus.Text = My.Resources.Localization.GradeUploadFailure
                    lblStatus.AlertStyle = TurningControls.TurningAlertStyle.Error

                    tmrWatch.Enabled = False
            End Select
        End If
    End Sub

    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub frmTaskStatus_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ' Every state other than None and NotStarted, including one still running, is cleared when
        ' the window closes.
        If task.Status <> ITurningTask.TaskState.None AndAlso task.Status <> ITurningTask.TaskState.NotStarted Then
            task.ClearTask()
        End If
    End Sub
End Class
