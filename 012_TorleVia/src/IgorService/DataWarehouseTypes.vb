' The data warehouse client's Completed event types (the rest of its web-reference code), written from their callers.
Option Strict Off
Option Explicit On

Namespace IgorService

    ''' <summary>The reply of an Async call (every operation returns one string): Result throws the call's error, or when it was cancelled.</summary>
    Public Class DataWarehouseCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        ''' <summary>
        ''' Output values of the call as the proxy passed them. Result reads only element 0.
        ''' </summary>
        Private ReadOnly results() As Object
        ''' <summary>
        ''' Friend, so only code in this assembly builds these. The error and cancellation go to the
        ''' base class, so Result can check them before reading.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        ''' <summary>
        ''' Throws before reading anything: an InvalidOperationException if the call was cancelled,
        ''' or a TargetInvocationException wrapping Error if it failed. A handler should check Error
        ''' and Cancelled first.
        ''' </summary>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary()
                ' With Option Strict Off, CType converts through the Visual Basic runtime, so a
                ' non-string value is turned into text and Nothing stays Nothing.
                Return CType(Me.results(0), String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Every operation gets a delegate plus an args subclass that adds nothing. The subclasses
    ''' exist so each event has its own handler type while all of them share the single String
    ''' Result.
    ''' </summary>
    Public Delegate Sub ValidateServerURLCompletedEventHandler(ByVal sender As Object, ByVal e As ValidateServerURLCompletedEventArgs)
    Public Class ValidateServerURLCompletedEventArgs : Inherits DataWarehouseCompletedEventArgs
        Friend Sub New(r() As Object, e As Exception, c As Boolean, u As Object)
            MyBase.New(r, e, c, u)
        End Sub
    End Class
    Public Delegate Sub AuthenticateUserCompletedEventHandler(ByVal sender As Object, ByVal e As AuthenticateUserCompletedEventArgs)
    Public Class AuthenticateUserCompletedEventArgs : Inherits DataWarehouseCompletedEventArgs
        Friend Sub New(r() As Object, e As Exception, c As Boolean, u As Object)
            MyBase.New(r, e, c, u)
        End Sub
    End Class
    Public Delegate Sub GetUserDistrictCompletedEventHandler(ByVal sender As Object, ByVal e As GetUserDistrictCompletedEventArgs)
    Public Class GetUserDistrictCompletedEventArgs : Inherits DataWarehouseCompletedEventArgs
        Friend Sub New(r() As Object, e As Exception, c As Boolean, u As Object)
            MyBase.New(r, e, c, u)
        End Sub
    End Class
    Public Delegate Sub GetSchoolListCompletedEventHandler(ByVal sender As Object, ByVal e As GetSchoolListCompletedEventArgs)
    Public Class GetSchoolListCompletedEventArgs : Inherits DataWarehouseCompletedEventArgs
        Friend Sub New(r() As Object, e As Exception, c As Boolean, u As Object)
            MyBase.New(r, e, c, u)
        End Sub
    End Class
    Public Delegate Sub GetTeacherListCompletedEventHandler(ByVal sender As Object, ByVal e As GetTeacherListCompletedEventArgs)
    Public Class GetTeacherListCompletedEventArgs : Inherits DataWarehouseCompletedEventArgs
        Friend Sub New(r() As Object, e As Exception, c As Boolean, u As Object)
            MyBase.New(r, e, c, u)
        End Sub
    End Class
    Public Delegate Sub GetAssessmentTermsCompletedEventHandler(ByVal sender As Object, ByVal e As GetAssessmentTermsCompletedEventArgs)
    Public Class GetAssessmentTermsCompletedEventArgs : Inherits DataWarehouseCompletedEventArgs
        Friend Sub New(r() As Object, e As Exception, c As Boolean, u As Object)
            MyBase.New(r, e, c, u)
        End Sub
    End Class
    Public Delegate Sub GetTCSListCompletedEventHandler(ByVal sender As Object, ByVal e As GetTCSListCompletedEventArgs)
    Public Class GetTCSListCompletedEventArgs : Inherits DataWarehouseCompletedEventArgs
        Friend Sub New(r() As Object, e As Exception, c As Boolean, u As Object)
            MyBase.New(r, e, c, u)
        End Sub
    End Class
    Public Delegate Sub GetAssessmentListCompletedEventHandler(ByVal sender As Object, ByVal e As GetAssessmentListCompletedEventArgs)
    Public Class GetAssessmentListCompletedEventArgs : Inherits DataWarehouseCompletedEventArgs
        Friend Sub New(r() As Object, e As Exception, c As Boolean, u As Object)
            MyBase.New(r, e, c, u)
        End Sub
    End Class
    Public Delegate Sub GetBatchIDCompletedEventHandler(ByVal sender As Object, ByVal e As GetBatchIDCompletedEventArgs)
    ''' <summary>
    ''' Like every other operation here, GetBatchID's Result is a String, and any structure inside
    ''' it must be parsed by the handler.
    ''' </summary>
    Public Class GetBatchIDCompletedEventArgs : Inherits DataWarehouseCompletedEventArgs
        Friend Sub New(r() As Object, e As Exception, c As Boolean, u As Object)
            MyBase.New(r, e, c, u)
        End Sub
    End Class
    Public Delegate Sub GetStudentsCompletedEventHandler(ByVal sender As Object, ByVal e As GetStudentsCompletedEventArgs)
    Public Class GetStudentsCompletedEventArgs : Inherits DataWarehouseCompletedEventArgs
        Friend Sub New(r() As Object, e As Exception, c As Boolean, u As Object)
            MyBase.New(r, e, c, u)
        End Sub
    End Class
    Public Delegate Sub GetKeyCompletedEventHandler(ByVal sender As Object, ByVal e As GetKeyCompletedEventArgs)
    Public Class GetKeyCompletedEventArgs : Inherits DataWarehouseCompletedEventArgs
        Friend Sub New(r() As Object, e As Exception, c As Boolean, u As Object)
            MyBase.New(r, e, c, u)
        End Sub
    End Class
    Public Delegate Sub InsertResponsesCompletedEventHandler(ByVal sender As Object, ByVal e As InsertResponsesCompletedEventArgs)
    ''' <summary>
    ''' InsertResponses also reports through a String Result. A failed or cancelled call shows in
    ''' Error and Cancelled, and what the returned text means is left to the handler.
    ''' </summary>
    Public Class InsertResponsesCompletedEventArgs : Inherits DataWarehouseCompletedEventArgs
        Friend Sub New(r() As Object, e As Exception, c As Boolean, u As Object)
            MyBase.New(r, e, c, u)
        End Sub
    End Class

End Namespace
