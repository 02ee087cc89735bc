' The viewer's shared routines.
Friend Module Common
    ''' <summary>Tells the user that PDFs cannot be shown here and where to get a PDF reader.</summary>
    Public Sub DisplayPDFErrorMessage(owner As IWin32Window)
        Using prompt As New RENRENOErrorPrompt
            prompt.ShowDialog(owner)
        End Using
    End Sub
End Module
