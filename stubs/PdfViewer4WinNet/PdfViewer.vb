' Stand-in for the PdfViewer4WinNet viewer control (a PDF renderer). It reads the document's pages and named
' destinations through PDFsharp, shows the current page number in place of the page, and prints one placeholder
' sheet per page (page number and file) through the Windows Forms print system.
Imports System.Drawing.Printing
Imports System.IO
Imports PdfSharp.Pdf
Imports PdfSharp.Pdf.IO

Public Enum ShowToolbarMode
    None
    Fit
End Enum

Public Enum PageLayoutMode
    [Default]
    SinglePage
End Enum

Public Class PdfViewer
    Inherits UserControl

    Private _document As PdfDocument
    Private _name As String = ""
    Private _currentPage As Integer

    Public Property LicenseKey As String
    Public Property OpenPassword As String
    Public Property ShowToolbarMode As ShowToolbarMode
    Public Property ShowNavigationPanel As Boolean
    Public Property PageLayoutMode As PageLayoutMode
    Public Property ZoomPercentage As Single = -1

    Public ReadOnly Property CurrentPage As Integer
        Get
            Return _currentPage
        End Get
    End Property

    Public Function LoadFile(path As String) As Boolean
        Using f = File.OpenRead(path)
            _name = System.IO.Path.GetFileName(path)
            Return LoadStream(f)
        End Using
    End Function

    ''' <summary>Opens the PDF in the stream; False when it is not a PDF that can be read.</summary>
    Public Function LoadStream(stream As Stream) As Boolean
        Dim copy As New MemoryStream
        stream.CopyTo(copy)
        copy.Position = 0
        Try
            _document = If(String.IsNullOrEmpty(OpenPassword), PdfReader.Open(copy, PdfDocumentOpenMode.Import), PdfReader.Open(copy, OpenPassword, PdfDocumentOpenMode.Import))
        Catch ex As Exception
            _document = Nothing
            Return False
        End Try
        _currentPage = If(_document.PageCount > 0, 1, 0)
        Invalidate()
        Return True
    End Function

    Public Sub SetCurrentPage(page As Integer)
        If _document IsNot Nothing AndAlso page >= 1 AndAlso page <= _document.PageCount Then
            _currentPage = page
            Invalidate()
        End If
    End Sub

    Public Sub SetZoom(percent As Single)
        ZoomPercentage = percent
        Invalidate()
    End Sub

    ''' <summary>Goes to the page the document's named destination points at; an unknown name changes nothing.</summary>
    Public Sub SetNamedDest(name As String)
        If _document Is Nothing Then Return
        Dim names = _document.Internals.Catalog.Elements.GetDictionary("/Names")
        Dim dest = FindDest(If(names Is Nothing, Nothing, names.Elements.GetDictionary("/Dests")), name)
        If dest Is Nothing Then dest = _document.Internals.Catalog.Elements.GetDictionary("/Dests")?.Elements.GetArray("/" & name)
        If dest Is Nothing OrElse dest.Elements.Count = 0 Then Return
        Dim target = dest.Elements.GetDictionary(0)
        For i = 0 To _document.PageCount - 1
            If target IsNot Nothing AndAlso _document.Pages(i).Reference Is target.Reference Then SetCurrentPage(i + 1)
        Next
    End Sub

    ' Walks a name tree (its Names pairs, then its Kids) for the destination array stored under name.
    Private Shared Function FindDest(node As PdfDictionary, name As String) As PdfArray
        If node Is Nothing Then Return Nothing
        Dim pairs = node.Elements.GetArray("/Names")
        For i = 0 To If(pairs Is Nothing, -1, pairs.Elements.Count - 2) Step 2
            If pairs.Elements.GetString(i) = name Then
                Dim value = pairs.Elements.GetObject(i + 1)
                Return If(TypeOf value Is PdfDictionary, CType(value, PdfDictionary).Elements.GetArray("/D"), TryCast(value, PdfArray))
            End If
        Next
        Dim kids = node.Elements.GetArray("/Kids")
        For i = 0 To If(kids Is Nothing, -1, kids.Elements.Count - 1)
            Dim found = FindDest(kids.Elements.GetDictionary(i), name)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    Public Sub Print()
        PrintPages(1, If(_document Is Nothing, 0, _document.PageCount))
    End Sub

    Public Sub PrintPages(fromPage As Integer, toPage As Integer)
        If _document Is Nothing Then Return
        Using doc = MakePrintDocument()
            doc.PrinterSettings.PrintRange = PrintRange.SomePages
            doc.PrinterSettings.FromPage = Math.Max(1, fromPage)
            doc.PrinterSettings.ToPage = Math.Min(_document.PageCount, toPage)
            doc.Print()
        End Using
    End Sub

    Public Sub PrintWithDialog()
        If _document Is Nothing Then Return
        Using doc = MakePrintDocument(), dlg As New PrintDialog With {.Document = doc, .AllowSomePages = True, .UseEXDialog = True}
            doc.PrinterSettings.MinimumPage = 1
            doc.PrinterSettings.MaximumPage = _document.PageCount
            doc.PrinterSettings.FromPage = 1
            doc.PrinterSettings.ToPage = _document.PageCount
            If dlg.ShowDialog(Me) = DialogResult.OK Then doc.Print()
        End Using
    End Sub

    Private Function MakePrintDocument() As PrintDocument
        Dim doc As New PrintDocument With {.DocumentName = _name}
        Dim page = 0
        AddHandler doc.BeginPrint, Sub() page = If(doc.PrinterSettings.PrintRange = PrintRange.SomePages, doc.PrinterSettings.FromPage, 1)
        AddHandler doc.PrintPage,
            Sub(sender, e)
                e.Graphics.DrawString(_name & " - " & page, Font, Brushes.Black, e.MarginBounds.Location)
                page += 1
                e.HasMorePages = page <= If(doc.PrinterSettings.PrintRange = PrintRange.SomePages, doc.PrinterSettings.ToPage, _document.PageCount)
            End Sub
        Return doc
    End Function

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        If _document IsNot Nothing Then TextRenderer.DrawText(e.Graphics, _name & " " & _currentPage & " / " & _document.PageCount, Font, ClientRectangle, ForeColor)
    End Sub

End Class
