Imports CefSharp

Namespace CEFSharpUtilityClasses
Friend Class myKeyboardHandler
    Implements IKeyboardHandler

    Public Event OfflineShortCutPreseed()

    ''' <summary>
    ''' Returning False marks the key event as not handled, so the browser processes keys normally.
    ''' </summary>
    Public Function OnKeyEvent(browserControl As IWebBrowser, browser As IBrowser, type As KeyType, windowsKeyCode As Integer, nativeKeyCode As Integer, modifiers As CefEventFlags, isSystemKey As Boolean) As Boolean Implements IKeyboardHandler.OnKeyEvent
        Return False
    End Function

    ''' <summary>
    ''' Returning False without setting isKeyboardShortcut lets keys reach the page, and no shortcut
    ''' is intercepted here.
    ''' </summary>
    Public Function OnPreKeyEvent(browserControl As IWebBrowser, browser As IBrowser, type As KeyType, windowsKeyCode As Integer, nativeKeyCode As Integer, modifiers As CefEventFlags, isSystemKey As Boolean, ByRef isKeyboardShortcut As Boolean) As Boolean Implements IKeyboardHandler.OnPreKeyEvent
        Return False
    End Function

End Class
End Namespace
