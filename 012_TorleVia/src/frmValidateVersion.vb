' Shows a participant's recorded responses in a grid and lets the user pick one of the shared
' session's versions to preview a score against. The constructor sets captions first, then builds
' the title, version list and grid. Choosing a version runs PreviewScore, which fills the points
' and percentage labels and only then enables OK. OK and Cancel both close the form.
Imports Lorvonia.TTSessionLibrary

Public Class frmValidateVersion

    Private oParticipant As TTParticipant

    Public Sub New(ByVal oPart As TTParticipant)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        oParticipant = oPart
        SetFormText()
        InitControls()
    End Sub

    Private Sub SetFormText()
        Me.Text = AKNAME
        colQuestion.HeaderText = My.Resources.Localization.Question
        colResponse.HeaderText = My.Resources.Localization.Response

        'Buttons
        btnOK.Text = My.Resources.Localization.OK
        btnCancel.Text = My.Resources.Localization.btnCancel
        lblPoints.Text = My.Resources.Localization.PointsColon
        lblPercentage.Text = My.Resources.Localization.PercentageColon
    End Sub

    Private Sub InitControls()
        Dim oVersion As TTVersion
        Dim strTitle As String = ""
        ' The title is built from whichever name parts are present, then the device ID is
        ' appended. For example, "Ann" and "Lee" give "Ann Lee" plus the device text; with no
        ' names, only the device text is used.
        If oParticipant.FirstName <> "" Then
            strTitle = String.Format("{0} ", oParticipant.FirstName)
        End If

        If oParticipant.LastName <> "" Then
            strTitle = String.Concat(strTitle, oParticipant.LastName)
        End If

        If strTitle <> "" Then
            strTitle = String.Concat(strTitle, " ", DisplayString(My.Resources.Localization.DeviceID_Paren, GetParticipantDeviceID(oParticipant)))
        Else
            strTitle = DisplayString(My.Resources.Localization.DeviceID_Paren, GetParticipantDeviceID(oParticipant))
        End If
        Me.Text = String.Concat(Me.Text, " - ", strTitle)

        For Each oVersion In m_oSession.Versions
            cboVersions.Items.Add(DisplayString(My.Resources.Localization.VersionColonNumber, oVersion.Code))
        Next

        ' Rows.Add with a count rejects values below one, so a participant with no responses adds
        ' no rows. Column 0 holds a 1-based question number.
        If oParticipant.ResponseCount > 0 Then dgvResponses.Rows.Add(oParticipant.ResponseCount)
        For i As Integer = 0 To oParticipant.ResponseCount - 1
            dgvResponses.Rows(i).Cells(0).Value = (i + 1).ToString
            dgvResponses.Rows(i).Cells(1).Value = oParticipant.Responses(i).Response
        Next

        btnOK.Enabled = False
    End Sub

    Private Sub cboVersions_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboVersions.SelectedIndexChanged
        Dim strCode As String = cboVersions.SelectedItem.ToString

        ' The item text was built from the version code, so the code is taken as the text after
        ' the last space. If there is no space, LastIndexOf returns -1 and the whole string is
        ' used.
        strCode = strCode.Substring(strCode.LastIndexOf(" ") + 1) 'Version Name

        PreviewScore(strCode)
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Dim strResponses As New List(Of String)
        Dim strCode As String = cboVersions.SelectedItem.ToString
        Dim oResponse As TTResponse

        strCode = strCode.Substring(strCode.LastIndexOf(" ") + 1) 'Version Name

        For Each oResponse In oParticipant.Responses
            strResponses.Add(oResponse.Response)
        Next

        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub PreviewScore(ByVal Code As String)
        Dim dblPoints As Double
        Dim dblPercentage As Double

        'make sure points are rounded
        lblPointsData.Text = Math.Round(dblPoints, 2)

        ' The percentage is points divided by the version's calculated points, times 100. For
        ' example, 7 of 8 gives 87.5%. A zero total shows "0%" instead of dividing.
        If m_oSession.Version(Code).CalculatedPoints <> 0 Then
            dblPercentage = (dblPoints / m_oSession.Version(Code).CalculatedPoints) * 100

            'make sure percentages are rounded
            lblPercentageData.Text = String.Concat(Math.Round(dblPercentage, 2), "%")
        Else
            lblPercentageData.Text = "0%"
        End If

        ' OK stays disabled from InitControls until a score has been previewed.
        btnOK.Enabled = True
    End Sub

End Class
