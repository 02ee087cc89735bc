Partial Class frmMainAnyWhere
    Inherits CYVIRO.PillBoxForm

    Friend WithEvents mnu2Answer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu3Answer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu4Answer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu5Answer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu6Answer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu7Answer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu8Answer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu9Answer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu10Answer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuShortAnswer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNumericResp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator15 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuCustomQuestion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuStopPolling As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuEssay As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTeamAssignment As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSaveAsNewSession As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSelectedPList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSelectedQuestionList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewQuestionList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCloseQuestionList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGroupAssignment As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnMessaging As CYVIRO.TTButton
    Friend WithEvents gbButtons As CYVIRO.TTGroupBox
    Friend WithEvents gbExpand As CYVIRO.TTGroupBox
    Friend WithEvents gbMenu As CYVIRO.TTGroupBox
    Friend WithEvents gbCloseQList As CYVIRO.TTGroupBox
    Friend WithEvents pnlPollingButtonDivider As System.Windows.Forms.Panel
    Friend WithEvents gbResponses As CYVIRO.TTGroupBox
    Friend WithEvents lblResponses As CYVIRO.TTLabel
    Friend WithEvents lblResponseCount As CYVIRO.TTLabel
    Friend WithEvents mnuResponseWare As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMultipleResponse As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeleteLastQuestion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAttendance As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnResponseDisplay As CYVIRO.TTButton
    Friend WithEvents mnuChangeQuestionList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pnlSeatWarning As System.Windows.Forms.Panel
    Friend WithEvents mnuUserGuide As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAnyWhereHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTutorials As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSaveAndUpload As System.Windows.Forms.ToolStripMenuItem


#Region "Handle TT Style"

    Private WithEvents tpStyle As CYVIRO.TTStyle

#End Region

End Class
