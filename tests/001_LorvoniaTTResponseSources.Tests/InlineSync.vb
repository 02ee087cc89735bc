' Shared by the test projects whose response source or pipe client posts to a form's thread (linked into 003, 023, 024 and 027).
Imports System.ComponentModel

''' <summary>Runs what is posted at once, on the posting thread.</summary>
Public Class InlineSync
    Implements ISynchronizeInvoke
    Public Function BeginInvoke(method As [Delegate], args() As Object) As IAsyncResult Implements ISynchronizeInvoke.BeginInvoke
        method.DynamicInvoke(args)
        Return Nothing
    End Function
    Public Function EndInvoke(result As IAsyncResult) As Object Implements ISynchronizeInvoke.EndInvoke
        Return Nothing
    End Function
    Public Function Invoke(method As [Delegate], args() As Object) As Object Implements ISynchronizeInvoke.Invoke
        Return method.DynamicInvoke(args)
    End Function
    Public ReadOnly Property InvokeRequired As Boolean Implements ISynchronizeInvoke.InvokeRequired
        Get
            Return False
        End Get
    End Property
End Class
