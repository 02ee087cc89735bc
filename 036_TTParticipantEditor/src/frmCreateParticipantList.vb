' Asks how a new participant list is to be made: typed in, from an LMS, through an import scheme or from a list file.
Imports Lorvonia.TTCore.TTImport

Public Class frmCreateParticipantList
    Inherits Form

    ''' <summary>
    ''' Flag values combine, so one argument can offer several methods. Cancel (0) means none was
    ''' chosen.
    ''' </summary>
    <Flags()> Public Enum CreateParticipantListMethods
        Cancel = 0
        Manual = 1
        ImportLMS = 2
        ImportScheme = 4
        ImportFile = 8
        All = Manual Or ImportLMS Or ImportScheme Or ImportFile
    End Enum

    ''' <summary>The import scheme chosen with ImportScheme; Nothing otherwise.</summary>
    Public Shared Property SelectedScheme As TTImportScheme

    ''' <summary>
    ''' Pairs each shown radio button with its method, in the order they are offered.
    ''' </summary>
    Private ReadOnly _choices As New List(Of KeyValuePair(Of RadioButton, CreateParticipantListMethods))
    Private ReadOnly cboSchemes As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 220}
    Private ReadOnly btnOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
    Private ReadOnly btnCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}

    ''' <summary>
    ''' Private, so the form is made only through ShowCreateParticipantListOptions.
    ''' </summary>
    Private Sub New(ByVal methods As CreateParticipantListMethods, ByVal defaultChoice As Integer)
        Text = "Create Participant List"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        MaximizeBox = False
        MinimizeBox = False
        Dim pnl As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .FlowDirection = FlowDirection.TopDown, .Padding = New Padding(12)}
        Dim oOffered = {New KeyValuePair(Of String, CreateParticipantListMethods)("Enter participants", CreateParticipantListMethods.Manual),
                        New KeyValuePair(Of String, CreateParticipantListMethods)("Import from a learning management system", CreateParticipantListMethods.ImportLMS),
                        New KeyValuePair(Of String, CreateParticipantListMethods)("Import a file with a scheme", CreateParticipantListMethods.ImportScheme),
                        New KeyValuePair(Of String, CreateParticipantListMethods)("Import a participant list file", CreateParticipantListMethods.ImportFile)}
        ' Only methods whose flag is set get a radio button: Manual Or ImportFile (9) shows two.
        For Each oOffer In oOffered.Where(Function(o) (methods And o.Value) <> 0)
            Dim rdo As New RadioButton With {.Text = oOffer.Key, .AutoSize = True}
            _choices.Add(New KeyValuePair(Of RadioButton, CreateParticipantListMethods)(rdo, oOffer.Value))
            pnl.Controls.Add(rdo)
            ' The scheme list sits right under its radio button. It is filled below even when
            ' ImportScheme is not offered, but then it is not shown.
            If oOffer.Value = CreateParticipantListMethods.ImportScheme Then pnl.Controls.Add(cboSchemes)
        Next
        ' defaultChoice is an index among the shown buttons, clamped into range: 5 with two shown
        ' selects index 1, and -1 selects index 0.
        If _choices.Count > 0 Then _choices(Math.Max(0, Math.Min(defaultChoice, _choices.Count - 1))).Key.Checked = True
        Dim oSchemes As New TTSchemeList
        oSchemes.LoadSchemes(TTSchemeList.eSchemeLoadType.ImportsOnly)
        cboSchemes.Items.AddRange(oSchemes.ImportSchemes.ToArray)
        If cboSchemes.Items.Count > 0 Then cboSchemes.SelectedIndex = 0
        Dim pnlButtons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 40}
        pnlButtons.Controls.AddRange(New Control() {btnCancel, btnOK})
        Controls.Add(pnl)
        Controls.Add(pnlButtons)
        ' The height grows 30 per choice plus one row: two choices give 60 + 90 = 150.
        ClientSize = New Size(380, 60 + 30 * (_choices.Count + 1))
        ' Enter presses OK and Esc presses Cancel.
        AcceptButton = btnOK
        CancelButton = btnCancel
    End Sub

    Private ReadOnly Property Choice As CreateParticipantListMethods
        Get
            ' FirstOrDefault on pairs gives a default pair with a Nothing key when no button is
            ' checked, which counts as Cancel.
            Dim oChecked = _choices.FirstOrDefault(Function(c) c.Key.Checked)
            Return If(oChecked.Key Is Nothing, CreateParticipantListMethods.Cancel, oChecked.Value)
        End Get
    End Property

    ''' <summary>Offers the given methods (defaultChoice is the index of the one selected first) and returns the chosen
    ''' one, or Cancel. A scheme import without a scheme to use is a Cancel.</summary>
    Public Shared Function ShowCreateParticipantListOptions(ByVal methods As CreateParticipantListMethods, ByVal defaultChoice As Integer) As CreateParticipantListMethods
        ' Cleared first, so a scheme from an earlier call does not linger.
        SelectedScheme = Nothing
        Using oForm As New frmCreateParticipantList(methods, defaultChoice)
            ' Any close other than OK counts as Cancel.
            If oForm.ShowDialog() <> DialogResult.OK Then Return CreateParticipantListMethods.Cancel
            If oForm.Choice = CreateParticipantListMethods.ImportScheme Then
                ' The selected scheme is read inside the Using block, before the form is disposed.
                SelectedScheme = CType(oForm.cboSchemes.SelectedItem, TTImportScheme)
                If SelectedScheme Is Nothing Then Return CreateParticipantListMethods.Cancel
            End If
            Return oForm.Choice
        End Using
    End Function

    ''' <summary>Asks for a participant list file (.tplx) and makes it a new course; Nothing when cancelled.</summary>
    Public Shared Function ImportParticipantListNormal() As TTCourse
        ' Cancelling the dialog returns Nothing without loading anything.
        Using dlg As New OpenFileDialog With {.Filter = Repository.PListFilter}
            If dlg.ShowDialog() <> DialogResult.OK Then Return Nothing
            Dim bNeedPassword As Boolean
            Return Repository.CreateCourse(TurningFileIO.LoadParticipantListFile(dlg.FileName, bNeedPassword))
        End Using
    End Function

End Class
