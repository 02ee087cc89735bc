' Base class that runs a subclass's Work method on a background thread. Start remembers the
' caller's UI culture, and the worker thread sets it before calling Work. Completion and progress
' from the BackgroundWorker are passed through overridable methods that raise this class's own
' events. IsBusy comes from a separate flag that is cleared only after completion handling has
' finished.
Imports System.ComponentModel
Imports System.Threading

Namespace Util
Public MustInherit Class Worker
	''' <summary>
	''' Set after RunWorkerAsync and cleared after the completion override and event run, so IsBusy
	''' is still True inside WorkCompelted handlers.
	''' </summary>
	Private busy As Boolean = False
	Protected WithEvents worker As New BackgroundWorker
	Private _Culture As Globalization.CultureInfo

	Protected MustOverride Sub Work()
	Public Sub New()
		worker.WorkerReportsProgress = True
		worker.WorkerSupportsCancellation = True
	End Sub

	Public Sub Start()
		' The culture is captured even when the start below is skipped.
		_Culture = Thread.CurrentThread.CurrentUICulture
		If worker.IsBusy <> True Then
			' A run that is still winding down after a cancel blocks a restart.
			If worker.CancellationPending <> True Then
				worker.RunWorkerAsync()
				busy = True
			End If
		End If
	End Sub

	Public Sub Cancel()
		If worker.IsBusy Then
			If worker.CancellationPending <> True Then
				' This only sets CancellationPending. Work must check worker.CancellationPending
				' itself to stop early.
				worker.CancelAsync()
			End If
		End If
	End Sub

	Public ReadOnly Property IsBusy As Boolean
		Get
			Return busy
		End Get
	End Property

	Private Sub OnDoWork(sender As Object, e As DoWorkEventArgs) Handles worker.DoWork
		' Without this, text formatted inside Work would use the thread pool's culture instead of
		' the caller's.
		Thread.CurrentThread.CurrentUICulture = _Culture
		Work()
	End Sub

	Public Event WorkCompelted As RunWorkerCompletedEventHandler
	Private Sub OnRunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles worker.RunWorkerCompleted
		' Subclass handling and the event come first, so busy turns False only after they return.
		OnRunWorkerCompleted(e)
		busy = False
	End Sub


	Protected Overridable Sub OnRunWorkerCompleted(e As System.ComponentModel.RunWorkerCompletedEventArgs)
		RaiseEvent WorkCompelted(Me, e)
	End Sub

	Public Event ProgressChanged As ProgressChangedEventHandler
	Private Sub OnProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles worker.ProgressChanged
		OnProgressChanged(e)
	End Sub
	Protected Overridable Sub OnProgressChanged(e As System.ComponentModel.ProgressChangedEventArgs)
		RaiseEvent ProgressChanged(Me, e)
	End Sub
End Class
End Namespace
