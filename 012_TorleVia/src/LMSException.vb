''' <summary>
''' An exception that carries a category from its Type enum alongside the usual message and inner
''' exception; each constructor records the category and defaults it to LMSGeneral.
''' </summary>
Friend Class LMSException
    Inherits Exception


    ''' <summary>
    ''' Stays LMSGeneral when a constructor is given no type.
    ''' </summary>
    Private exType As Type = Type.LMSGeneral
    ''' <summary>
    ''' Enumerated types of LMS Exceptions
    ''' </summary>
    Public Enum Type
        ''' <summary>
        ''' The values are explicit and not in declaration order, so any code that compares or
        ''' stores the numbers depends on these exact assignments.
        ''' </summary>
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

    Public Sub New(Optional ByVal newType As Type = Type.LMSGeneral)
        exType = newType
    End Sub
    Public Sub New(ByVal message As String, Optional ByVal newType As Type = Type.LMSGeneral)
        MyBase.New(message)
        exType = newType
    End Sub
    Public Sub New(ByVal message As String, ByVal root As Exception, Optional ByVal newType As Type = Type.LMSGeneral)
        MyBase.New(message, root)
        exType = newType
    End Sub

    ''' <summary>
    ''' It is declared without an As clause, so callers receive the category boxed as Object.
    ''' </summary>
    ReadOnly Property ExceptionType()
        Get
            Return exType
        End Get
    End Property
End Class
