' Keeps a module-wide map from question id to the path of an image of that question's slide, and
' makes those images in one of three ways chosen by the ResponseWare render setting.
' SlideShotImage is the entry point. Screen and window modes capture the running slide show window
' again on every read, while the default mode exports the slide once through PowerPoint and reuses
' the stored path after that. Captured images are scaled to the hot spot size limits and saved as
' files in the presentation folder, and ClearAll deletes those files and empties the map.
' TakeScreenShot and CropAndResizeSlideImage work on images directly and leave the map alone.
Option Strict Off
Option Explicit On
Imports System.IO
Imports System.Windows.Forms
Imports System
Imports Microsoft.Office.Core
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports Lorvonia.TTSessionLibrary
Imports ScreenshotCapture

''' <summary>
''' This class will hold a dictionary indexed by QuestionID, containing a String file URL of the Slide Image for that question.
''' </summary>
''' <remarks></remarks>
Public Module SlideShotManager
    ''' <summary>
    ''' Maps a question id to the full path of its image file; each capture overwrites the entry for
    ''' its id, and ClearAll deletes the files these entries point to.
    ''' </summary>
    Private m_slideScreenshots As New SortedDictionary(Of String, String)

    Private Sub DeleteAll()

        ' Uses the same removal loop as ClearAll, with a guard for an unset map.
        If Not m_slideScreenshots Is Nothing Then
            While (m_slideScreenshots.Count > 0)
                Dim strKey As String
                strKey = m_slideScreenshots.Keys.ElementAt(0)
                If File.Exists(m_slideScreenshots.Item(strKey)) Then
                    File.Delete(m_slideScreenshots.Item(strKey))
                End If
                m_slideScreenshots.Remove(strKey)
            End While
        End If
    End Sub

    Public ReadOnly Property SlideShotImage(id As String, source As PowerPoint.Slide) As String
        Get
            ' Screen and window modes capture again on every read, so a repeated read replaces the
            ' file and entry for the id; only the default mode reuses an existing entry.
            Select Case g_oSettings.ResponseWareRender
                Case TTTPSettings.ResponseWareRendering.SCREEN_IMAGE
                    CaptureSlideToFile(id, True)
                Case TTTPSettings.ResponseWareRendering.WINDOW_IMAGE
                    ' In window mode the ScreenshotCapture helper is used when the OS major
                    ' version is 10, and the WindowsAPI window capture otherwise.
                    CaptureSlideToFile(id, Environment.OSVersion.Version.Major = 10)
                Case Else
                    If Not m_slideScreenshots.ContainsKey(id) Then
                        GenerateSlideImage(id, source)
                    End If
            End Select

            ' If the default-mode export failed, GenerateSlideImage stored nothing for the id and
            ' this lookup raises KeyNotFoundException.
            Return m_slideScreenshots.Item(id)
        End Get
    End Property

    ''' <summary>
    ''' Exports the slide through PowerPoint after hiding overlay shapes and shapes animated in from
    ''' the polling point on, then shows again only the shapes it hid.
    ''' </summary>
    Private Sub GenerateSlideImage(id As String, source As PowerPoint.Slide)
        Dim strSlideShot As String = IO.Path.Combine(m_OptionalPresentationPath, id & ".gif")
        ' The slide size in points is passed to Export as the pixel size, so a 720 by 540 point
        ' slide gives a 720 by 540 pixel image.
        Dim scalingFactorX As Single = source.Parent.PageSetup.SlideWidth
        Dim scalingFactorY As Single = source.Parent.PageSetup.SlideHeight

        Dim shapesToHide As New List(Of PowerPoint.Shape)
        Try
            For Each shape As PowerPoint.Shape In source.Shapes
                Dim tpShape As Boolean = False
                ' Question and answer shapes stay in the picture; results, chart, countdown, grid,
                ' response counter and prompt shapes, plus any shape whose name starts with TPStat
                ' or CAI, count as overlays to hide.
                Select Case shape.Name
                    Case "TPQuestion", "TPAnswers"
                        tpShape = False
                    Case "TPResults", "TPChart", "TPCountdown", "TPGrid", "TPResponseCounter", "TPPrompt"
                        tpShape = True
                    Case Else
                        If (shape.Name.ToString.StartsWith("TPStat") OrElse shape.Name.ToString.StartsWith("CAI")) Then
                            tpShape = True
                        End If
                End Select

                ' Only shapes that are visible now get hidden and recorded, so the Finally block
                ' never shows a shape that started out hidden.
                If (tpShape AndAlso shape.Visible = MsoTriState.msoTrue) Then
                    shape.Visible = MsoTriState.msoFalse
                    shapesToHide.Add(shape)
                End If
            Next

            Dim foundPolling As Boolean = False
            ' Get new eligible entrance effects
            Dim shapesToShow As New List(Of PowerPoint.Shape)
            ' Walks the main animation sequence in order; once the TPPolling shape's effect is
            ' reached, that effect and every later non-exit effect with a type from 1 to 53 mark
            ' their shape for hiding, so earlier build-ins stay in the image.
            For Each effect As PowerPoint.Effect In source.TimeLine.MainSequence
                If Not effect.Shape Is Nothing Then
                    If (effect.Shape.Name = "TPPolling") Then
                        foundPolling = True
                    End If

                    If (foundPolling AndAlso effect.Exit = MsoTriState.msoFalse) AndAlso ((effect.EffectType) > 0) AndAlso (effect.EffectType < 54) Then

                        shapesToShow.Add(effect.Shape)
                    End If
                End If
            Next

            For Each shape As PowerPoint.Shape In shapesToShow
                ' Shapes already hidden by the overlay pass now read as not visible, so no shape
                ' is added to shapesToHide twice.
                If (shape.Visible = MsoTriState.msoTrue) Then
                    shape.Visible = MsoTriState.msoFalse
                    shapesToHide.Add(shape)
                End If
            Next

            source.Export(strSlideShot, "JPG", scalingFactorX, scalingFactorY)

            ' Gives keyboard focus back to the running slide show window after the export, when
            ' one is open.
            If (PPApp.SlideShowWindows.Count > 0) Then
                WindowsAPI.SetFocus(PPApp.SlideShowWindows(1).HWND)
            End If

            If m_slideScreenshots.ContainsKey(id) Then
                m_slideScreenshots.Item(id) = strSlideShot
            Else
                m_slideScreenshots.Item(id) = strSlideShot
            End If
        Catch e As Exception
            ' Can't generate a slide shot. Ignore the error for now.
        Finally
            ' Runs whether or not the export succeeded, so the slide is left with the visibility
            ' it had before.
            For Each shape As PowerPoint.Shape In shapesToHide
                shape.Visible = MsoTriState.msoTrue
            Next
        End Try
    End Sub

    Friend Sub ClearAll()
        ' Removes by taking the first key in sorted order again and again instead of enumerating,
        ' because a SortedDictionary cannot change while it is being enumerated; a missing file is
        ' skipped and its entry is still removed.
        While (m_slideScreenshots.Count > 0)
            Dim strKey As String
            strKey = m_slideScreenshots.Keys.ElementAt(0)
            If File.Exists(m_slideScreenshots.Item(strKey)) Then
                File.Delete(m_slideScreenshots.Item(strKey))
            End If
            m_slideScreenshots.Remove(strKey)
        End While
    End Sub

    ''' <summary>
    ''' Uses the first slide show window, which must be open, scales the capture to fit the hot spot
    ''' limits and saves it as a JPEG named after the id, replacing any earlier file and entry.
    ''' </summary>
    Public Sub CaptureSlideToFile(id As String, fromScreenshot As Boolean)
        Dim slideShowHwnd As IntPtr = PPApp.SlideShowWindows(1).HWND
        Dim scalingFactorX As Single = PPApp.ActivePresentation.PageSetup.SlideWidth
        Dim scalingFactorY As Single = PPApp.ActivePresentation.PageSetup.SlideHeight
        Dim strSlideShot As String = IO.Path.Combine(m_OptionalPresentationPath, id & ".jpg")
        Dim capturedImage As Image
        If (fromScreenshot) Then
            Dim capture As ScreenshotCapture.ScreenshotCapture
            capture = New ScreenshotCapture.ScreenshotCapture
            capturedImage = capture.CaptureWindow(slideShowHwnd)
        Else
            capturedImage = WindowsAPI.CaptureWindow(slideShowHwnd, Nothing)
        End If
        ' One factor for both axes keeps the aspect ratio; with limits of 800 by 600, a 1600 by
        ' 900 capture gives min(0.5, 0.667) = 0.5 and is saved at 800 by 450. A capture smaller
        ' than both limits gets a factor above 1 and is enlarged.
        Dim scaling As Single = Math.Min(Lorvonia.TTSessionLibrary.HotSpotQuestion.MAX_HOTSPOT_WIDTH / capturedImage.Width, Lorvonia.TTSessionLibrary.HotSpotQuestion.MAX_HOTSPOT_HEIGHT / capturedImage.Height)
        Dim scaledImage As Image = TurningControls.DrawingCommon.ScaleImage(capturedImage, New SizeF(scaling, scaling))
        Dim myImageCodecInfo As Imaging.ImageCodecInfo = (From x In Imaging.ImageCodecInfo.GetImageEncoders Where x.FormatID = Imaging.ImageFormat.Jpeg.Guid).FirstOrDefault

        Dim myEncoderParameters As Imaging.EncoderParameters = New Imaging.EncoderParameters(1)
        ' Sets quality 80 on the JPEG encoder's 0 to 100 scale; the encoder is found by the JPEG
        ' format GUID.
        myEncoderParameters.Param(0) = New Imaging.EncoderParameter(Imaging.Encoder.Quality, CLng(80))
        scaledImage.Save(strSlideShot, myImageCodecInfo, myEncoderParameters)
        capturedImage.Dispose()
        scaledImage.Dispose()

        If m_slideScreenshots.ContainsKey(id) Then
            m_slideScreenshots.Item(id) = strSlideShot
        Else
            m_slideScreenshots.Item(id) = strSlideShot
        End If
    End Sub

    ''' <summary>
    ''' Center-crops the source to the target aspect ratio, then stretches the crop onto a new
    ''' bitmap of width by height, which the caller owns.
    ''' </summary>
    Public Function CropAndResizeSlideImage(source As Image, width As Integer, height As Integer) As Image
        Dim result As New Bitmap(width, height)
        Dim g As System.Drawing.Graphics = Graphics.FromImage(result)
        Dim dRatio As Single = width / height
        Dim iScaledWidth As Single
        Dim iScaledHeight As Single
        Dim dLeft As Single
        Dim dTop As Single
        Dim rectSource As Rectangle
        Dim ptUL As Point = New Point(0, 0)
        Dim ptUR As Point = New Point(width, 0)
        Dim ptDL As Point = New Point(0, height)
        ' The three points mark the destination's upper-left, upper-right and lower-left corners,
        ' which DrawImage uses as a parallelogram that covers the whole bitmap.
        Dim ptDest() As Point = {ptUL, ptUR, ptDL}

        If Not (width = source.Width AndAlso height = source.Height) Then
            ' When the target is no wider than the source, the full height is kept and the sides
            ' are trimmed: a 1000 by 500 source going into 400 by 400 has ratio 1 against 2, so a
            ' strip 500 wide starting at x 250 is drawn into the square.
            If dRatio <= CSng(source.Width / source.Height) Then
                iScaledWidth = source.Height * dRatio
                dLeft = source.Width - iScaledWidth
                rectSource = New Rectangle(dLeft / 2, 0, iScaledWidth, source.Height)
                g.DrawImage(source, ptDest, rectSource, GraphicsUnit.Pixel)
            Else
                ' Otherwise the full width is kept and equal bands come off the top and bottom: a
                ' 500 by 1000 source going into 400 by 200 keeps a 500 by 250 strip starting at y
                ' 375.
                iScaledHeight = source.Width / dRatio
                dTop = source.Height - iScaledHeight

                rectSource = New Rectangle(0, (dTop / 2), source.Width, iScaledHeight)
                g.DrawImage(source, ptDest, rectSource, GraphicsUnit.Pixel)
            End If
        Else
            g.DrawImage(source, 0, 0, result.Width + 1, result.Height + 1)
        End If
        Return result
    End Function

    ''' <summary>
    ''' Captures the whole monitor that holds the window rather than the window alone, scales it to
    ''' the hot spot limits and returns the JPEG bytes as a Base64 string.
    ''' </summary>
    Public Function TakeScreenShot(hWnd As IntPtr) As String
        Dim windowRect As Rectangle = ScreenshotCapture.ScreenshotCapture.GetWindowRect(hWnd)
        Dim area As Rectangle = Screen.FromRectangle(windowRect).Bounds
        ' When the window is wider than its monitor, the capture size becomes the window's size
        ' while the origin stays at the monitor's top-left corner.
        If windowRect.Width > area.Width Then
            area.Width = windowRect.Width
            area.Height = windowRect.Height
        End If
        Dim result As Image = New Bitmap(area.Width, area.Height)
        Dim scaling As Single = Math.Min(Lorvonia.TTSessionLibrary.HotSpotQuestion.MAX_HOTSPOT_WIDTH / area.Width, Lorvonia.TTSessionLibrary.HotSpotQuestion.MAX_HOTSPOT_HEIGHT / area.Height)
        Using g As Graphics = Graphics.FromImage(result)
            g.CopyFromScreen(area.Left, area.Top, 0, 0, area.Size)
        End Using
        ' The full-size bitmap is disposed once the scaled copy takes its place in result, and
        ' result itself is disposed after encoding.
        Using fullSize As Image = result
            result = TurningControls.DrawingCommon.ScaleImage(fullSize, New SizeF(scaling, scaling))
        End Using
        Dim returnString As String
        ' return as encoded image string
        Using m As New IO.MemoryStream

            Dim myImageCodecInfo As System.Drawing.Imaging.ImageCodecInfo
            myImageCodecInfo = (From x In System.Drawing.Imaging.ImageCodecInfo.GetImageEncoders Where x.FormatID = System.Drawing.Imaging.ImageFormat.Jpeg.Guid).FirstOrDefault

            Dim myEncoderParameters As System.Drawing.Imaging.EncoderParameters = New System.Drawing.Imaging.EncoderParameters(1)
            myEncoderParameters.Param(0) = New System.Drawing.Imaging.EncoderParameter(System.Drawing.Imaging.Encoder.Quality, CLng(80))

            result.Save(m, myImageCodecInfo, myEncoderParameters)

            returnString = System.Convert.ToBase64String(m.GetBuffer)
        End Using
        result.Dispose()

        Return returnString
    End Function


End Module
