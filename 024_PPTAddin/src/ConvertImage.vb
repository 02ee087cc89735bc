' Subclasses AxHost only to reach its protected shared helpers, which convert between a .NET Image
' and a COM stdole.IPictureDisp in either direction.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports System.Drawing
Public Class ConvertImage
    Inherits AxHost

    Sub New()
        MyBase.New("59EE46BA-677D-4d20-BF10-8D8067CB8B33")
    End Sub

    ' add supporting methods to convert between image /IPictureDisp objects
    Public Shared Function ImageToIPicture(ByVal image As Image) As stdole.IPictureDisp
        Return CType(AxHost.GetIPictureFromPicture(image), stdole.IPictureDisp)
    End Function

    Public Shared Function IPictureToImage(ByVal image As stdole.IPictureDisp) As Image
        Return AxHost.GetPictureFromIPicture(image)
    End Function

End Class
