<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmParticipantMonitor
    Inherits System.Windows.Forms.Form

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmParticipantMonitor))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dgvQuestions = New System.Windows.Forms.DataGridView()
        Me.Question = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.OverallPctCorrect = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TotalPointsPossible = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.dgvQuestionDetails = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Response = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PointsReceived = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.dgvParticipants = New System.Windows.Forms.DataGridView()
        Me.FirstName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LastName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DeviceID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.UserID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TotalPointsReceived = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        CType(Me.dgvQuestions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        CType(Me.dgvQuestionDetails, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        CType(Me.dgvParticipants, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.dgvQuestions)
        Me.Panel1.Name = "Panel1"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'dgvQuestions
        '
        resources.ApplyResources(Me.dgvQuestions, "dgvQuestions")
        Me.dgvQuestions.AllowUserToAddRows = False
        Me.dgvQuestions.AllowUserToDeleteRows = False
        Me.dgvQuestions.AllowUserToResizeRows = False
        Me.dgvQuestions.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvQuestions.BackgroundColor = System.Drawing.Color.White
        Me.dgvQuestions.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvQuestions.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Question, Me.OverallPctCorrect, Me.TotalPointsPossible})
        Me.dgvQuestions.MultiSelect = False
        Me.dgvQuestions.Name = "dgvQuestions"
        Me.dgvQuestions.RowHeadersVisible = False
        Me.dgvQuestions.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'Question
        '
        Me.Question.FillWeight = 520.0!
        resources.ApplyResources(Me.Question, "Question")
        Me.Question.Name = "Question"
        Me.Question.ReadOnly = True
        '
        'OverallPctCorrect
        '
        Me.OverallPctCorrect.FillWeight = 130.0!
        resources.ApplyResources(Me.OverallPctCorrect, "OverallPctCorrect")
        Me.OverallPctCorrect.Name = "OverallPctCorrect"
        Me.OverallPctCorrect.ReadOnly = True
        '
        'TotalPointsPossible
        '
        Me.TotalPointsPossible.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.TotalPointsPossible.FillWeight = 255.0!
        resources.ApplyResources(Me.TotalPointsPossible, "TotalPointsPossible")
        Me.TotalPointsPossible.Name = "TotalPointsPossible"
        Me.TotalPointsPossible.ReadOnly = True
        '
        'Panel3
        '
        resources.ApplyResources(Me.Panel3, "Panel3")
        Me.Panel3.Controls.Add(Me.dgvQuestionDetails)
        Me.Panel3.Controls.Add(Me.Label3)
        Me.Panel3.Name = "Panel3"
        '
        'dgvQuestionDetails
        '
        resources.ApplyResources(Me.dgvQuestionDetails, "dgvQuestionDetails")
        Me.dgvQuestionDetails.AllowUserToAddRows = False
        Me.dgvQuestionDetails.AllowUserToDeleteRows = False
        Me.dgvQuestionDetails.AllowUserToResizeRows = False
        Me.dgvQuestionDetails.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvQuestionDetails.BackgroundColor = System.Drawing.Color.White
        Me.dgvQuestionDetails.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvQuestionDetails.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn2, Me.Response, Me.PointsReceived})
        Me.dgvQuestionDetails.MultiSelect = False
        Me.dgvQuestionDetails.Name = "dgvQuestionDetails"
        Me.dgvQuestionDetails.RowHeadersVisible = False
        Me.dgvQuestionDetails.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.FillWeight = 500.0!
        resources.ApplyResources(Me.DataGridViewTextBoxColumn2, "DataGridViewTextBoxColumn2")
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        '
        'Response
        '
        Me.Response.FillWeight = 130.0!
        resources.ApplyResources(Me.Response, "Response")
        Me.Response.Name = "Response"
        Me.Response.ReadOnly = True
        '
        'PointsReceived
        '
        Me.PointsReceived.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.PointsReceived.FillWeight = 275.0!
        resources.ApplyResources(Me.PointsReceived, "PointsReceived")
        Me.PointsReceived.Name = "PointsReceived"
        Me.PointsReceived.ReadOnly = True
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Panel2
        '
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.Controls.Add(Me.dgvParticipants)
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Name = "Panel2"
        '
        'dgvParticipants
        '
        resources.ApplyResources(Me.dgvParticipants, "dgvParticipants")
        Me.dgvParticipants.AllowUserToAddRows = False
        Me.dgvParticipants.AllowUserToDeleteRows = False
        Me.dgvParticipants.AllowUserToResizeRows = False
        Me.dgvParticipants.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvParticipants.BackgroundColor = System.Drawing.Color.White
        Me.dgvParticipants.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvParticipants.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.FirstName, Me.LastName, Me.DeviceID, Me.UserID, Me.TotalPointsReceived, Me.DataGridViewTextBoxColumn1})
        Me.dgvParticipants.MultiSelect = False
        Me.dgvParticipants.Name = "dgvParticipants"
        Me.dgvParticipants.RowHeadersVisible = False
        Me.dgvParticipants.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'FirstName
        '
        Me.FirstName.FillWeight = 120.0!
        resources.ApplyResources(Me.FirstName, "FirstName")
        Me.FirstName.Name = "FirstName"
        Me.FirstName.ReadOnly = True
        '
        'LastName
        '
        Me.LastName.FillWeight = 120.0!
        resources.ApplyResources(Me.LastName, "LastName")
        Me.LastName.Name = "LastName"
        Me.LastName.ReadOnly = True
        '
        'DeviceID
        '
        Me.DeviceID.FillWeight = 150.0!
        resources.ApplyResources(Me.DeviceID, "DeviceID")
        Me.DeviceID.Name = "DeviceID"
        Me.DeviceID.ReadOnly = True
        '
        'UserID
        '
        Me.UserID.FillWeight = 120.0!
        resources.ApplyResources(Me.UserID, "UserID")
        Me.UserID.Name = "UserID"
        Me.UserID.ReadOnly = True
        '
        'TotalPointsReceived
        '
        Me.TotalPointsReceived.FillWeight = 140.0!
        resources.ApplyResources(Me.TotalPointsReceived, "TotalPointsReceived")
        Me.TotalPointsReceived.Name = "TotalPointsReceived"
        Me.TotalPointsReceived.ReadOnly = True
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn1.FillWeight = 252.0!
        resources.ApplyResources(Me.DataGridViewTextBoxColumn1, "DataGridViewTextBoxColumn1")
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'frmParticipantMonitor
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmParticipantMonitor"
        Me.ShowIcon = False
        Me.TopMost = True
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.dgvQuestions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        CType(Me.dgvQuestionDetails, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.dgvParticipants, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dgvQuestions As System.Windows.Forms.DataGridView
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents dgvQuestionDetails As System.Windows.Forms.DataGridView
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents dgvParticipants As System.Windows.Forms.DataGridView
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Response As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PointsReceived As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FirstName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LastName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DeviceID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents UserID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TotalPointsReceived As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Question As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents OverallPctCorrect As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TotalPointsPossible As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
