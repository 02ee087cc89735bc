' Lets the user choose a session's participant list, either a course master list from the
' repository or a .tplx file from disk. Display fills the combo, preselects the entry for the
' current list and seeds the list field with it. It then shows the form modally. The OK and browse
' handlers may replace that field before closing with OK. Display returns the field on OK and the
' given list otherwise.
Imports Lorvonia.TTSessionLibrary
Imports Turning.Repository
Imports CYVIRO

Public Class frmParticipantList

    Private _ParticipantList As TTParticipantList

    ReadOnly Property ParticipantList As TTParticipantList
        Get
            Return _ParticipantList
        End Get
    End Property

    Public Shared Function Display(oCurrent As TTParticipantList) As TTParticipantList
        Using dlg As New frmParticipantList
            Dim i As Integer
            ' -1 stays when nothing matches, so a Nothing current list leaves the combo without a
            ' selection.
            Dim iSelected As Integer = -1
            Dim oList As New List(Of DictionaryEntry)
            Dim dEntry As DictionaryEntry

            For i = 0 To Repository.CourseCount - 1
                dEntry = New DictionaryEntry(Repository.Course(i).CourseID, Repository.Course(i))
                oList.Add(dEntry)
                If Not oCurrent Is Nothing Then
                    ' Courses are added in repository order, so a match at course 2 gives combo
                    ' index 2.
                    If Repository.Course(i).CourseID = oCurrent.GUID Then
                        iSelected = i
                    End If
                End If
            Next
            If Not oCurrent Is Nothing AndAlso iSelected = -1 Then 'Must be an imported list
                dEntry = New DictionaryEntry(oCurrent.GUID, oCurrent.Name)
                oList.Add(dEntry)
                ' With three courses, the appended imported entry sits at index 3.
                iSelected = oList.Count - 1
            End If
            dlg.cboCourse.DataSource = oList
            dlg.cboCourse.SelectedIndex = iSelected
            ' Entries hold the TTCourse as Value, or for an imported list its name string, and the
            ' combo displays that Value.
            dlg.cboCourse.DisplayMember = "Value"
            ' OK on the imported entry, which is no course, keeps the current list.
            dlg._ParticipantList = oCurrent
            If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Return dlg.ParticipantList
            End If
        End Using

        Return oCurrent
    End Function

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Dim oCurrent As TTCourse = Nothing
        ' For the imported entry the Value is a string, so TryCast yields Nothing and the field
        ' keeps its value.
        If Not cboCourse.SelectedItem Is Nothing Then oCurrent = TryCast(CType(cboCourse.SelectedItem, DictionaryEntry).Value, TTCourse)
        If Not oCurrent Is Nothing Then
            _ParticipantList = oCurrent.MasterList
        End If
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnBrowse_Click(sender As Object, e As EventArgs) Handles btnBrowse.Click
        If dlgOpenPList.ShowDialog(Me) = DialogResult.OK Then
            Dim oList As New TTParticipantList
            Dim strFile As String = ""
            Dim oStream As IO.StreamReader = Nothing
            Try
                oStream = New IO.StreamReader(dlgOpenPList.FileName)
                strFile &= oStream.ReadToEnd
            Catch ex As Exception
                TTMsgBox.ShowForm(Common.DisplayString(My.Resources.Localization.LoadFileFailed, ex.Message), MsgBoxStyle.OkOnly, My.Resources.Localization.ErrorTitle, Nothing, "OK")
                Exit Sub
            Finally
                If Not IsNothing(oStream) Then
                    oStream.Close()
                End If
            End Try
            ' Only a .tplx extension is loaded as a list; any other file sets the list to Nothing
            ' and still closes with OK, so Display returns Nothing.
            If dlgOpenPList.FileName.EndsWith(".tplx", StringComparison.OrdinalIgnoreCase) Then
                oList = TurningFileIO.LoadParticipantListFile(dlgOpenPList.FileName, False)
                _ParticipantList = oList
            Else
                _ParticipantList = Nothing
            End If
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Public Sub New()
        InitializeComponent()
        ' Positions the form relative to PowerPoint after the controls exist.
        Centering.CenterToPowerPoint(Me)
    End Sub
End Class
