Imports System.Windows

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class TTMessageControl
    Inherits System.Windows.Controls.UserControl
    Implements Global.System.Windows.Markup.IComponentConnector

    Friend WithEvents MessageControl As Global.TTMessaging.TTMessageControl

    Friend WithEvents Grid1 As Global.System.Windows.Controls.Grid

    Friend WithEvents colLeft As Global.System.Windows.Controls.ColumnDefinition

    Friend WithEvents colSpliter As Global.System.Windows.Controls.ColumnDefinition

    Friend WithEvents colRight As Global.System.Windows.Controls.ColumnDefinition

    Friend WithEvents lblInActive As Global.System.Windows.Controls.TextBlock

    Friend WithEvents dckLeft As Global.System.Windows.Controls.DockPanel

    Friend WithEvents txtSearchPlaceholder As Global.System.Windows.Controls.TextBlock

    Friend WithEvents txtSearch As Global.System.Windows.Controls.TextBox

    Friend WithEvents itemAllChat As Global.System.Windows.Controls.ContentControl

    Friend WithEvents itemEveryone As Global.System.Windows.Controls.ContentControl

    Friend WithEvents lstRecipients As Global.System.Windows.Controls.ListBox

    Friend WithEvents lstSearch As Global.System.Windows.Controls.ListBox

    Friend WithEvents grdSplitter As Global.System.Windows.Controls.GridSplitter

    Friend WithEvents dckRight As Global.System.Windows.Controls.DockPanel

    Friend WithEvents txtMessageHeader As Global.System.Windows.Controls.TextBlock

    Friend WithEvents uiScaleSlider As Global.System.Windows.Controls.Slider

    Friend WithEvents txtMessagePlaceholder As Global.System.Windows.Controls.TextBlock

    Friend WithEvents txtMessage As Global.System.Windows.Controls.TextBox

    Friend WithEvents chkShowEvents As Global.System.Windows.Controls.CheckBox

    Friend WithEvents btnSendMessage As Global.System.Windows.Controls.Button

    Friend WithEvents txtButtonSendMessageText As Global.System.Windows.Controls.TextBlock

    Friend WithEvents brdMessages As Global.System.Windows.Controls.Border

    Friend WithEvents txtAlert As Global.System.Windows.Controls.TextBlock

    Friend WithEvents scrMessages As Global.System.Windows.Controls.ScrollViewer

    Friend WithEvents lstMessages As Global.System.Windows.Controls.ItemsControl

    Private _contentLoaded As Boolean

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0")>  _
    Public Sub InitializeComponent() Implements Global.System.Windows.Markup.IComponentConnector.InitializeComponent
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = true
        Dim resourceLocater As System.Uri = New System.Uri("/TTMessaging;component/ttmessagecontrol.xaml", System.UriKind.Relative)
        System.Windows.Application.LoadComponent(Me, resourceLocater)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)>  _
    Sub System_Windows_Markup_IComponentConnector_Connect(ByVal connectionId As Integer, ByVal target As Object) Implements Global.System.Windows.Markup.IComponentConnector.Connect
        If (connectionId = 1) Then
            Me.MessageControl = CType(target,Global.TTMessaging.TTMessageControl)
            Return
        End If
        If (connectionId = 2) Then
            Me.Grid1 = CType(target,Global.System.Windows.Controls.Grid)
            Return
        End If
        If (connectionId = 3) Then
            Me.colLeft = CType(target,Global.System.Windows.Controls.ColumnDefinition)
            Return
        End If
        If (connectionId = 4) Then
            Me.colSpliter = CType(target,Global.System.Windows.Controls.ColumnDefinition)
            Return
        End If
        If (connectionId = 5) Then
            Me.colRight = CType(target,Global.System.Windows.Controls.ColumnDefinition)
            Return
        End If
        If (connectionId = 6) Then
            Me.lblInActive = CType(target,Global.System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 7) Then
            Me.dckLeft = CType(target,Global.System.Windows.Controls.DockPanel)
            Return
        End If
        If (connectionId = 8) Then
            Me.txtSearchPlaceholder = CType(target,Global.System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 9) Then
            Me.txtSearch = CType(target,Global.System.Windows.Controls.TextBox)
            Return
        End If
        If (connectionId = 10) Then
            Me.itemAllChat = CType(target,Global.System.Windows.Controls.ContentControl)
            Return
        End If
        If (connectionId = 11) Then
            Me.itemEveryone = CType(target,Global.System.Windows.Controls.ContentControl)
            Return
        End If
        If (connectionId = 12) Then
            Me.lstRecipients = CType(target,Global.System.Windows.Controls.ListBox)
            Return
        End If
        If (connectionId = 13) Then
            Me.lstSearch = CType(target,Global.System.Windows.Controls.ListBox)
            Return
        End If
        If (connectionId = 14) Then
            Me.grdSplitter = CType(target,Global.System.Windows.Controls.GridSplitter)
            Return
        End If
        If (connectionId = 15) Then
            Me.dckRight = CType(target,Global.System.Windows.Controls.DockPanel)
            Return
        End If
        If (connectionId = 16) Then
            Me.txtMessageHeader = CType(target,Global.System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 17) Then
            Me.uiScaleSlider = CType(target,Global.System.Windows.Controls.Slider)
            Return
        End If
        If (connectionId = 18) Then
            Me.txtMessagePlaceholder = CType(target,Global.System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 19) Then
            Me.txtMessage = CType(target,Global.System.Windows.Controls.TextBox)
            Return
        End If
        If (connectionId = 20) Then
            Me.chkShowEvents = CType(target,Global.System.Windows.Controls.CheckBox)
            Return
        End If
        If (connectionId = 21) Then
            Me.btnSendMessage = CType(target,Global.System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 22) Then
            Me.txtButtonSendMessageText = CType(target,Global.System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 23) Then
            Me.brdMessages = CType(target,Global.System.Windows.Controls.Border)
            Return
        End If
        If (connectionId = 24) Then
            Me.txtAlert = CType(target,Global.System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 25) Then
            Me.scrMessages = CType(target,Global.System.Windows.Controls.ScrollViewer)
            Return
        End If
        If (connectionId = 26) Then
            Me.lstMessages = CType(target,Global.System.Windows.Controls.ItemsControl)
            Return
        End If
        Me._contentLoaded = true
    End Sub
End Class
