<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMessaging
    Inherits CYVIRO.TTForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMessaging))
        Me.Splitter = New System.Windows.Forms.SplitContainer
        Me.btnClearHistory = New CYVIRO.TTButton
        Me.cboParticipantInformation = New System.Windows.Forms.ComboBox
        Me.lblParticipantInformation = New System.Windows.Forms.Label
        Me.txtMsgHistory = New System.Windows.Forms.RichTextBox
        Me.btnSendMsg = New CYVIRO.TTButton
        Me.txtDevID = New System.Windows.Forms.TextBox
        Me.cboRecipient = New System.Windows.Forms.ComboBox
        Me.lblSendMsg = New System.Windows.Forms.Label
        Me.txtMessage = New System.Windows.Forms.TextBox
        Me.Splitter.Panel1.SuspendLayout()
        Me.Splitter.Panel2.SuspendLayout()
        Me.Splitter.SuspendLayout()
        Me.SuspendLayout()
        '
        'Splitter
        '
        resources.ApplyResources(Me.Splitter, "Splitter")
        Me.Splitter.BackColor = System.Drawing.Color.Transparent
        Me.Splitter.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter.Name = "Splitter"
        '
        'Splitter.Panel1
        '
        Me.Splitter.Panel1.BackColor = System.Drawing.Color.White
        Me.Splitter.Panel1.Controls.Add(Me.btnClearHistory)
        Me.Splitter.Panel1.Controls.Add(Me.cboParticipantInformation)
        Me.Splitter.Panel1.Controls.Add(Me.lblParticipantInformation)
        Me.Splitter.Panel1.Controls.Add(Me.txtMsgHistory)
        resources.ApplyResources(Me.Splitter.Panel1, "Splitter.Panel1")
        '
        'Splitter.Panel2
        '
        Me.Splitter.Panel2.BackColor = System.Drawing.Color.White
        Me.Splitter.Panel2.Controls.Add(Me.btnSendMsg)
        Me.Splitter.Panel2.Controls.Add(Me.txtDevID)
        Me.Splitter.Panel2.Controls.Add(Me.cboRecipient)
        Me.Splitter.Panel2.Controls.Add(Me.lblSendMsg)
        Me.Splitter.Panel2.Controls.Add(Me.txtMessage)
        resources.ApplyResources(Me.Splitter.Panel2, "Splitter.Panel2")
        '
        'btnClearHistory
        '
        resources.ApplyResources(Me.btnClearHistory, "btnClearHistory")
        Me.btnClearHistory.AntiAlias = False
        Me.btnClearHistory.AsHyperlink = False
        Me.btnClearHistory.AutoAdjustImageColor = True
        Me.btnClearHistory.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnClearHistory.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnClearHistory.ButtonAlpha = 255
        Me.btnClearHistory.CornerRadius = 7
        Me.btnClearHistory.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Black
        Me.btnClearHistory.DisplayMenuArrow = CYVIRO.Common.MenuArrow.None
        Me.btnClearHistory.DrawBGColor = False
        Me.btnClearHistory.DropDownContextMenuStrip = Nothing
        Me.btnClearHistory.Highlight = True
        Me.btnClearHistory.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnClearHistory.Image = Nothing
        Me.btnClearHistory.Name = "btnClearHistory"
        Me.btnClearHistory.Selected = False
        Me.btnClearHistory.ShowFocus = True
        Me.btnClearHistory.Toggleable = False
        Me.btnClearHistory.UseDarkStyle = False
        Me.btnClearHistory.UseTPStyle = True
        '
        'cboParticipantInformation
        '
        resources.ApplyResources(Me.cboParticipantInformation, "cboParticipantInformation")
        Me.cboParticipantInformation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboParticipantInformation.FormattingEnabled = True
        Me.cboParticipantInformation.Name = "cboParticipantInformation"
        '
        'lblParticipantInformation
        '
        resources.ApplyResources(Me.lblParticipantInformation, "lblParticipantInformation")
        Me.lblParticipantInformation.Name = "lblParticipantInformation"
        '
        'txtMsgHistory
        '
        resources.ApplyResources(Me.txtMsgHistory, "txtMsgHistory")
        Me.txtMsgHistory.BackColor = System.Drawing.Color.White
        Me.txtMsgHistory.Name = "txtMsgHistory"
        Me.txtMsgHistory.ReadOnly = True
        '
        'btnSendMsg
        '
        resources.ApplyResources(Me.btnSendMsg, "btnSendMsg")
        Me.btnSendMsg.AntiAlias = False
        Me.btnSendMsg.AsHyperlink = False
        Me.btnSendMsg.AutoAdjustImageColor = True
        Me.btnSendMsg.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnSendMsg.BorderColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnSendMsg.ButtonAlpha = 255
        Me.btnSendMsg.CornerRadius = 7
        Me.btnSendMsg.DefaultImageColor = CYVIRO.Common.DefaultImageColor.Black
        Me.btnSendMsg.DisplayMenuArrow = CYVIRO.Common.MenuArrow.None
        Me.btnSendMsg.DrawBGColor = False
        Me.btnSendMsg.DropDownContextMenuStrip = Nothing
        Me.btnSendMsg.Highlight = True
        Me.btnSendMsg.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.btnSendMsg.Image = Nothing
        Me.btnSendMsg.Name = "btnSendMsg"
        Me.btnSendMsg.Selected = False
        Me.btnSendMsg.ShowFocus = True
        Me.btnSendMsg.Toggleable = False
        Me.btnSendMsg.UseDarkStyle = False
        Me.btnSendMsg.UseTPStyle = True
        '
        'txtDevID
        '
        resources.ApplyResources(Me.txtDevID, "txtDevID")
        Me.txtDevID.Name = "txtDevID"
        '
        'cboRecipient
        '
        resources.ApplyResources(Me.cboRecipient, "cboRecipient")
        Me.cboRecipient.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboRecipient.FormattingEnabled = True
        Me.cboRecipient.Name = "cboRecipient"
        '
        'lblSendMsg
        '
        resources.ApplyResources(Me.lblSendMsg, "lblSendMsg")
        Me.lblSendMsg.Name = "lblSendMsg"
        '
        'txtMessage
        '
        resources.ApplyResources(Me.txtMessage, "txtMessage")
        Me.txtMessage.Name = "txtMessage"
        '
        'frmMessaging
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Splitter)
        Me.Name = "frmMessaging"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.Splitter.Panel1.ResumeLayout(False)
        Me.Splitter.Panel2.ResumeLayout(False)
        Me.Splitter.Panel2.PerformLayout()
        Me.Splitter.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Splitter As System.Windows.Forms.SplitContainer
    Friend WithEvents txtMsgHistory As System.Windows.Forms.RichTextBox
    Friend WithEvents txtDevID As System.Windows.Forms.TextBox
    Friend WithEvents cboRecipient As System.Windows.Forms.ComboBox
    Friend WithEvents lblSendMsg As System.Windows.Forms.Label
    Friend WithEvents txtMessage As System.Windows.Forms.TextBox
    Friend WithEvents cboParticipantInformation As System.Windows.Forms.ComboBox
    Friend WithEvents lblParticipantInformation As System.Windows.Forms.Label
    Friend WithEvents btnClearHistory As CYVIRO.TTButton
    Friend WithEvents btnSendMsg As CYVIRO.TTButton
End Class
