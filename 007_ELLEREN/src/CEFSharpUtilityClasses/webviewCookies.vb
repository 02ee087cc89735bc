Imports CefSharp
Imports System.Net

Namespace CEFSharpUtilityClasses
Friend Class webviewCookies
    Implements ICookieVisitor
    Implements IDisposable

    ''' <summary>
    ''' Holds the converted cookies in visit order. The Cookies property returns this same list, not
    ''' a copy, so callers see later additions.
    ''' </summary>
    Private _cookies As New List(Of System.Net.Cookie)
    Private _isDone As Boolean = False

    Public ReadOnly Property IsDone As Boolean
        Get
            Return _isDone
        End Get
    End Property

    Public ReadOnly Property Cookies As List(Of System.Net.Cookie)
        Get
            Return _cookies
        End Get
    End Property

    ''' <summary>
    ''' count is zero-based, so with total = 3 the calls arrive with count 0, 1 and 2, and the call
    ''' with count 2 sets _isDone.
    ''' </summary>
    Public Function Visit(cookie As CefSharp.Cookie, count As Integer, total As Integer, ByRef deleteCookie As Boolean) As Boolean Implements ICookieVisitor.Visit
        Try

            ' Cookies without a name are skipped, but they still count toward finishing the visit.
            If cookie IsNot Nothing AndAlso Not String.IsNullOrEmpty(cookie.Name) Then
                Dim c As New System.Net.Cookie(cookie.Name, cookie.Value)

                c.Domain = cookie.Domain
                c.Path = cookie.Path
                c.Secure = cookie.Secure

                ' A cookie with no expiry keeps System.Net.Cookie's default Expires.
                If cookie.Expires.HasValue Then
                    c.Expires = cookie.Expires.Value
                End If
                c.HttpOnly = cookie.HttpOnly

                _cookies.Add(c)

            End If

            ' total = 0 covers a store that has no cookies at all.
            If count = total - 1 OrElse total = 0 Then
                _isDone = True
            End If

        Catch ex As Exception
            ' Any exception during conversion marks the visit as finished, so cookies after the
            ' failing one are not collected.
            _isDone = True
        End Try

        ' Returning False once the visit is done tells CEF to stop visiting.
        Return Not _isDone

    End Function

#Region " dispose "

    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
    End Sub

#End Region

End Class
End Namespace
