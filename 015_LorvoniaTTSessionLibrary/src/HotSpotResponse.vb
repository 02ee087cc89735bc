' Holds a two-coordinate answer parsed from "x|y" text. SetPointResponse, also reached through the
' Response setter, either fills Point or marks the response invalid and keeps the raw text. The
' display, report and stored properties then return either that raw text or text built from Point
' and State.
Imports System.Drawing
Imports System.Globalization

Public Class HotSpotResponse
  Inherits TTResponse

    ''' <summary>
    ''' Set only when parsing fails, so the getters can return the raw input unchanged.
    ''' </summary>
    Private _invalidResponse As String = Nothing
    Private _NumericStyle As NumberStyles = Globalization.NumberStyles.Float
    Private Shared _DefaultCulture As CultureInfo = CultureInfo.InvariantCulture
    Private Shared _CommaCulture As New CultureInfo("fr-FR")
    Private Const responseDisplay As String = "( {0}, {1} )"

    ''' <summary>
    ''' Kept as a field, so X, Y and SetPointResponse change it in place rather than a copy of the
    ''' structure.
    ''' </summary>
    Friend Point As New PointF
    Friend Group As HotSpotGroup = Nothing
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Text with fewer than two parts throws on sa(1). That, and any parse failure, is caught here
    ''' and marks the response invalid. Parts after the second are ignored.
    ''' </summary>
    Public Sub SetPointResponse(response As String)
        Try
            Dim sa As String() = Split(response, "|")
            ' StoredResponse formats with the current culture. Parsing accepts either a dot or a
            ' comma decimal separator, so the "x|y" text reads back across cultures.
            Point = New PointF(ParseCoordinate(sa(0)), ParseCoordinate(sa(1)))
            Invalid = False
        Catch ex As Exception
            Invalid = True
            _invalidResponse = response
        End Try
    End Sub
    ''' <summary>
    ''' Tries the invariant culture first, then fr-FR. For example, "12,5" fails the invariant parse
    ''' because Float style allows no group separators, then reads as 12.5 under fr-FR. If both
    ''' fail, CSng converts under the current culture and throws on bad text, which SetPointResponse
    ''' catches.
    ''' </summary>
    Friend Shared Function ParseCoordinate(text As String) As Single
        Dim value As Single
        If Single.TryParse(text, NumberStyles.Float, _DefaultCulture, value) Then Return value
        If Single.TryParse(text, NumberStyles.Float, _CommaCulture, value) Then Return value
        Return CSng(text)
    End Function
    Public ReadOnly Property PointResponse() As PointResponse
        Get
            ' PointF is a structure, so the result holds a copy. DeviceId is Nothing when there is
            ' no Responder.
            Return New PointResponse(Point) With {.DeviceId = Me.Responder?.DeviceID}
        End Get
    End Property
    Public Property X As Single
        Get
            Return Point.X
        End Get
        Set(value As Single)
            Point.X = value
        End Set
    End Property
    Public Property Y As Single
        Get
            Return Point.Y
        End Get
        Set(value As Single)
            Point.Y = value
        End Set
    End Property
    Public Overrides Property Response As String
        Get
            If Invalid Then
                Return _invalidResponse
            Else
                Return My.Resources.Localization.Responded
            End If
        End Get
        Friend Set(value As String)
            SetPointResponse(value)
        End Set
    End Property
    Public Overrides ReadOnly Property ReportResponse As String
        Get
            If Invalid Then
                Return _invalidResponse
            Else
                If Me.State = TTValueType.Correct Then
                    Return My.Resources.Localization.Correct
                ElseIf Me.State = TTValueType.Incorrect Then
                    Return My.Resources.Localization.Incorrect
                Else
                    Return My.Resources.Localization.Responded
                End If
            End If
        End Get
    End Property
    Public Overrides ReadOnly Property StoredResponse As String
        Get
            If Invalid Then
                Return _invalidResponse
            Else
                Return Point.X & "|" & Point.Y
            End If
        End Get
    End Property
End Class
