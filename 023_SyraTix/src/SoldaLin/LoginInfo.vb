' Keeps one frmLoginInfo that is created on first use, so the rest of the program can show, hide,
' dock and query it through shared members without holding the form. UpdateLoginInfo is the entry
' point. On first use it builds the form from AnywhereObject.ConnectionInfo, and after that it
' only pushes the latest text into Message. While no form exists, most other members do nothing or
' return a default. Destroy disposes the form so that the next update builds a new one.
Imports TTSessionLibrary.SessionMgr
Imports TTSessionLibrary.ConnectMgr
Imports TTSessionLibrary

Namespace SoldaLin
Public Module LoginInfo
    Private oLoginInfo As frmLoginInfo

    Sub UpdateLoginInfo()
        If IsNothing(oLoginInfo) Then
            oLoginInfo = New frmLoginInfo(AnywhereObject.ConnectionInfo)
        Else
            ' The Message setter repaints at once, so the font and height are fitted again for the
            ' new text.
            oLoginInfo.Message = AnywhereObject.ConnectionInfo
        End If
    End Sub

    Public Property TopMost() As Boolean
        Get
            ' Reports True while no form has been created yet.
            If IsNothing(oLoginInfo) Then Return True
            Return oLoginInfo.TopMost
        End Get
        Set(ByVal value As Boolean)
            If Not IsNothing(oLoginInfo) Then oLoginInfo.TopMost = value
        End Set
    End Property

    Public Sub BringToFront()
        If IsNothing(oLoginInfo) Then Exit Sub
    End Sub

    Public Sub DisplayLoginInfo()

        UpdateLoginInfo()

        ' A docked form normally sits under the main form; when the main form is minimized, the
        ' panel is placed at the screen origin instead.
        If oLoginInfo.IsDocked Then
            If AnywhereObject.MainForm.WindowState = FormWindowState.Minimized Then
                oLoginInfo.Top = 0
                oLoginInfo.Left = 0
            End If
        End If

        oLoginInfo.Visible = True

    End Sub
    Public Sub HideLoginInfo()
        UpdateLoginInfo()
        If Not IsNothing(oLoginInfo) Then
            oLoginInfo.Visible = False
        End If
    End Sub

    Public ReadOnly Property IsDocked() As Boolean
        Get
            ' A disposed form counts as undocked, in the same way as a missing one.
            If IsNothing(oLoginInfo) OrElse oLoginInfo.IsDisposed Then
                Return False
            End If
            Return oLoginInfo.IsDocked
        End Get
    End Property

    Public Sub Dock()
        If (Not IsNothing(oLoginInfo)) Then
            oLoginInfo.PerformDock()
        End If
    End Sub

    Public Sub Undock()
        If (Not IsNothing(oLoginInfo)) Then
            oLoginInfo.Undock()
        End If
    End Sub

    Public Sub Destroy()
        If Not IsNothing(oLoginInfo) Then
            oLoginInfo.Dispose()
        End If
        oLoginInfo = Nothing
    End Sub

End Module
End Namespace
