' Carries a point answer together with the ID of the responding device, exposing the coordinates
' as X and Y and as the raw PointF.
Imports System.Drawing

Public Class PointResponse

    Public DeviceId As String
    Private _point As New PointF

    Public Sub New()
    End Sub
    Public Sub New(point As PointF)
        _point = point
    End Sub

    Public ReadOnly Property InnerPoint As PointF
        Get
            Return _point
        End Get
    End Property

    ''' <summary>
    ''' The setters change the private field in place, while InnerPoint returns a copy.
    ''' </summary>
    Public Property X As Single
        Get
            Return _point.X
        End Get
        Set(value As Single)
            _point.X = value
        End Set
    End Property
    Public Property Y As Single
        Get
            Return _point.Y
        End Get
        Set(value As Single)
            _point.Y = value
        End Set
    End Property

End Class
