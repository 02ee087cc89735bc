''' <summary>
''' Drawing helpers shared by the program's controls and libraries.
''' </summary>
Public Module DrawingCommon

    ''' <summary>
    ''' Returns a copy of img scaled by factor (width by factor.Width, height by factor.Height).
    ''' </summary>
    Public Function ScaleImage(ByVal img As Image, ByVal factor As SizeF) As Image
        If img Is Nothing Then Return Nothing
        Dim w = Math.Max(1, CInt(Math.Round(img.Width * factor.Width)))
        Dim h = Math.Max(1, CInt(Math.Round(img.Height * factor.Height)))
        Dim result As New Bitmap(w, h)
        Using g = Graphics.FromImage(result)
            g.InterpolationMode = InterpolationMode.HighQualityBicubic
            g.DrawImage(img, New Rectangle(0, 0, w, h))
        End Using
        Return result
    End Function

    ''' <summary>
    ''' Same as ScaleImage, and the copy keeps the resolution (DPI) of img.
    ''' </summary>
    Public Function ScaleImageAndDPI(ByVal img As Image, ByVal factor As SizeF) As Image
        Dim result = ScaleImage(img, factor)
        If result IsNot Nothing Then CType(result, Bitmap).SetResolution(img.HorizontalResolution, img.VerticalResolution)
        Return result
    End Function

End Module
