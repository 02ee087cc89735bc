Imports PdfSharp.Pdf
Imports PdfSharp.Pdf.Advanced
Imports RENRENO

' WinForms under Mono must not run on two threads at once.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' xUnit makes a new instance for each test, so every test gets its own folder, created in the
''' constructor and deleted with its contents in Dispose.
''' </summary>
Public Class ViewerTests
    Implements IDisposable

    ''' <summary>
    ''' A GUID without hyphens keeps the folders of different instances apart.
    ''' </summary>
    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), "renreno-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(_dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(_dir, True)
    End Sub

    ' A three-page help file whose destination "Polling" is on page 2.
    Private Function HelpFile() As String
        Dim file = Path.Combine(_dir, "help.pdf")
        Using doc As New PdfDocument
            For i = 1 To 3
                doc.AddPage()
            Next
            ' Page 2 here is the same number that CurrentPage reports after the jump in the test
            ' below.
            doc.AddNamedDestination("Polling", 2, PdfNamedDestinationParameters.CreateFit())
            doc.Save(file)
        End Using
        Return file
    End Function

    <Fact>
    Public Sub LoadPDF_FromPathGoesToTheNamedDestination()
        Using viewer As New RENRENOViewer
            ' LoadPDF returns True and goes to the destination named in its second argument.
            Assert.True(viewer.LoadPDF(HelpFile(), "Polling"))
            Assert.Equal(2, viewer.CurrentPage)
            ' An unknown destination leaves the current page as it was.
            viewer.GoToNamedDestination("Nowhere")
            Assert.Equal(2, viewer.CurrentPage)
        End Using
    End Sub

    <Fact>
    Public Sub LoadPDF_FailsOnAMissingFileOrAFileThatIsNoPdf()
        Dim notPdf = Path.Combine(_dir, "note.pdf")
        ' Plain text under a .pdf name shows that the content is judged, not the extension.
        File.WriteAllText(notPdf, "plain text")
        Using viewer As New RENRENOViewer
            Assert.False(viewer.LoadPDF(Path.Combine(_dir, "missing.pdf")))
            Assert.False(viewer.LoadPDF(notPdf))
            ' A missing path, content that is not PDF and an empty path each give False without
            ' throwing.
            Assert.False(viewer.LoadPDF(""))
        End Using
    End Sub

    <Fact>
    Public Sub LoadPDFFromHTML_ConvertsThePageTextAndShowsIt()
        Dim pdf = Path.Combine(_dir, "page.pdf")
        Using viewer As New RENRENOViewer
            ' The second argument is the path where the converted PDF is written; this short page
            ' fits on page 1.
            Assert.True(viewer.LoadPDFFromHTML("<html><body><h1>Session report</h1><p>Score &amp; points</p></body></html>", pdf))
            Assert.Equal(1, viewer.CurrentPage)
        End Using
        ' The file is still there after the viewer is disposed, and it starts with the PDF header.
        Assert.StartsWith("%PDF-", File.ReadAllText(pdf))
        ' Empty HTML gives False.
        Assert.False(New RENRENOViewer().LoadPDFFromHTML("", pdf))
    End Sub

    <Fact>
    Public Sub Print_AsksThePrintDialogFirst()
        ' No printer is installed here, so the dialog is cancelled (closed) once it shows.
        Dim asked As String = Nothing
        Dim started = Date.Now
        ' The timer ticks on the UI thread, and the modal print dialog keeps messages flowing, so
        ' a tick can find the dialog and close it.
        Dim tm As New Timer With {.Interval = 50}
        AddHandler tm.Tick, Sub()
                                ' The dialog is taken to be the first visible modal form.
                                Dim dlg = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso f.Modal)
                                ' After 10 seconds the timer stops anyway; asked then stays
                                ' Nothing and the last assertion fails.
                                If dlg IsNot Nothing OrElse (Date.Now - started).TotalSeconds > 10 Then
                                    tm.Stop()
                                    ' The caption is saved before closing, so the test can check
                                    ' which dialog Print opened first.
                                    asked = dlg?.Text
                                    dlg?.Close()
                                End If
                            End Sub
        tm.Start()
        Using viewer As New RENRENOViewer
            Assert.True(viewer.LoadPDF(HelpFile()))
            viewer.Print()
        End Using
        Assert.Equal("Print", asked)
    End Sub

End Class
