' Tools, Result slide: picks the polling slide whose results a new slide repeats, and the chart that shows them.
Public Class frmAddResultSlide
    Inherits System.Windows.Forms.Form

    Public ReadOnly Property Question As TPPollingSlide
    Public ReadOnly Property ChartType As ITPChart.TpChartType
    ''' <summary>
    ''' This starts from the saved setting and is public, so its Checked value can be read after the
    ''' dialog closes. The form never writes it back.
    ''' </summary>
    Public WithEvents chkHideResults As New CheckBox With {.Location = New Point(12, 76), .Size = New Size(380, 24)}
    Private ReadOnly cboQuestion As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(12, 12), .Size = New Size(380, 24), .DisplayMember = "DisplayTitle"}
    Private ReadOnly cboChart As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(12, 44), .Size = New Size(380, 24)}
    ''' <summary>
    ''' OK starts disabled and is enabled only while a question is selected. The question list can
    ''' be empty.
    ''' </summary>
    Private WithEvents btnOK As New Button With {.Text = "OK", .Location = New Point(236, 108), .Enabled = False}
    Private ReadOnly btnCancel As New Button With {.Text = My.Resources.Localization.Cancel, .Location = New Point(317, 108), .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Text = My.Resources.Localization.ResultSlide
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(404, 144)
        chkHideResults.Text = "Hide the results on the polling slide"
        chkHideResults.Checked = g_oSettings.ResultSlide_HidePollingSlideResults
        ' Only these four chart types are offered. The combo holds the enum values themselves, so
        ' btnOK_Click casts SelectedItem straight back to the enum.
        For Each eType In {ITPChart.TpChartType.VERTICAL, ITPChart.TpChartType.HORIZONTAL, ITPChart.TpChartType.PIE, ITPChart.TpChartType.DISTRIBUTEDPIE}
            cboChart.Items.Add(eType)
        Next
        cboChart.SelectedIndex = 0
        ' Each slide of the active presentation is loaded. Only multiple-choice and true/false
        ' slides are listed, and each is shown by its DisplayTitle.
        If PPApp.Presentations.Count > 0 Then
            For i As Integer = 1 To PPApp.ActivePresentation.Slides.Count
                Dim oSlide As ITPSlide = TPSlides.LoadSlide(PPApp.ActivePresentation.Slides(i), False)
                If oSlide IsNot Nothing AndAlso (oSlide.SlideType = ITPSlide.TPSlideType.MultiChoiceSlide OrElse oSlide.SlideType = ITPSlide.TPSlideType.TrueFalse) Then cboQuestion.Items.Add(oSlide)
            Next
        End If
        ' No question is preselected, so OK stays disabled until the user picks one.
        AddHandler cboQuestion.SelectedIndexChanged, Sub() btnOK.Enabled = cboQuestion.SelectedItem IsNot Nothing
        CancelButton = btnCancel
        Controls.AddRange({cboQuestion, cboChart, chkHideResults, btnOK, btnCancel})
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' Question and ChartType are set only here. After Cancel they keep their default values.
        _Question = CType(cboQuestion.SelectedItem, TPPollingSlide)
        _ChartType = CType(cboChart.SelectedItem, ITPChart.TpChartType)
        ' Setting DialogResult on a modal form closes it, and ShowDialog returns OK.
        DialogResult = DialogResult.OK
    End Sub
End Class
