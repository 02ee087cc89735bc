Imports System.Runtime.CompilerServices
Imports Lorvonia.TTSessionLibrary
Imports System.Security.Cryptography
Imports System.Globalization
Imports System.Threading

Namespace Util

    ''' <summary>
    ''' Abstract class to provided a worker thread interface
    ''' </summary>
    Public MustInherit Class Worker
#Region "Declarations"
        ''' <summary>
        ''' Separate from worker.IsBusy. It is set after RunWorkerAsync and cleared only after
        ''' OnRunWorkerCompleted returns, so IsBusy stays true while completion is handled.
        ''' </summary>
        Private busy As Boolean = False
        Protected WithEvents worker As New System.ComponentModel.BackgroundWorker
        Protected Culture As CultureInfo

#End Region

#Region "Constructors"
        ''' <summary>
        ''' Initializes a new instance of the <see cref="Worker" /> class.
        ''' </summary>
        Sub New()
            worker.WorkerReportsProgress = True
            worker.WorkerSupportsCancellation = True
            ' The UI culture is captured at construction, not at Start, and copied onto the
            ' background thread before Work runs.
            Culture = Threading.Thread.CurrentThread.CurrentUICulture
        End Sub
#End Region
#Region "Methods"

        ''' <summary>
        ''' Starts the work thread.
        ''' </summary>
        ''' <remarks>If the thread is already running or a cancellation is pending, nothing happens.</remarks>
        Sub Start()
            ' A Start made while a cancel is pending is ignored, not queued.
            If Not worker.IsBusy AndAlso Not worker.CancellationPending Then
                worker.RunWorkerAsync()
                busy = True
            End If
        End Sub

        ''' <summary>
        ''' Cancels the work thread.
        ''' </summary>
        Sub Cancel()
            If worker.IsBusy AndAlso Not worker.CancellationPending Then
                ' This only sets the cancellation flag. Work must poll CancellationPending itself
                ' to stop early.
                worker.CancelAsync()
            End If
        End Sub

        ''' <summary>
        ''' Gets a value indicating whether this instance is busy.
        ''' </summary>
        ''' <value><c>true</c> if this instance is busy; otherwise, <c>false</c>.</value>
        ReadOnly Property IsBusy() As Boolean
            Get
                Return busy
            End Get
        End Property

        Private Sub OnDoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles worker.DoWork
            Threading.Thread.CurrentThread.CurrentUICulture = Culture
            Work()
        End Sub

        ''' <summary>
        ''' Inherited object is in charge of performing this method
        ''' </summary>
        Protected MustOverride Sub Work()

        Public Event WorkCompleted As System.ComponentModel.RunWorkerCompletedEventHandler
        Private Sub OnRunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles worker.RunWorkerCompleted
            OnRunWorkerCompleted(e)
            busy = False
        End Sub

        ''' <summary>
        ''' Handles completion
        ''' </summary>
        ''' <param name="e">RunWorkerCompletedEventArgs</param>
        Protected Overridable Sub OnRunWorkerCompleted(ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
            ' An override that skips the base call stops WorkCompleted from being raised.
            RaiseEvent WorkCompleted(Me, e)
        End Sub


        ''' <summary>
        ''' Occurs when [progress changed].
        ''' </summary>
        Public Event ProgressChanged As System.ComponentModel.ProgressChangedEventHandler
        Private Sub OnProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles worker.ProgressChanged
            OnProgressChanged(e)
        End Sub

        ''' <summary>
        ''' Handles progress update
        ''' </summary>
        ''' <param name="e">ProgressChangedEventArgs</param>
        Protected Overridable Sub OnProgressChanged(ByVal e As System.ComponentModel.ProgressChangedEventArgs)
            RaiseEvent ProgressChanged(Me, e)
        End Sub
#End Region


    End Class
End Namespace


Friend Module TTVersionExtends
    ''' <summary>
    ''' Keyed by version code. Each entry maps a question GUID to its zero-based position in that
    ''' version's question list.
    ''' </summary>
    Private _questionLookups As New System.Collections.Generic.SortedList(Of String, SortedList(Of Guid, Integer))

    Public Sub ClearVersionQuestionLookups()
        _questionLookups.Clear()
    End Sub
    ''' <summary>
    ''' Throws ArgumentException if this code was already built since the last Clear, or if two
    ''' questions share a GUID. The result is a snapshot, so reordered questions need a Clear and
    ''' rebuild.
    ''' </summary>
    Public Sub BuildQuestionIdLookup(ByVal version As TTVersion)
        Dim idIndex As New SortedList(Of Guid, Integer)
        Dim questionIndex As Integer
        For Each q In version.Questions
            ' The third question gets 2.
            idIndex.Add(q.Base.GUID, questionIndex)
            questionIndex += 1
        Next
        _questionLookups.Add(version.Code, idIndex)
    End Sub
    <Extension()> Public Function FindQuestionIndexById(ByVal version As TTVersion, ByVal id As Guid) As Integer
        ' Returns -1 both when the version was never built and when the GUID is not in it.
        If _questionLookups.ContainsKey(version.Code) Then
            Dim idIndex = _questionLookups(version.Code)
            If idIndex.ContainsKey(id) Then
                Return idIndex(id)
            Else
                Return -1
            End If
        Else
            Return -1
        End If
    End Function
End Module
