' Defines the ResponseWare login information slide on the non-polling base; it reports itself as
' an information slide, and IsNonPollingSlide returns False. Apart from its name and type, its
' overrides either defer to the base or are empty.
Imports Microsoft.Office.Interop.PowerPoint

Public Class TPResponseWareSlide
    Inherits TPNonPollingSlide


    Public Overrides ReadOnly Property IsNonPollingSlide As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property IsInformationSlide As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Skips the base, so loading does not store the slide in _slide.
    ''' </summary>
    Public Overrides Sub LoadSlide(ByRef oSlide As Slide)

    End Sub

    Friend Sub CreateSlide(ByVal oSlide As Slide)

    End Sub

    Public Overrides ReadOnly Property Name As String
        Get
            Return "ResponseWare Login"
        End Get
    End Property

    Public Overrides ReadOnly Property SlideType As ITPSlide.TPSlideType
        Get
            Return ITPSlide.TPSlideType.ResponseWareSlide
        End Get
    End Property

    Public Overrides Sub ResetSlide()
        MyBase.ResetSlide()

    End Sub

    Public Overrides Sub HandleSlideOpen()
        MyBase.HandleSlideOpen()

    End Sub

    Public Overrides Sub HandleSlideClose()
        MyBase.HandleSlideClose()

    End Sub
End Class
