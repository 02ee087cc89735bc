' Hosts a reports user control as a child form of a shell that works with it through the
' iTTPhoenixChild interface. The host calls InitializeForm to hand over the session. The form
' passes the control's Close event on as CloseMe so the host can remove it.
Imports Turning.TTReports
Public Class frmReportsViewer
    Implements CYVIRO.iTTPhoenixChild


    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' The report list, the shared settings and the session are all handed to the control before it
    ''' is asked to display a report.
    ''' </summary>
    Public Sub InitializeForm(ByVal oSession As Object, ByVal oSessionInfo As Object)
        ucTTReports.LoadAvailableReports()
        ucTTReports.SetSettings(Common.g_oSettings)
        ucTTReports.SetSession(oSession, oSessionInfo)
        ucTTReports.DisplayReport()
    End Sub

#Region "iTTPhoenixChild"
    'Handles form events
    Event CloseMe() Implements CYVIRO.iTTPhoenixChild.CloseMe
    ''' <summary>
    ''' These auto-properties are never assigned here, so they stay False and Nothing.
    ''' </summary>
    Public ReadOnly Property HasHelpLink As Boolean Implements CYVIRO.iTTPhoenixChild.HasHelpLink
    Public ReadOnly Property HelpLink As String Implements CYVIRO.iTTPhoenixChild.HelpLink
    Public ReadOnly Property HelpLinkText As String Implements CYVIRO.iTTPhoenixChild.HelpLinkText
    Event ShowAltForm(ByVal oNewForm As CYVIRO.iTTPhoenixChild) Implements CYVIRO.iTTPhoenixChild.ShowAltForm
    Event ShowSubForm(ByVal oNewForm As CYVIRO.iTTPhoenixChild) Implements CYVIRO.iTTPhoenixChild.ShowSubForm
    Event StatusChange(ByVal StateType As CYVIRO.iTTPhoenixChild.eTTStateType, ByVal StateText As String) Implements CYVIRO.iTTPhoenixChild.StatusChange

    'Requests to close form.  Return TRUE/FALSE.
    Function RequestClose() As Boolean Implements CYVIRO.iTTPhoenixChild.RequestClose
        ' This form never blocks a close request, so the host can always close it.
        Return True
    End Function
    'Receives state info
    Sub StateChange(ByVal stateChange As CYVIRO.iTTPhoenixChild.eTTStateType) Implements CYVIRO.iTTPhoenixChild.StateChange
    End Sub

    Private Sub CloseReports() Handles ucTTReports.Close
        RaiseEvent CloseMe()
    End Sub

    Public Sub ShowingAgain() Implements CYVIRO.iTTPhoenixChild.ShowingAgain
    End Sub

    Sub DisplayHelp() Implements CYVIRO.iTTPhoenixChild.DisplayHelp
        TTUserControls.frmHelp.DisplayHelp(TTUserControls.frmHelp.eHelpType.Reports)
    End Sub

#End Region

End Class
