' Modal dialog that captures one keyboard shortcut. ProcessCmdKey turns each key press into the
' Ctrl, Shift and Alt check boxes plus a key name in lblMiddle, and ShortcutString joins these
' into text such as "Ctrl+Shift+K". The constructor takes the shortcut being edited and the list
' of shortcuts already in use. Save rejects Alt+F4, non-function keys without Ctrl or Alt, and a
' changed shortcut that is already in the list; otherwise it closes with DialogResult.OK. Cancel
' empties the key, so callers then read an empty Value.
Imports System.Threading.Thread
Imports Turning.Repository.TTKeystrokes
Imports System.Windows.Forms

Friend Class frmShortCutKey
    Inherits System.Windows.Forms.Form

#Region "Declarations"
    Private WithEvents btnOK As System.Windows.Forms.Button
    Private WithEvents btnCancel As System.Windows.Forms.Button
    Private WithEvents chkControl As System.Windows.Forms.CheckBox
    Private WithEvents chkShift As System.Windows.Forms.CheckBox
    Private WithEvents chkAlt As System.Windows.Forms.CheckBox
    Private WithEvents lblTop As System.Windows.Forms.Label
    Private WithEvents lblMiddle As System.Windows.Forms.Label

    Private oOriginalShortcut As TPKeyShortCuts

    ''' <summary>
    ''' Compared as text against ShortcutString, so the entries must use the same Ctrl, Shift, Alt
    ''' order and the same key names.
    ''' </summary>
    Private m_CurrentShortcuts As List(Of String)

#End Region

#Region "Properties"
    Public ReadOnly Property Ctrl() As Boolean
        Get
            Return chkControl.Checked
        End Get
    End Property

    Public ReadOnly Property Shift() As Boolean
        Get
            Return chkShift.Checked
        End Get
    End Property

    Public ReadOnly Property Alt() As Boolean
        Get
            Return chkAlt.Checked
        End Get
    End Property

    Public ReadOnly Property Value() As String
        Get
            Return lblMiddle.Text
        End Get
    End Property

    ''' <summary>
    ''' Modifiers are written in Ctrl, Shift, Alt order. With no key chosen the result is empty,
    ''' even if modifier boxes are checked.
    ''' </summary>
    Public ReadOnly Property ShortcutString() As String
        Get
            If Value Is String.Empty Then
                Return ""
            End If

            Dim sString As String = ""

            If Ctrl Then
                sString = sString & "Ctrl" & "+"
            End If

            If Shift Then
                sString = sString & "Shift" & "+"
            End If

            If Alt Then
                sString = sString & "Alt" & "+"
            End If

            sString = sString & Value

            Return sString

        End Get
    End Property

#End Region

#Region "Class Methods"
    Sub New(ByVal currentShortcuts As List(Of String), Optional ByVal Value As String = "", Optional ByVal Ctrl As Boolean = False, _
            Optional ByVal Shift As Boolean = False, Optional ByVal Alt As Boolean = False)
        InitializeComponents()
        m_CurrentShortcuts = currentShortcuts

        lblMiddle.Text = Value
        chkControl.Checked = Ctrl
        chkShift.Checked = Shift
        chkAlt.Checked = Alt

        ' Snapshot of the shortcut being edited, which Save uses to skip the in-use check when
        ' nothing changed. TPKeyShortCuts takes Ctrl, Alt, Shift in that order, unlike this
        ' constructor.
        oOriginalShortcut = New TPKeyShortCuts(GetKeyFromString(lblMiddle.Text), Ctrl, Alt, Shift)
    End Sub

    Private Sub InitializeComponents()
        Me.Width = 300
        Me.Height = 200
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = Nothing
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent

        Me.Text = (My.Resources.Localization.EditShortcut)
        Me.KeyPreview = True

        btnCancel = New System.Windows.Forms.Button
        Me.Controls.Add(btnCancel)
        btnCancel.Width = 75
        btnCancel.Height = 25
        btnCancel.Top = Me.Height - System.Windows.Forms.SystemInformation.CaptionHeight - btnCancel.Height - 10
        btnCancel.Left = Me.Width - btnCancel.Width - 10
        btnCancel.Text = (My.Resources.Localization.Cancel)
        btnCancel.Visible = True

        btnOK = New System.Windows.Forms.Button
        Me.Controls.Add(btnOK)
        btnOK.Width = 75
        btnOK.Height = 25
        btnOK.Top = btnCancel.Top
        btnOK.Left = btnCancel.Left - btnOK.Width - 5
        btnOK.Text = (My.Resources.Localization.Save)
        btnOK.Visible = True

        chkControl = New System.Windows.Forms.CheckBox
        Me.Controls.Add(chkControl)
        chkControl.AutoSize = True
        chkControl.Text = "Ctrl"
        chkControl.Visible = True
        chkControl.Top = btnOK.Top - chkControl.Height - 20

        chkShift = New System.Windows.Forms.CheckBox
        Me.Controls.Add(chkShift)
        chkShift.AutoSize = True
        chkShift.Text = "Shift"
        chkShift.Visible = True
        chkShift.Top = chkControl.Top

        chkAlt = New System.Windows.Forms.CheckBox
        Me.Controls.Add(chkAlt)
        chkAlt.AutoSize = True
        chkAlt.Text = "Alt"
        chkAlt.Visible = True
        chkAlt.Top = chkControl.Top

        chkControl.Left = Me.Width / 2 - (chkControl.Width + chkShift.Width + chkAlt.Width + 10) / 2
        chkShift.Left = chkControl.Left + chkControl.Width + 5
        chkAlt.Left = chkShift.Left + chkShift.Width + 5

        lblTop = New System.Windows.Forms.Label
        Me.Controls.Add(lblTop)
        lblTop.AutoSize = False
        lblTop.Width = Me.Width - System.Windows.Forms.SystemInformation.FixedFrameBorderSize.Width * 2
        lblTop.TextAlign = ContentAlignment.MiddleCenter
        lblTop.Text = My.Resources.Localization.Shortcut
        lblTop.Top = 10
        lblTop.Left = 0

        lblMiddle = New System.Windows.Forms.Label
        Me.Controls.Add(lblMiddle)
        lblMiddle.AutoSize = False
        lblMiddle.Width = Me.Width - System.Windows.Forms.SystemInformation.FixedFrameBorderSize.Width * 2
        lblMiddle.Font = New System.Drawing.Font(lblTop.Font.Name, 14, FontStyle.Bold)
        lblMiddle.TextAlign = ContentAlignment.MiddleCenter
        lblMiddle.Text = ""
        lblMiddle.Top = (chkControl.Top + lblTop.Height - lblTop.Top) / 2
        lblMiddle.Left = 0
        lblMiddle.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        lblMiddle.Text = ""
        Me.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Keeps the dialog open on every rejected path below; only input that passes every check
        ' reaches OK.
        Me.DialogResult = Windows.Forms.DialogResult.None

        ' Repeated here because ProcessCmdKey sets the Alt box before it writes F4 to the label,
        ' so chkAlt_CheckedChanged still sees the previous key when Alt+F4 is pressed.
        If lblMiddle.Text = Keys.F4.ToString AndAlso chkAlt.Checked = True Then
            chkAlt.Checked = False
            CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.InvalidShortcutKey, MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")
            Exit Sub
        End If
        ' Length > 1 tells a function key such as "F5" apart from the letter F, which still needs
        ' a modifier.
        If lblMiddle.Text.StartsWith("F") AndAlso lblMiddle.Text.Length > 1 Then
            'allow F*
        ElseIf chkAlt.Checked = False AndAlso chkControl.Checked = False Then
            CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.InvalidShortcutKey, MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")
            Exit Sub
        End If

        Dim oNewKey As TPKeyShortCuts
        Dim oCurKey As Keys = GetKeyFromString(lblMiddle.Text)
        oNewKey = New TPKeyShortCuts(oCurKey, chkControl.Checked, chkAlt.Checked, chkShift.Checked)

        ' The unchanged shortcut is already in the list, so the in-use check applies only to a
        ' different combination.
        If oNewKey.SameShortcutAs(oOriginalShortcut) = False Then
            If (m_CurrentShortcuts.Contains(Me.ShortcutString)) Then
                CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.ShortcutInUse, MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")

                Exit Sub
            End If
        End If

        Me.DialogResult = Windows.Forms.DialogResult.OK

        Me.Close()
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        ' Enter and Tab go straight to the base handler, so they never become the shortcut.
        If (keyData <> Keys.Enter) And (keyData <> Keys.Tab) Then
            Dim lKeyInt As Keys = keyData
            If Keys.Control = (keyData And Keys.Control) Then
                lKeyInt = lKeyInt And (Not Keys.Control)
                chkControl.Checked = True
            Else
                chkControl.Checked = False
            End If

            If Keys.Alt = (keyData And Keys.Alt) Then
                lKeyInt = lKeyInt And (Not Keys.Alt)
                chkAlt.Checked = True
            Else
                chkAlt.Checked = False
            End If

            If Keys.Shift = (keyData And Keys.Shift) Then
                lKeyInt = lKeyInt And (Not Keys.Shift)
                chkShift.Checked = True
            Else
                chkShift.Checked = False
            End If

            'char values for numbers are 48-57 (for numbers 0-9)
            'char values for alphabetical chars are 65-90 (A-Z)
            If ((lKeyInt >= 65) And (lKeyInt < 91)) Or ((lKeyInt >= 112) And (lKeyInt < 128)) Then
                'It's an alpha char A-Z or a function key
                lblMiddle.Text = lKeyInt.ToString
            ElseIf ((lKeyInt >= 96) And (lKeyInt < 106)) Or ((lKeyInt >= 48) And (lKeyInt < 58)) Then
                'It's a numeric character
                If lKeyInt < 96 Then
                    ' Top-row and keypad digits both show as the bare digit, for example NumPad5
                    ' (101) minus 96 gives "5". A key outside all these ranges leaves the previous
                    ' key shown, while the modifier boxes still update.
                    lblMiddle.Text = (lKeyInt - 48).ToString
                Else
                    lblMiddle.Text = (lKeyInt - 96).ToString
                End If
            End If

            ' Returning True marks F10 as handled, so the base class never processes it; other
            ' captured keys still go on to MyBase.ProcessCmdKey.
            If keyData = Keys.F10 Then Return True

        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    Private Sub chkAlt_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAlt.CheckedChanged
        If lblMiddle.Text = Keys.F4.ToString AndAlso chkAlt.Checked = True Then
            chkAlt.Checked = False
            CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.InvalidShortcutKey, MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")
        End If
    End Sub

    ''' <summary>
    ''' Reverses the names written by ProcessCmdKey: "7" gives 48 + 7 = 55, a single letter gives
    ''' its character code, and "F5" gives 112 + 5 - 1 = 116, which is Keys.F5. An empty string, or
    ''' a longer one not starting with F, returns 0.
    ''' </summary>
    Private Function GetKeyFromString(ByVal sKey As String) As Keys
        Dim nKey As Keys

        sKey = Trim(sKey)
        If sKey.Length = 1 Then
            If IsNumeric(sKey) Then
                nKey = 48 + CInt(sKey)
            Else
                nKey = 65 + (Asc(sKey) - 65)
            End If
        ElseIf sKey.StartsWith("F") Then
            nKey = 112 + CInt(sKey.Substring(1)) - 1
        End If

        Return nKey

    End Function
#End Region
End Class
