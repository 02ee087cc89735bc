Imports Lorvonia.TTSessionLibrary
Public Class frmScreenshots
    Private _session As TTSession = Nothing
    Private _question As ITTQuestion = Nothing
    Public Property Question() As ITTQuestion
        Get
            Return _question
        End Get
        Set(ByVal value As ITTQuestion)
            _question = value

            ' Setting a question at once reloads the window title and the image.
            UpdateScreenshot()
        End Set
    End Property
    Public Sub New(ByVal session As TTSession)

        ' This call is required by the designer.
        InitializeComponent()

        _session = session

    End Sub

    Private Sub UpdateScreenshot()
        Dim bmpScreenshot As Bitmap = Nothing
        If Not IsNothing(_question) Then
            Me.Text = DisplayString(My.Resources.Localization.ScreenshotsX, _question.Text)
        End If
        'get any previous screenshot image and dispose of it
        bmpScreenshot = pbScreenshot.Image
        ' The old bitmap is disposed before it is replaced, which frees its memory and the lock
        ' Bitmap.FromFile holds on the file.
        If Not bmpScreenshot Is Nothing Then
            bmpScreenshot.Dispose()
        End If
        pbScreenshot.Image = Nothing

        If Not IsNothing(_session) Then
            ' With a session but no question, the box stays empty and the title keeps its last
            ' text.
            If IsNothing(_question) Then
                Exit Sub
            End If

            bmpScreenshot = Nothing
            Dim screenshotDir As String = IO.Path.Combine(_session.WorkingDirectory, "Screenshots\")
            Try
                ' The file name is the question GUID as formatted by ShowGUID, in the session's
                ' Screenshots folder. A missing or unreadable file leaves the box empty.
                bmpScreenshot = Bitmap.FromFile(screenshotDir & PublicMethods.ShowGUID(_question.Base.GUID) & ".jpg")
            Catch ex As Exception
                'no screenshot for filename. Just dont attempt to load it.
            End Try
            'set image if one exists
            pbScreenshot.Image = bmpScreenshot
        End If
    End Sub

    Private Sub frmScreenshots_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        'free up the item. Helpful for preventing memory leaks.

        Dim bmpScreenshot As Bitmap = Nothing
        'get any previous screenshot image and dispose of it

        bmpScreenshot = pbScreenshot.Image
        ' The image is taken out of the box before it is disposed, so the box never paints a
        ' disposed bitmap.
        pbScreenshot.Image = Nothing
        If Not IsNothing(bmpScreenshot) Then
            bmpScreenshot.Dispose()
        End If
        Hide()
    End Sub

End Class
