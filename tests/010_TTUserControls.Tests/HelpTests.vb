' Help: the user guide embedded in the part opens in the PDF viewer at the section the screen asks for.
Imports RENRENO
Imports TTUserControls

Public Class HelpTests
    Private Shared Function OpenAt(helpType As frmHelp.eHelpType) As Integer
        frmHelp.DisplayHelp(helpType)
        Dim form = Application.OpenForms.OfType(Of frmHelp)().Single()
        Try
            Return CType(form.Controls("pdfViewer"), RENRENOViewer).CurrentPage
        Finally
            form.Close()
            form.Dispose()
        End Try
    End Function

    <Fact>
    Public Sub DisplayHelp_OpensTheGuideAtTheScreensSection()
        ' The guide's sections are one page each, in eHelpType's order; special courses share the participant list section.
        Assert.Equal(10, OpenAt(frmHelp.eHelpType.Anywhere))
        Assert.Equal(7, OpenAt(frmHelp.eHelpType.Manage_SpecialCourseSelected))
        Assert.Equal(1, OpenAt(frmHelp.eHelpType.None))
    End Sub
End Class
