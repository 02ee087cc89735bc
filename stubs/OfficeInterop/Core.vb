' Stand-in for the Office core interop (Microsoft.Office.Core): ribbon and task pane interfaces that the add-in and its
' host exchange, COM add-in entries, command bars with their buttons, and the shared Mso enums.
Namespace Microsoft.Office.Core

    Public Interface IRibbonUI
        Sub Invalidate()
        Sub InvalidateControl(ControlID As String)
        Sub ActivateTab(ControlID As String)
    End Interface

    Public Interface IRibbonControl
        ReadOnly Property Id As String
    End Interface

    Public Interface IRibbonExtensibility
        Function GetCustomUI(RibbonID As String) As String
    End Interface

    Public Interface ICustomTaskPaneConsumer
        Sub CTPFactoryAvailable(CTPFactoryInst As ICTPFactory)
    End Interface

    Public Interface ICTPFactory
        Function CreateCTP(CTPAxID As String, CTPTitle As String, Optional CTPParentWindow As Object = Nothing) As CustomTaskPane
    End Interface

    ''' <summary>A task pane made by the host's ICTPFactory; the host shows ContentControl while Visible.</summary>
    Public Class CustomTaskPane
        Private _visible As Boolean
        Friend ReadOnly Title As String
        Public ReadOnly Property Window As Object
        Public ReadOnly Property ContentControl As Object
        Public Event VisibleStateChange(CustomTaskPaneInst As CustomTaskPane)
        Friend Sub New(title As String, window As Object, content As Object)
            Me.Title = title
            Me.Window = window
            ContentControl = content
        End Sub
        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                RaiseEvent VisibleStateChange(Me)
            End Set
        End Property
        Public Sub Delete()
            Visible = False
            _Window = Nothing
        End Sub
    End Class

    ''' <summary>A COM add-in as the host lists it.</summary>
    Public Class COMAddIn
        Public Property Guid As String
        Public Property Connect As Boolean
    End Class

    Public Class CommandBars
        Private ReadOnly bars As New Dictionary(Of String, CommandBar)(StringComparer.OrdinalIgnoreCase)
        Default Public ReadOnly Property Item(Index As String) As CommandBar
            Get
                ' A name with no bar gets a new, empty bar here, unlike Office, where CommandBars
                ' raises an error for a name it does not know.
                If Not bars.ContainsKey(Index) Then bars(Index) = New CommandBar
                Return bars(Index)
            End Get
        End Property
    End Class

    Public Class CommandBar
        Public ReadOnly Property Controls As New CommandBarControls
    End Class

    Public Class CommandBarControls
        Inherits Microsoft.Office.Interop.PowerPoint.InMemoryCollection(Of CommandBarButton)
        ''' <summary>
        ''' Type is ignored, and every call adds a CommandBarButton, whereas Office adds a control
        ''' of the type it is given.
        ''' </summary>
        Public Function Add(Optional Type As MsoControlType = MsoControlType.msoControlButton) As CommandBarButton
            Dim b As New CommandBarButton(Me)
            List.Add(b)
            Return b
        End Function
    End Class

    Public Class CommandBarButton
        Private ReadOnly owner As CommandBarControls
        Public Property Caption As String
        Public Property DescriptionText As String
        Public Property Tag As String
        Public Property BeginGroup As Boolean
        Public Property FaceId As Integer
        Public Property Visible As Boolean = True
        Public Event Click(Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)
        Friend Sub New(o As CommandBarControls)
            owner = o
        End Sub
        Public Sub Delete()
            owner.List.Remove(Me)
        End Sub
        ''' <summary>The host's menu item runs the button.</summary>
        Friend Sub Execute()
            Dim cancel As Boolean
            RaiseEvent Click(Me, cancel)
        End Sub
    End Class

End Namespace
