''' <summary>
''' Wraps a third-party PDF viewer control that is created when the form is constructed and docked
''' to fill it. If creating the control fails, the field stays Nothing and every property and method
''' falls back to a default value or does nothing; CanDisplayPDF reports which case applies. Loading
''' runs in a chain: the HTML overload converts through RENRENOConverter into a temporary file, the
''' path overload opens that file as a stream, and the stream overload feeds the stream to the
''' viewer. Each load step first hides the viewer through ResetControl, and only a successful stream
''' load makes it visible again. The scale factor recorded in ScaleControl sets the width scale of
''' any converter this class creates.
''' </summary>
Public Class RENRENOViewer
#Region "Private Variables"
  ''' <summary>
  ''' Nothing when the viewer could not be created, and every member checks for that before using
  ''' it.
  ''' </summary>
  Private m_PDFViewerControl As PdfViewer4WinNet.PdfViewer = Nothing
  ''' <summary>
  ''' Copied onto every converter in CreatePDF just before generation, so it replaces any timeout a
  ''' caller-supplied converter already had.
  ''' </summary>
  Private m_ConversionTimeoutSeconds As Integer = 60
  ''' <summary>
  ''' Starts at 1×1 and is updated by form scaling; for example, a horizontal scaling factor of 1.5
  ''' gives new converters a width scale of 1.5.
  ''' </summary>
  Private scaleFactor As New SizeF(1, 1)
  Private Class PrintTask  ' nested class for printing
    Property ShowPrintDialog As Boolean = True
  End Class
#End Region

  Public Sub New()
    InitializeComponent()
    ' Runs after InitializeComponent, so the designer's controls already exist when the viewer is
    ' added to Controls.
    InitializePDFViewer()
  End Sub

#Region "Private Methods"
  Protected Overrides Sub ScaleControl(ByVal factor As System.Drawing.SizeF, ByVal specified As System.Windows.Forms.BoundsSpecified)
    ' Saved before the base call so that later HTML conversions use the form's current scaling.
    scaleFactor = factor
    MyBase.ScaleControl(factor, specified)
  End Sub
#End Region

#Region "Public Methods"
  Public Sub InitializePDFViewer()
    Try
      m_PDFViewerControl = New PdfViewer4WinNet.PdfViewer
    Catch e As Exception
      m_PDFViewerControl = Nothing
      Return
    End Try
    With m_PDFViewerControl
      .Location = New System.Drawing.Point(478, 420)
      .Dock = System.Windows.Forms.DockStyle.Fill
      ' The viewer stays hidden until LoadPDF(Stream) succeeds.
      .Visible = False
      .ShowToolbarMode = PdfViewer4WinNet.ShowToolbarMode.Fit
      .ShowNavigationPanel = True
      .BackColor = System.Drawing.Color.WhiteSmoke
      .BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
      .BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
      .Name = "m_PDFViewerControl"
      .OpenPassword = ""
      .ShowToolbarMode = PdfViewer4WinNet.ShowToolbarMode.Fit
      .TabIndex = 1
      .ZoomPercentage = -1
    End With
    Controls.Add(m_PDFViewerControl)
    m_PDFViewerControl.LicenseKey = "YOUR-PDFVIEWER-LICENSE-KEY"

  End Sub

#Region "Translated Public Properties"
  Public ReadOnly Property CanDisplayPDF() As Boolean
    Get
      Return Not IsNothing(m_PDFViewerControl)
    End Get
  End Property

  Public Property ShowToolbar() As Boolean
    Get
      If IsNothing(m_PDFViewerControl) Then
        Return False
      Else
        ' Only the Fit mode counts as showing the toolbar; any other mode reads as False.
        Return m_PDFViewerControl.ShowToolbarMode = PdfViewer4WinNet.ShowToolbarMode.Fit
      End If
    End Get
    Set(ByVal value As Boolean)
      If Not IsNothing(m_PDFViewerControl) Then
        If value Then
          m_PDFViewerControl.ShowToolbarMode = PdfViewer4WinNet.ShowToolbarMode.Fit
        Else
          m_PDFViewerControl.ShowToolbarMode = PdfViewer4WinNet.ShowToolbarMode.None
        End If
      End If
    End Set
  End Property

  Public Property ShowBookmarkPane() As Boolean
    Get
      If IsNothing(m_PDFViewerControl) Then
        Return False
      Else
        Return m_PDFViewerControl.ShowNavigationPanel
      End If
    End Get
    Set(ByVal value As Boolean)
      If Not IsNothing(m_PDFViewerControl) Then
        m_PDFViewerControl.ShowNavigationPanel = value
      End If
    End Set
  End Property

  Public Property CurrentPage() As Integer
    Get
      If IsNothing(m_PDFViewerControl) Then
        ' Returns -1 when there is no viewer.
        Return -1
      Else
        Return m_PDFViewerControl.CurrentPage
      End If
    End Get
    Set(ByVal value As Integer)
      If Not IsNothing(m_PDFViewerControl) Then
        m_PDFViewerControl.SetCurrentPage(value)
      End If
    End Set
  End Property

  Public Property ZoomPercentage() As Single
    Get
      If IsNothing(m_PDFViewerControl) Then
        Return -1
      Else
        Return m_PDFViewerControl.ZoomPercentage
      End If
    End Get
    Set(ByVal value As Single)
      ' Negative values are ignored, so writing back the -1 that the getter returns without a
      ' viewer does nothing.
      If Not IsNothing(m_PDFViewerControl) AndAlso value >= 0 Then
        m_PDFViewerControl.SetZoom(value)
      End If
    End Set
  End Property

  Public Property PageLayout() As PdfViewer4WinNet.PageLayoutMode
    Get
      If IsNothing(m_PDFViewerControl) Then
        Return PdfViewer4WinNet.PageLayoutMode.SinglePage
      Else
        Return m_PDFViewerControl.PageLayoutMode
      End If
    End Get
    Set(ByVal value As PdfViewer4WinNet.PageLayoutMode)
      If Not IsNothing(m_PDFViewerControl) Then
        m_PDFViewerControl.PageLayoutMode = value
      End If
    End Set
  End Property
#End Region

  Public Property ConversionTimeoutSeconds() As Integer
    Get
      Return m_ConversionTimeoutSeconds
    End Get
    Set(value As Integer)
      m_ConversionTimeoutSeconds = value
    End Set
  End Property

#Region "LoadPDF"
  Public Function LoadPDF(pdfPath As String, Optional namedDestination As String = Nothing) As Boolean
    Dim success As Boolean = False
    ' Hides the viewer first, so a failed load leaves it hidden instead of showing the previous
    ' document.
    ResetControl()

    ' A null or empty path fails quietly, with no error message.
    If String.IsNullOrEmpty(pdfPath) Then Return False

    Dim pdfFile As System.IO.FileStream = Nothing
    Try
      pdfFile = System.IO.File.OpenRead(pdfPath)
      ' Any exception, such as a missing file or denied access, becomes a False result.
      success = LoadPDF(pdfFile, namedDestination)
    Catch ex As Exception
      success = False
    Finally
      ' The stream is closed here whether the load succeeded or failed, because the stream
      ' overload never closes the stream it is given.
      If Not IsNothing(pdfFile) Then
        pdfFile.Close()
        pdfFile.Dispose()
      End If
    End Try
    Return success
  End Function

  ''' <summary>
  ''' Load a PDF file in a stream
  ''' </summary>
  ''' <param name="pdfStream">PDF file stream to load into viewer</param>
  ''' <param name="namedDestination">Optional. NamedDestination in the PDF file</param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function LoadPDF(pdfStream As IO.Stream, Optional namedDestination As String = Nothing) As Boolean
    ResetControl()
    If IsNothing(m_PDFViewerControl) Then
      ' A missing viewer is the only failure that shows the user a message; every other failure
      ' just returns False.
      Common.DisplayPDFErrorMessage(Nothing)
      Return False
    End If

    If IsNothing(pdfStream) Then Return False
    Try
      ' A False return and an exception from the viewer both count as failure and keep the control
      ' hidden.
      If Not m_PDFViewerControl.LoadStream(pdfStream) Then Return False
    Catch e As Exception
      Return False
    End Try

    ' Go to the NamedDestination
    GoToNamedDestination(namedDestination)
    ' The viewer becomes visible only after the document is loaded and any destination has been
    ' applied.
    m_PDFViewerControl.Visible = True
    Return True
  End Function

  ''' <summary>
  ''' Creates a PDF from supplied html using the HtmltopdfConverter
  ''' </summary>
  ''' <param name="html">(Required) Escaped html</param>
  ''' <param name="pdfConverter">(Optional) Existing HtmltoPDFConverter</param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function LoadPDFFromHTML(html As String, tempFilePath As String, Optional pdfConverter As RENRENOConverter = Nothing) As Boolean
    ResetControl()
    ' Only the HTML is checked here; a bad tempFilePath makes the conversion or the later LoadPDF
    ' return False.
    If String.IsNullOrEmpty(html) Then Return False

    If CreatePDF(html, tempFilePath, pdfConverter) Then
      ' Reloads through the path overload, which opens and closes its own stream over the
      ' generated file.
      Return LoadPDF(tempFilePath)
    Else
      Return False
    End If
  End Function

  ''' <summary>
  ''' Attempt to create a valid PDF from HTML.
  ''' </summary>
  ''' <param name="html"></param>
  ''' <param name="pdfConverter"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Private Function CreatePDF(html As String, tempFilePath As String, Optional pdfConverter As RENRENOConverter = Nothing) As Boolean
    If IsNothing(pdfConverter) Then
      ' A converter built here uses the form's current horizontal scale factor.
      pdfConverter = New RENRENOConverter(scaleFactor.Width)
    End If
    pdfConverter.ConversionTimeoutSeconds = m_ConversionTimeoutSeconds
    Return pdfConverter.GeneratePDF(html, tempFilePath)
  End Function
#End Region

  Private Sub ResetControl()
    If Not IsNothing(m_PDFViewerControl) Then
      ' Only hides the viewer; the loaded document stays in the control.
      m_PDFViewerControl.Visible = False
    End If
  End Sub

  ''' <summary>
  ''' Navigate to a NamedDestination
  ''' </summary>
  ''' <param name="namedDestination">Named Destination in the PDF file</param>
  ''' <remarks></remarks>
  Public Sub GoToNamedDestination(namedDestination As String)
    ' A null or empty name is ignored, so the page stays where loading left it.
    If Not IsNothing(m_PDFViewerControl) AndAlso Not String.IsNullOrEmpty(namedDestination) Then
      m_PDFViewerControl.SetNamedDest(namedDestination)
    End If
  End Sub

  Public Sub Print(Optional showPrintDialog As Boolean = True)
    If Not IsNothing(m_PDFViewerControl) Then

      If showPrintDialog Then
        m_PDFViewerControl.PrintWithDialog()
      Else
        m_PDFViewerControl.Print()
      End If
    End If

  End Sub
  Public Sub Print(startPage As UInt32, endPage As UInt32)
    If Not IsNothing(m_PDFViewerControl) Then
      ' CInt throws OverflowException for values above 2147483647.
      m_PDFViewerControl.PrintPages(CInt(startPage), CInt(endPage))
    End If
  End Sub
#End Region
End Class
