Imports Lorvonia.MelveRen.TTRCAW

Public Class ProxyInfo

    Public Property UseProxy As Boolean = False
    Public Property Autodetect As String = "True"
    Public Property Port As String = ""
    Public Property Address As String = ""
    Public Property Auth As String = ""

    ''' <summary>
    ''' The field order is UseProxy;Autodetect;Address;Port;Auth, and Load reads the same order. A
    ''' semicolon inside any value shifts all later fields.
    ''' </summary>
    Public Function Save() As String
        Return UseProxy.ToString & ";" & Autodetect & ";" & Address & ";" & Port & ";" & Auth
    End Function

    Public Sub Load(ByVal sValue As String)
        ' Any failure, such as fewer than five parts or a first part that is not Boolean, is
        ' swallowed. Fields assigned before the failure keep their new values.
        Try
            Dim sSplit() As String = Split(sValue, ";")
            UseProxy = sSplit(0)
            Autodetect = sSplit(1)
            Address = sSplit(2)
            Port = sSplit(3)
            Auth = sSplit(4)
        Catch ex As Exception

        End Try
    End Sub

End Class
