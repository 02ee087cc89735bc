' Carries the sender address, header text and footer text for emailed reports, exposed through
' ILMSReportDescriptor. The constructor sets all three, and each property reads or writes its
' field directly.
Imports TorleVia.LMS.API
Namespace LMS
Friend Class LMSReportDescriptor
    Implements ILMSReportDescriptor

    ''' <summary>
    ''' The empty-string initialisers are always replaced by the constructor arguments, so a Nothing
    ''' argument is kept as Nothing.
    ''' </summary>
    Private header As String = ""
    Private footer As String = ""
    Private from As String = ""

    Public Sub New(from As String, header As String, footer As String)
        Me.from = from
        Me.header = header
        Me.footer = footer
    End Sub

    Public Property EmailFooter() As String Implements ILMSReportDescriptor.EmailFooter
        Get
            Return footer
        End Get
        Set(value As String)
            footer = value
        End Set
    End Property

    Public Property EmailFrom() As String Implements ILMSReportDescriptor.EmailFrom
        Get
            Return from
        End Get
        Set(value As String)
            from = value
        End Set
    End Property

    Public Property EmailHeader() As String Implements ILMSReportDescriptor.EmailHeader
        Get
            Return header
        End Get
        Set(value As String)
            header = value
        End Set
    End Property

End Class
End Namespace
