' Stand-in for the AppLife Update controller (Kjs.AppLife.Update.Controller): no update server is asked; a check finds the update a test sets in UpdateController.AvailableUpdate, else none.
Imports System.ComponentModel

Namespace Kjs.AppLife.Update.Controller

    Public Enum UpdateElevationType
        None = 0
        ElevatedAlways = 1
        ElevatedIfNeeded = 2
    End Enum

    Public Enum ApplyUpdateOptions
        None = 0
    End Enum

    Public Class UpdateInfo
        Public Property Version As Version
        Public Property SimpleSummaryHtml As String = ""
    End Class

    Public Class UpdateFoundEventArgs
        Inherits EventArgs
        Public Sub New(ByVal update As UpdateInfo)
            SelectedUpdate = update
        End Sub
        Public ReadOnly Property SelectedUpdate As UpdateInfo
    End Class

    Public Class CheckForUpdateCompletedEventArgs
        Inherits AsyncCompletedEventArgs
        Public Sub New(ByVal found As Boolean, ByVal err As Exception, ByVal cancelled As Boolean)
            MyBase.New(err, cancelled, Nothing)
            Result = found
        End Sub
        Public ReadOnly Property Result As Boolean
    End Class

    Public Class DownloadUpdateProgressChangedEventArgs
        Inherits ProgressChangedEventArgs
        Public Sub New(ByVal percent As Integer)
            MyBase.New(percent, Nothing)
        End Sub
    End Class

    Public Class UpdateController
        Inherits Component

        ''' <summary>The update the next check finds; Nothing (the default) means the server has none.</summary>
        Public Shared Property AvailableUpdate As UpdateInfo

        ''' <summary>
        ''' These settings are stored but never read, so no server is contacted, whereas the
        ''' library's controller uses them to locate and check updates.
        ''' </summary>
        Public Property ApplicationId As Guid
        Public Property BypassProxyOnLocal As Boolean
        Public Property PublicKeyToken As String
        Public Property UpdateLocation As String
        Public Property UseHostAssemblyVersion As Boolean
        Public Property ElevationType As UpdateElevationType
        Public Property CurrentUpdate As UpdateInfo

        Private _cancelled As Boolean

        Public Event UpdateFound(ByVal sender As Object, ByVal e As UpdateFoundEventArgs)
        Public Event CheckForUpdateCompleted(ByVal sender As Object, ByVal e As CheckForUpdateCompletedEventArgs)
        Public Event DownloadUpdateProgressChanged(ByVal sender As Object, ByVal e As DownloadUpdateProgressChangedEventArgs)
        Public Event DownloadUpdateCompleted(ByVal sender As Object, ByVal e As AsyncCompletedEventArgs)

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            container?.Add(Me)
        End Sub

        ''' <summary>Reports on the caller's synchronization context, as an asynchronous check would.</summary>
        Public Sub CheckForUpdateAsync()
            _cancelled = False
            AsyncOperationManager.CreateOperation(Nothing).PostOperationCompleted(
                Sub()
                    If _cancelled Then
                        RaiseEvent CheckForUpdateCompleted(Me, New CheckForUpdateCompletedEventArgs(False, Nothing, True))
                        Return
                    End If
                    CurrentUpdate = AvailableUpdate
                    If CurrentUpdate IsNot Nothing Then RaiseEvent UpdateFound(Me, New UpdateFoundEventArgs(CurrentUpdate))
                    RaiseEvent CheckForUpdateCompleted(Me, New CheckForUpdateCompletedEventArgs(CurrentUpdate IsNot Nothing, Nothing, False))
                End Sub, Nothing)
        End Sub

        ''' <summary>There is no package to fetch: the download ends at once, and only for a found update.</summary>
        Public Sub DownloadUpdateAsync()
            _cancelled = False
            AsyncOperationManager.CreateOperation(Nothing).PostOperationCompleted(
                Sub()
                    If Not _cancelled AndAlso CurrentUpdate IsNot Nothing Then
                        RaiseEvent DownloadUpdateProgressChanged(Me, New DownloadUpdateProgressChangedEventArgs(100))
                    End If
                    RaiseEvent DownloadUpdateCompleted(Me, New AsyncCompletedEventArgs(If(CurrentUpdate Is Nothing, New InvalidOperationException("No update was found."), Nothing), _cancelled, Nothing))
                End Sub, Nothing)
        End Sub

        Public Sub CancelAsync()
            _cancelled = True
        End Sub

        ''' <summary>No signed package is ever downloaded here, so none validates.</summary>
        Public Function ValidateUpdate() As Boolean
            Return False
        End Function

        Public Sub ApplyUpdate(ByVal options As ApplyUpdateOptions)
            ' Throws on every call, whatever the options, whereas the library's controller would
            ' apply a downloaded, validated update here.
            Throw New InvalidOperationException("No validated update package to apply.")
        End Sub
    End Class

End Namespace
