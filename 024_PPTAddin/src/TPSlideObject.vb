' Gives slide objects a shared base and helpers for drawing text as a picture fill. Subclasses
' supply the add, format and animation steps. ReinsertObject calls the subclass's AddObject after
' saving the details of the shape being replaced. WriteTextImageToShape calls WriteTextToImage to
' draw centred text on a transparent PNG in the temp folder, loads that file as the shape's
' picture fill, then deletes it. ClearImageOnShape puts a solid fill back in place of the picture.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Text
Imports System.Drawing.Drawing2D
Imports System.IO
Imports TPSlideType = PPTAddin.ITPSlide.TPSlideType
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Core
Public MustInherit Class TPSlideObject
    Implements iTPSlideObject

    ''' <summary>
    ''' Set only while ReinsertObject's AddObject call runs; Nothing before and after that call.
    ''' </summary>
    Protected originalShape As ShapeDetails
    Protected oldShapeDetails As ShapeDetails = Nothing

    Public MustOverride ReadOnly Property SlideObjectType As iTPSlideObject.TpSlideObjectType Implements iTPSlideObject.SlideObjectType
    Public MustOverride Sub AddObject(ByVal question As Lorvonia.TTSessionLibrary.TTQuestion, ByRef slide As TPPollingSlide) Implements iTPSlideObject.AddObject
    ''' <summary>
    ''' Replaces an existing shape: its details are captured first so they are available to
    ''' AddObject, then cleared so later plain AddObject calls do not see them.
    ''' </summary>
    Public Sub ReinsertObject(ByVal original As PowerPoint.Shape, ByVal question As Lorvonia.TTSessionLibrary.TTQuestion, ByRef slide As TPPollingSlide)
        originalShape = New ShapeDetails(original)
        Me.AddObject(question, slide)
        originalShape = Nothing
    End Sub

    Public MustOverride Sub FormatObject(ByRef slide As PowerPoint.Slide, ByVal slideType As TPSlideType) Implements iTPSlideObject.FormatObject
    Public MustOverride Sub AddAnimation(ByRef Slide As TPPollingSlide, ByRef slideShape As PowerPoint.Shape, ByVal triggerWithPrevious As Boolean) Implements iTPSlideObject.AddAnimation
    Public MustOverride Sub PositionAnimationEffect(ByRef Slide As TPPollingSlide, ByVal myEffect As PowerPoint.Effect) Implements iTPSlideObject.PositionAnimationEffect

    ''' <summary>
    ''' For a group, uses the first item whose name contains "Text" (case-sensitive); if none
    ''' matches, the group shape itself is used. The bitmap is 1.5 times the shape size, e.g. a 200
    ''' x 100 shape gives a 300 x 150 image.
    ''' </summary>
    Friend Shared Sub WriteTextImageToShape(ByVal shape As PowerPoint.Shape, ByVal text As String)

        'If this is a group item then lets find the Text box
        If shape.Type = MsoShapeType.msoGroup Then
            For count = 1 To shape.GroupItems.Count
                If shape.GroupItems.Item(count).Name.Contains("Text") Then
                    shape = shape.GroupItems.Item(count)
                    Exit For
                End If
            Next
        End If

        ' Font face, size and colour come from the shape's own text, drawn in bold.
        Dim fallbackFont As New Font(shape.TextEffect.FontName, shape.TextEffect.FontSize, FontStyle.Bold)
        Dim fallbackColor As Color = Color.FromArgb(TPChart.FixColor(shape.TextFrame.TextRange.Font.Color.RGB))
        ' Any failure here is logged and not rethrown, so the fill is still made visible below.
        Try
            Dim filename As String = WriteTextToImage(text, fallbackFont, fallbackColor, CInt(shape.Width * 1.5), CInt(shape.Height * 1.5))
            shape.Fill.UserPicture(filename)
            File.Delete(filename)
        Catch ex As Exception
            'unable to write image for this Shape
            TTLog.LogMessage(TTLog.LogEventType.ErrorEvent, ex.Message, ex.StackTrace.ToString)
        End Try
        fallbackFont.Dispose()
        shape.Fill.Visible = MsoTriState.msoTrue

    End Sub

    ''' <summary>
    ''' Same as the overload above, but with a caller-chosen font size and exact bitmap size instead
    ''' of 1.5 times the shape.
    ''' </summary>
    Friend Shared Sub WriteTextImageToShape(ByVal shape As PowerPoint.Shape, ByVal text As String, ByVal fontsize As Single, ByVal color As Color, ByVal width As Integer, ByVal height As Integer)

        'If this is a group item then lets find the Text box
        If shape.Type = MsoShapeType.msoGroup Then
            For count = 1 To shape.GroupItems.Count
                If shape.GroupItems.Item(count).Name.Contains("Text") Then
                    shape = shape.GroupItems.Item(count)
                    Exit For
                End If
            Next
        End If

        Dim fallbackFont As New Font(shape.TextEffect.FontName, fontsize, FontStyle.Bold)
        Dim fallbackColor As Color = Color.FromArgb(TPChart.FixColor(shape.TextFrame.TextRange.Font.Color.RGB))
        Try
            Dim filename As String = WriteTextToImage(text, fallbackFont, fallbackColor, width, height)
            shape.Fill.UserPicture(filename)
            File.Delete(filename)
        Catch ex As Exception
            'unable to write image for this Shape
            TTLog.LogMessage(TTLog.LogEventType.ErrorEvent, ex.Message, ex.StackTrace.ToString)
        End Try
        fallbackFont.Dispose()
        shape.Fill.Visible = MsoTriState.msoTrue

    End Sub

    ''' <summary>
    ''' Switches the fill back to a solid fill, which replaces a picture set by
    ''' WriteTextImageToShape.
    ''' </summary>
    Friend Shared Sub ClearImageOnShape(ByVal shape As PowerPoint.Shape)
        shape.Fill.Solid()
    End Sub

    ''' <summary>
    ''' Returns the path of a new PNG that the caller must delete. The text is centred both ways
    ''' within the full bitmap and wraps inside that rectangle.
    ''' </summary>
    Friend Shared Function WriteTextToImage(ByVal text As String, myFont As Font, color As Color, ByVal width As Integer, ByVal height As Integer) As String

        Dim img As Bitmap = New Bitmap(width, height, PixelFormat.Format32bppArgb)
        ' Keeps the background transparent, so only the drawn text covers the shape.
        img.MakeTransparent()
        img.SetResolution(96, 96)
        Dim sf As StringFormat = New StringFormat
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center
        Dim g As Graphics = Graphics.FromImage(img)
        g.TextRenderingHint = TextRenderingHint.AntiAlias
        g.SmoothingMode = SmoothingMode.AntiAlias
        g.InterpolationMode = InterpolationMode.HighQualityBicubic
        g.PixelOffsetMode = PixelOffsetMode.HighQuality

        Using textBrush As New SolidBrush(color)
            g.DrawString(text, myFont, textBrush, New RectangleF(0, 0, img.Width, img.Height), sf)
        End Using
        g.Dispose()
        sf.Dispose()

        ' A GUID file name keeps separate calls from overwriting each other's temp files.
        Dim filePath As String = System.IO.Path.GetTempPath + Guid.NewGuid.ToString + ".png"
        img.Save(filePath, ImageFormat.Png)
        img.Dispose()

        Return filePath

    End Function

End Class
