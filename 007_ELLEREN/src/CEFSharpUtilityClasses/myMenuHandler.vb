Imports CefSharp

Namespace CEFSharpUtilityClasses
Friend Class myMenuHandler
    Implements IContextMenuHandler

    Public Sub OnBeforeContextMenu(browserControl As IWebBrowser, browser As IBrowser, frame As IFrame, parameters As IContextMenuParams, model As IMenuModel) Implements IContextMenuHandler.OnBeforeContextMenu
        'remove the view source, navigation and print context menu items
        model.Remove(CefMenuCommand.ViewSource)
        ' IMenuModel.Remove returns False when the id is absent and that result is ignored, so a
        ' menu that lacks any of these items is left as it is.
        model.Remove(CefMenuCommand.Back)
        model.Remove(CefMenuCommand.Forward)
        model.Remove(CefMenuCommand.Print)

        'if only a single hidden entry (-1) is left, clear the menu entirely
        If model.Count = 1 Then
            ' Worked example: a menu holding Back, Forward, a -1 entry and Print shrinks to that
            ' one -1 entry, so Count is 1 and Clear runs. An empty model shows no menu at all.
            If CInt(model.GetCommandIdAt(0)) = -1 Then
                model.Clear()
            End If
        End If
    End Sub

    Public Function OnContextMenuCommand(browserControl As IWebBrowser, browser As IBrowser, frame As IFrame, parameters As IContextMenuParams, commandId As CefMenuCommand, eventFlags As CefEventFlags) As Boolean Implements IContextMenuHandler.OnContextMenuCommand
        ' False leaves each remaining command to the browser's default handling.
        Return False
    End Function

    Public Sub OnContextMenuDismissed(browserControl As IWebBrowser, browser As IBrowser, frame As IFrame) Implements IContextMenuHandler.OnContextMenuDismissed
        'nada
    End Sub

    Public Function RunContextMenu(browserControl As IWebBrowser, browser As IBrowser, frame As IFrame, parameters As IContextMenuParams, model As IMenuModel, callback As IRunContextMenuCallback) As Boolean Implements IContextMenuHandler.RunContextMenu
        ' False lets the browser display the trimmed menu itself instead of a custom menu UI.
        Return False
    End Function
End Class
End Namespace
