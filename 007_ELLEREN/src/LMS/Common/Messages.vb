' Declares an empty Messages class whose only member is a parameterless constructor.
Namespace LMS.Common
Public Class Messages
    Public Sub New()
    End Sub

End Class
End Namespace
