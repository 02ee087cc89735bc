''' <summary>
''' Modal dialog that asks for polling settings: answer count, response limit and duplicate
''' permission. Both combos list entries for 2 to 10, so a value is its selected index plus 2. The
''' properties are filled only when Start Polling is clicked.
''' </summary>
Public Class frmMultipleResponseQuestion
    ''' <summary>
    ''' The default result is Cancel, so closing the window any way other than Start Polling reads
    ''' as cancelled, and the properties stay zero/False.
    ''' </summary>
    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.DialogResult = DialogResult.Cancel

    End Sub

    Private Sub frmMultipleResponseQuestion_Load(sender As Object, e As EventArgs) Handles Me.Load
        InitializeNumberAnswers
        InitializeResponseLimit
    End Sub

    Private _NumberOfAnswers As Integer
    ReadOnly Property NumberOfAnswers As Integer
        Get
            Return _NumberOfAnswers
        End Get
    End Property

    Private _ResponseLimit As Integer
    ReadOnly Property ResponseLimit As Integer
        Get
            Return _ResponseLimit
        End Get
    End Property

    Private _AllowDuplicates As Boolean
    ReadOnly Property AllowDuplicates As Boolean
        Get
            Return _AllowDuplicates
        End Get
    End Property

    Private Sub InitializeNumberAnswers()
        For nCount As Integer = 2 To 10
            cboNumberAnswers.Items.Add(Common.DisplayString(My.Resources.Localization.XAsnwers, CStr(nCount)))
        Next

        ' Index 2 is the third entry, so the default is 4 answers.
        cboNumberAnswers.SelectedIndex = 2

    End Sub

    Private Sub InitializeResponseLimit()
        For nCount As Integer = 2 To 10
            cboResponseLimit.Items.Add(Common.DisplayString(My.Resources.Localization.XResponses, CStr(nCount)))
        Next
        cboResponseLimit.SelectedIndex = 0

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnStartPolling_Click(sender As Object, e As EventArgs) Handles btnStartPolling.Click
        ' Index plus 2 undoes the offset from the loops: for example, index 2 gives 4 answers and
        ' index 0 gives a limit of 2.
        _NumberOfAnswers = cboNumberAnswers.SelectedIndex + 2
        _ResponseLimit = cboResponseLimit.SelectedIndex + 2
        _AllowDuplicates = chkAllowDuplicates.Checked
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class
