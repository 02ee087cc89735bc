' Captures a window's picture (the slide show's, for the web channel's slide image).
Imports System.Runtime.InteropServices

Namespace Global.ScreenshotCapture

    Public Class ScreenshotCapture

        <StructLayout(LayoutKind.Sequential)>
        Private Structure RECT
            Public Left, Top, Right, Bottom As Integer
        End Structure
        Private Declare Function GetWindowRectApi Lib "user32.dll" Alias "GetWindowRect" (ByVal hWnd As IntPtr, ByRef lpRect As RECT) As Boolean

        ''' <summary>The window's bounds on the screen (a window of this program's own, or through the system).</summary>
        Public Shared Function GetWindowRect(ByVal hWnd As IntPtr) As Rectangle
            Dim oControl As Control = Control.FromHandle(hWnd)
            If oControl IsNot Nothing Then Return oControl.RectangleToScreen(oControl.ClientRectangle)
            Dim r As RECT
            GetWindowRectApi(hWnd, r)
            Return Rectangle.FromLTRB(r.Left, r.Top, r.Right, r.Bottom)
        End Function

        ''' <summary>The window as it shows: drawn by itself when it is this program's, else copied from the screen.</summary>
        Public Function CaptureWindow(ByVal hWnd As IntPtr) As Image
            Dim oControl As Control = Control.FromHandle(hWnd)
            If oControl IsNot Nothing Then
                Dim oImage As New Bitmap(Math.Max(1, oControl.Width), Math.Max(1, oControl.Height))
                oControl.DrawToBitmap(oImage, New Rectangle(0, 0, oImage.Width, oImage.Height))
                Return oImage
            End If
            Dim oBounds As Rectangle = GetWindowRect(hWnd)
            Dim oShot As New Bitmap(Math.Max(1, oBounds.Width), Math.Max(1, oBounds.Height))
            Using g As Graphics = Graphics.FromImage(oShot)
                g.CopyFromScreen(oBounds.Location, Point.Empty, oShot.Size)
            End Using
            Return oShot
        End Function

    End Class

End Namespace
