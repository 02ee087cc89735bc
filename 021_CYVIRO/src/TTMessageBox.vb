' Builds a modal dialog from a TTMessageBoxDetails: a title, a message, an optional suppress check
' box and one button per action. Display creates, shows and disposes the dialog. The clicked
' button's action is written back into the details as Result and also becomes the dialog result.
' The check box state goes into SuppressState, so callers read both from the details object they
' passed in. When the shared ScreenToCenter is set, every later dialog centres on that screen as
' it loads.
Option Explicit On

Imports System
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms
Imports Turning.Repository
Imports TurningControls

Partial Public Class TTMessageBox

#Region "Public Methods"
    ''' <summary>
    ''' Displays the message box and returns the result.
    ''' </summary>
    Public Shared Function Display(details As TTMessageBoxDetails, owner As IWin32Window) As MsgBoxResult
        Using messageBox As New TTMessageBox(details)
            ' The cast relies on DialogResult and MsgBoxResult sharing numeric values. Closing
            ' with the title-bar button therefore yields Cancel, and Using disposes the form after
            ' the value is taken.
            Return CType(messageBox.ShowDialog(owner), MsgBoxResult)
        End Using
    End Function

#End Region

#Region "Private"
    ''' <summary>
    ''' A private constructor to avoid any instances being created other than here.
    ''' </summary>
    Private Sub New(details As TTMessageBoxDetails)
        InitializeComponent()
        SuspendLayout()
        myDetails = details
        Me.Text = details.Title
        lblMessage.Text = details.Message
        lblMessage.TextAlign = details.MessageAlign
        If String.IsNullOrEmpty(details.SuppressMessage) Then
            chkSuppress.Visible = False
        Else
            chkSuppress.Text = details.SuppressMessage
            If TTStyle.IsNewUI Then
                chkSuppress.CheckBoxStyle = TurningControls.TurningCheckBoxStyle.Switch
            End If
        End If

        ' Buttons alternate with spacer columns: three actions give five columns, with the buttons
        ' in columns 0, 2 and 4. At least one action is needed, because none would give a count of
        ' -1.
        ButtonTable.ColumnCount = (details.ActionButtons.Count * 2) - 1
        Dim column = 0
        For Each action In details.ActionButtons
            Dim btn As New StandardButton
            ' Only Nothing falls back to the default text; an empty string is kept and gives a
            ' blank button.
            If action.Text Is Nothing Then
                btn.Text = GetDefaultText(action.Action)
            Else
                btn.Text = action.Text
            End If
            buttons.Add(btn)
            ' The Tag holds the whole action entry so ButtonClick can recover which action was
            ' chosen.
            btn.Tag = action
            If TTStyle.IsNewUI Then
                btn.ButtonStyle = TurningControls.TurningButtonStyle.Cut
            End If
            btn.AutoSizeMode = AutoSizeMode.GrowAndShrink
            btn.AutoSize = True
            ' Buttons are at least 100 pixels wide and grow with their text because of AutoSize.
            btn.MinimumSize = New Size(100, 0)
            ButtonTable.Controls.Add(btn, column, 0)
            ' Only column styles that already exist are switched to AutoSize; any others keep the
            ' table's defaults.
            If ButtonTable.ColumnStyles.Count > column Then ButtonTable.ColumnStyles(column).SizeType = SizeType.AutoSize
            AddHandler btn.Click, AddressOf ButtonClick
            column += 2
        Next
        ResumeLayout()
    End Sub

    ''' <summary>
    ''' Gets the text value for a standard button result.
    ''' </summary>
    '''<param name="action">The action value.</param>
    Private Function GetDefaultText(action As MsgBoxResult) As Object
        ' Only Cancel, No, Ok and Yes have localized captions; any other action shows "?".
        Select Case action
            Case MsgBoxResult.Cancel
                Return My.Resources.Localization.Cancel
            Case MsgBoxResult.No
                Return My.Resources.Localization.No
            Case MsgBoxResult.Ok
                Return My.Resources.Localization.Ok
            Case MsgBoxResult.Yes
                Return My.Resources.Localization.Yes
            Case Else
                Return "?"
        End Select
    End Function
#End Region

    Private Sub ButtonClick(sender As Object, e As EventArgs)
        ' The late-bound Tag.Action call expects the sender to be one of the buttons built in the
        ' constructor.
        myDetails.Result = CType(sender.Tag.Action, MsgBoxResult)
        DialogResult = CType(myDetails.Result, DialogResult)
        Close()
    End Sub

    Private Sub chkSuppress_Click(sender As Object, e As EventArgs) Handles chkSuppress.Click
        ' SuppressState is rewritten on every click, so it holds the box's final state even when
        ' the dialog is closed without pressing a button.
        myDetails.SuppressState = chkSuppress.Checked
    End Sub

    Private myDetails As TTMessageBoxDetails
    Private buttons As New List(Of StandardButton)

    ''' <summary>
    ''' This field is shared by all instances and stays in effect for every later dialog until it is
    ''' set back to Nothing.
    ''' </summary>
    Private Shared _screen As Screen = Nothing
    Public Shared Property ScreenToCenter() As Screen
        Get
            Return _screen
        End Get
        Set(value As Screen)
            _screen = value
        End Set
    End Property

    Public Sub CenterToScreen(ByVal oScreen As Screen)
        Me.StartPosition = FormStartPosition.Manual
        ' Example: a screen at top 0 with height 1080 and a 200-pixel-high form gives a top of
        ' 440. A screen starting at left 1920 with width 1920 and a 400-pixel-wide form gives a
        ' left of 2680.
        Dim nTop As Integer = CInt(((oScreen.Bounds.Height - Me.Height) / 2) + oScreen.Bounds.Top)
        Dim nLeft As Integer = CInt(((oScreen.Bounds.Width - Me.Width) / 2) + oScreen.Bounds.Left)
        Me.Location = New Point(nLeft, nTop)
    End Sub

    Private Sub TTMessageBox_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' With no screen set, the designer's StartPosition applies.
        If Not _screen Is Nothing Then
            CenterToScreen(_screen)
        End If
    End Sub

End Class
