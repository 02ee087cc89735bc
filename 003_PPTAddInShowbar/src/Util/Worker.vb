' Wraps a BackgroundWorker so that a subclass only supplies Work, which runs on a background
' thread once Start is called. The inner worker's progress and completion events are raised again
' as ProgressChanged and WorkCompelted, and subclasses can hook in by overriding the protected On
' methods.
Imports System.ComponentModel

Namespace Util

	Public MustInherit Class Worker

		Private busy As Boolean = False

		Sub New()
			worker = New BackgroundWorker
			worker.WorkerReportsProgress = True
			worker.WorkerSupportsCancellation = True
		End Sub

		Public Sub Start()
			' Start does nothing while a run is active or a cancel is pending, so only one run
			' happens at a time.
			If Not worker.IsBusy AndAlso Not worker.CancellationPending Then
				worker.RunWorkerAsync()
				busy = True
			End If
		End Sub

		Public Sub Cancel()
			If worker.IsBusy AndAlso (Not worker.CancellationPending) Then
				worker.CancelAsync()
			End If
		End Sub

		Public ReadOnly Property IsBusy() As Boolean
			Get
				Return busy
			End Get
		End Property

		Protected MustOverride Sub Work()

		Protected WithEvents worker As BackgroundWorker

		Private Sub OnDoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles worker.DoWork
			Work()
		End Sub

		Public Event WorkCompelted As RunWorkerCompletedEventHandler
		Private Sub OnRunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles worker.RunWorkerCompleted
			OnRunWorkerCompleted(e)
			' busy is cleared only after the WorkCompelted subscribers have run, so IsBusy still
			' reads True inside those handlers.
			busy = False
		End Sub
		Protected Overridable Sub OnRunWorkerCompleted(e As RunWorkerCompletedEventArgs)
			RaiseEvent WorkCompelted(Me, e)
		End Sub

		Public Event ProgressChanged As ProgressChangedEventHandler
		Private Sub OnProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles worker.ProgressChanged
			OnProgressChanged(e)
		End Sub
		Protected Overridable Sub OnProgressChanged(e As ProgressChangedEventArgs)
			RaiseEvent ProgressChanged(Me, e)
		End Sub
	End Class
End Namespace
