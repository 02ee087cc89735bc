Imports CefSharp


Namespace CEFSharpUtilityClasses
Friend Class myLifeSpanHandler
    Implements ILifeSpanHandler

    ''' <summary>
    ''' Returns True for every browser, the opposite of the library's default answer of False.
    ''' </summary>
    Public Function DoClose(browserControl As IWebBrowser, browser As IBrowser) As Boolean Implements ILifeSpanHandler.DoClose
        Return True
    End Function

    Public Sub OnAfterCreated(browserControl As IWebBrowser, browser As IBrowser) Implements ILifeSpanHandler.OnAfterCreated
        'nada
    End Sub

    Public Sub OnBeforeClose(browserControl As IWebBrowser, browser As IBrowser) Implements ILifeSpanHandler.OnBeforeClose
        'nada
    End Sub

    Public Function OnBeforePopup(browserControl As IWebBrowser, browser As IBrowser, frame As IFrame, targetUrl As String, targetFrameName As String, targetDisposition As WindowOpenDisposition, 
                                  userGesture As Boolean, popupFeatures As IPopupFeatures, windowInfo As IWindowInfo, browserSettings As IBrowserSettings,
                                  ByRef noJavascriptAccess As Boolean, ByRef newBrowser As IWebBrowser) As Boolean Implements ILifeSpanHandler.OnBeforePopup

        'web (http/https) popup calls go to the system's default browser instead.
        Dim popupUri As Uri = Nothing
        ' Only absolute http and https targets are passed on. Relative URLs, strings Uri.TryCreate
        ' rejects and other schemes are ignored; a mailto: target, for example, fails the scheme
        ' check, so nothing opens.
        If Uri.TryCreate(targetUrl, UriKind.Absolute, popupUri) AndAlso (popupUri.Scheme = Uri.UriSchemeHttp OrElse popupUri.Scheme = Uri.UriSchemeHttps) Then
            ' Process.Start with a URL asks the shell to open it, which normally opens the user's
            ' default browser.
            Process.Start(popupUri.AbsoluteUri)
        End If

        ' Returning True cancels the popup whether or not the URL was passed on, so no popup
        ' browser is created inside the application.
        Return True

    End Function

End Class
End Namespace
