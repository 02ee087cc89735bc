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

    ''' <summary>Fills r with b, rounding the given corners with the given radius.</summary>
    Public Sub FillRoundedRectangle(ByVal g As Graphics, ByVal r As Rectangle, ByVal radius As Integer, ByVal b As Brush, ByVal which As Corners)
        Using path = RoundedPath(r, radius, which)
            g.FillPath(b, path)
        End Using
    End Sub

    ''' <summary>Outlines r with p, rounding the given corners with the given radius.</summary>
    Public Sub DrawRoundedRectangle(ByVal g As Graphics, ByVal r As Rectangle, ByVal radius As Integer, ByVal p As Pen, ByVal which As Corners)
        Using path = RoundedPath(r, radius, which)
            g.DrawPath(p, path)
        End Using
    End Sub

    Private Function RoundedPath(ByVal r As Rectangle, ByVal radius As Integer, ByVal which As Corners) As GraphicsPath
        Dim path As New GraphicsPath
        ' The diameter is capped by the shorter side, so a large radius gives a pill.
        Dim d = Math.Min(radius * 2, Math.Min(r.Width, r.Height))
        If d <= 0 Then
            path.AddRectangle(r)
            Return path
        End If
        If (which And Corners.TopLeft) <> 0 Then path.AddArc(r.X, r.Y, d, d, 180, 90) Else path.AddLine(r.X, r.Y, r.X, r.Y)
        If (which And Corners.TopRight) <> 0 Then path.AddArc(r.Right - d, r.Y, d, d, 270, 90) Else path.AddLine(r.Right, r.Y, r.Right, r.Y)
        If (which And Corners.BottomRight) <> 0 Then path.AddArc(r.Right - d, r.Bottom - d, d, d, 0, 90) Else path.AddLine(r.Right, r.Bottom, r.Right, r.Bottom)
        If (which And Corners.BottomLeft) <> 0 Then path.AddArc(r.X, r.Bottom - d, d, d, 90, 90) Else path.AddLine(r.X, r.Bottom, r.X, r.Bottom)
        path.CloseFigure()
        Return path
    End Function

End Module
