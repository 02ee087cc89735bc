' Preview of a PDF the program wrote (question-list and participant reports), with a Print button.
Imports PdfViewer4WinNet

Public Class frmPDFView
    Inherits Form

    Private ReadOnly oViewer As New PdfViewer With {.Dock = DockStyle.Fill, .ShowToolbarMode = ShowToolbarMode.Fit}
    Private ReadOnly btnPrint As New Button With {.Text = "Print", .Dock = DockStyle.Bottom}

    Public Sub New()
        Text = "DraleZa"
        ClientSize = New Size(800, 600)
        StartPosition = FormStartPosition.CenterParent
        Controls.Add(oViewer)
        Controls.Add(btnPrint)
        AddHandler btnPrint.Click, Sub() oViewer.PrintWithDialog()
    End Sub

    ''' <summary>The PDF file to show.</summary>
    Public Property PDF As String
        Get
            Return _pdf
        End Get
        Set(ByVal value As String)
            _pdf = value
            oViewer.LoadFile(value)
        End Set
    End Property
    Private _pdf As String
End Class
