' Holds a numeric answer parsed from text. Text that cannot be parsed is kept raw and marks the
' response invalid, and both Response and ReportResponse return either the number or that text.
Imports System.Globalization
Imports Newtonsoft.Json

Public Class NumericResponse
  Inherits TTResponse

    Private _response As Double = 0.0R
    Private _invalidResponse As String = Nothing
    Private _NumericStyle As NumberStyles = Globalization.NumberStyles.Float
    Private Shared _DefaultCulture As CultureInfo = CultureInfo.InvariantCulture
    Private Shared _CommaCulture As New CultureInfo("fr-FR")
    Public Overrides Property Response As String
        Get
            If Invalid Then
                Return _invalidResponse
            Else
                Return _response
            End If
        End Get
        Friend Set(value As String)
            _invalidResponse = Nothing
            ' Tries the current culture, then invariant, then fr-FR. For example, "3,5" on an
            ' en-US thread fails the first two and parses as 3.5 under fr-FR. A failed TryParse
            ' leaves _response at 0.
            If Double.TryParse(value, _NumericStyle, System.Threading.Thread.CurrentThread.CurrentCulture, _response) Then
                Invalid = False
            ElseIf Double.TryParse(value, _NumericStyle, _DefaultCulture, _response) Then
                Invalid = False
            ElseIf Double.TryParse(value, _NumericStyle, _CommaCulture, _response) Then
                Invalid = False
            Else
                _invalidResponse = value
                Invalid = True
            End If
        End Set
    End Property
    <Newtonsoft.Json.JsonIgnoreAttribute>
    Public Overrides ReadOnly Property ReportResponse As String
        Get
            Return Response
        End Get
    End Property

End Class
