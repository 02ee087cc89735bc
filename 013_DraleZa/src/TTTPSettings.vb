' Settings panel built as a Windows Forms UserControl that implements iTTSettingsControl,
' declaring its buttons, check boxes, text boxes, labels and tooltip as fields. Dispose releases
' the designer's component container before handing off to the base control's cleanup.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class TTTPSettings
    Inherits System.Windows.Forms.UserControl
    Implements iTTSettingsControl

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets any method declared with a Handles clause naming one of these fields receive
    ''' its events, and rebinds those handlers whenever the field is reassigned.
    ''' </summary>
    Friend WithEvents btnApplyAll_CorrectPoints As CYVIRO.TTButton
    Friend WithEvents btnApplyAll_CountdownSound As CYVIRO.TTButton
    Friend WithEvents btnApplyAll_CountdownSeconds As CYVIRO.TTButton
    Friend WithEvents btnApplyAll_AutoOpen As CYVIRO.TTButton
    Friend WithEvents btnApplyAll_AutoAdvance As CYVIRO.TTButton
    Friend WithEvents btnApplyAll_BulletFormat As CYVIRO.TTButton
    Friend WithEvents btnApplyAll_FirstResponse As CYVIRO.TTButton
    Friend WithEvents btnApplyAll_ShowResults As CYVIRO.TTButton
    Friend WithEvents btnApplyAll_ChartValues As CYVIRO.TTButton
    Friend WithEvents btnApplyAll_ChartLabels As CYVIRO.TTButton
    Friend WithEvents btnApplyAll_ChartColors As CYVIRO.TTButton
    Friend WithEvents btnApplyAll_IncorrectPoints As CYVIRO.TTButton
    Friend WithEvents chkRacingWinnerBoard As System.Windows.Forms.CheckBox
    Friend WithEvents lblOverallRaceSettings As System.Windows.Forms.Label
    Friend WithEvents txtThreshold As CYVIRO.TTNumericBox
    Friend WithEvents txtAnimatedImage As System.Windows.Forms.TextBox
    Friend WithEvents btnAnimatedImage As CYVIRO.TTButton
    Friend WithEvents btnApplyAll_AnimatedImage As CYVIRO.TTButton
    Friend WithEvents lblAnimatedImage As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents chkIncludeNonResponders As System.Windows.Forms.CheckBox
    Friend WithEvents btnApplyAll_AutoFormatCharts As CYVIRO.TTButton
    Friend WithEvents chkAutoFormatChart As System.Windows.Forms.CheckBox
    Friend WithEvents btnClearSound As CYVIRO.TTButton
    Friend WithEvents chkOpenConnectionInfoOnPresentationStart As System.Windows.Forms.CheckBox

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' When disposing is False the call comes from finalization, where other managed
            ' objects must not be touched, so the container is disposed only on an explicit
            ' Dispose and only if it was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Placed in Finally so the base control still releases its handle and child controls
            ' even if disposing the container throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
