Namespace LMS.Common
    ''' <summary>
    ''' Declares no members, so it holds no state and offers no behavior.
    ''' </summary>
    Class ReportHelper
    End Class
End Namespace
