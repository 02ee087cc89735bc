''' <summary>
''' Exception that carries a category from the nested Type enum beside the usual message and inner
''' exception; every constructor stores that category, defaulting to LMSGeneral.
''' </summary>
Public Class LMSException
    Inherits Exception

    ''' <summary>
    ''' The codes are explicit and not sequential (for example, 31 sits after 3), so compare against
    ''' the named members rather than by order or range.
    ''' </summary>
    Public Enum Type As Integer
        LMSNotFound = 1
        LMSInstitutionNotFound = 2
        LMSCoursesNotFound = 8
        LMSLoginError = 3
        LMSIncorrectPasswordError = 31
        LMSGradebookError = 4
        LMSEmailError = 5
        LMSRequiresSSOLogin = 7
        LMSGeneral = 6
    End Enum
    Private exType As Type = Type.LMSGeneral

    Public Sub New(Optional newType As Type = Type.LMSGeneral)
        Me.exType = newType
    End Sub

    Public Sub New(message As String, Optional newType As Type = Type.LMSGeneral)
        MyBase.New(message)
        Me.exType = newType
    End Sub

    ''' <summary>
    ''' Passes root to the base class as the inner exception, so the original failure stays
    ''' reachable.
    ''' </summary>
    Public Sub New(message As String, root As Exception, Optional newType As Type = Type.LMSGeneral)
        MyBase.New(message, root)
        Me.exType = newType
    End Sub


    ''' <summary>
    ''' The value is the boxed Type enum, so callers must cast it to LMSException.Type before
    ''' comparing.
    ''' </summary>
    Public ReadOnly Property ExceptionType As System.Object
        Get
            Return exType
        End Get
    End Property
End Class
