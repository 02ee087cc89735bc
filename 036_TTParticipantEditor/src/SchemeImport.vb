' Imports a participant list from a delimited file laid out as an import scheme (*.tpex) describes, into a new course.
Imports System.IO
Imports Lorvonia.TTCore.TTImport

''' <summary>
''' Holds one scheme for its whole life. ImportCourse asks for a file, ImportFile parses it, and
''' SetField maps each value. RemovedDuplicates keeps adding entries across calls.
''' </summary>
Public Class SchemeImport

    Private ReadOnly _scheme As TTImportScheme

    Public Sub New(ByVal scheme As TTImportScheme)
        _scheme = scheme
    End Sub

    ''' <summary>Participants dropped because an earlier line already had their device ID, by device ID.</summary>
    Public ReadOnly Property RemovedDuplicates As New SortedList(Of String, List(Of TTParticipant))

    ''' <summary>Asks for the file; Nothing when cancelled or when the file holds no participants.</summary>
    Public Function ImportCourse() As TTCourse
        Using dlg As New OpenFileDialog
            ' The scheme name "Roster" with extension "csv" or ".csv" gives "Roster|*.csv".
            ' TrimStart keeps a leading dot from doubling. With no extension the filter is *.*.
            dlg.Filter = _scheme.Name & "|*" & If(String.IsNullOrEmpty(_scheme.Extension), ".*", "." & _scheme.Extension.TrimStart("."c))
            If dlg.ShowDialog() <> DialogResult.OK Then Return Nothing
            Dim oList As TTParticipantList = ImportFile(dlg.FileName)
            If oList Is Nothing Then Return Nothing
            ' A course is made only after the file gave a list with participants.
            Return Repository.CreateCourse(oList)
        End Using
    End Function

    ''' <summary>One participant per line after the scheme's header lines, one field per column.</summary>
    Public Function ImportFile(ByVal sFile As String) As TTParticipantList
        Dim oList As New TTParticipantList With {.Name = Path.GetFileNameWithoutExtension(sFile)}
        ' A comma is used when the scheme names no delimiter.
        Dim sDelimiter As String = If(String.IsNullOrEmpty(_scheme.Delimiter), ",", _scheme.Delimiter)
        ' Header lines are skipped by count. Blank lines are skipped too, so they make no
        ' participant.
        For Each sLine As String In File.ReadAllLines(sFile).Skip(_scheme.NumHeaderLines)
            If sLine.Trim = "" Then Continue For
            Dim aFields As String() = sLine.Split(New String() {sDelimiter}, StringSplitOptions.None)
            Dim oPart As TTParticipant = oList.AddParticipant()
            ' Fields beyond the scheme's columns are ignored, and missing ones leave their columns
            ' unset. For example, 5 fields and 3 columns sets columns 0 to 2 only.
            For i As Integer = 0 To Math.Min(aFields.Length, _scheme.Columns.Count) - 1
                Dim sValue As String = aFields(i).Trim
                ' The qualifier is removed wherever it occurs in the value, so "Smith" wrapped in
                ' quotes becomes Smith.
                If Not String.IsNullOrEmpty(_scheme.Qualifier) Then sValue = sValue.Replace(_scheme.Qualifier, "")
                SetField(oList, oPart, _scheme.Columns(i), sValue)
            Next
        Next
        ' Duplicates are removed only after every line is read, so the first line holding a device
        ' ID keeps it.
        For Each oPair In oList.RemoveDuplicateDeviceRegistrations()
            RemovedDuplicates.Add(oPair.Key, oPair.Value)
        Next
        ' No participants left gives Nothing, which ImportCourse treats like a cancel.
        If Not oList.Participants.Any() Then Return Nothing
        Return oList
    End Function

    Private Sub SetField(ByVal oList As TTParticipantList, ByVal oPart As TTParticipant, ByVal oColumn As TTSchemeColumn, ByVal sValue As String)
        Select Case oColumn.Type
            Case TTSchemeColumn.eColumnType.BuiltInParticipantField
                ' The column's value is parsed as a field name, ignoring case. Enum.Parse throws
                ' for a name that is not a field.
                Select Case CType([Enum].Parse(GetType(TTSchemeColumn.eParticipantField), oColumn.Value, True), TTSchemeColumn.eParticipantField)
                    Case TTSchemeColumn.eParticipantField.DeviceId, TTSchemeColumn.eParticipantField.PaddedDeviceId
                        ' Both device ID kinds are assigned the same way. An empty value assigns
                        ' none.
                        If sValue <> "" Then oPart.AssignDeviceID(sValue)
                    Case TTSchemeColumn.eParticipantField.FirstName
                        oPart.FirstName = sValue
                    Case TTSchemeColumn.eParticipantField.LastName
                        oPart.LastName = sValue
                    Case TTSchemeColumn.eParticipantField.CombinedName
                        ' Expects "Last, First": "Smith, Ann" gives last name Smith and first name
                        ' Ann. Without a comma the whole value becomes the last name.
                        Dim aNames As String() = sValue.Split(","c)
                        oPart.LastName = aNames(0).Trim
                        If aNames.Length > 1 Then oPart.FirstName = aNames(1).Trim
                    Case TTSchemeColumn.eParticipantField.UserId
                        oPart.ID = sValue
                    Case TTSchemeColumn.eParticipantField.VotingWeight
                        ' A non-numeric value leaves the weight unchanged. CInt rounds to even, so
                        ' "2.5" gives 2.
                        If IsNumeric(sValue) Then oPart.VotingWeight = CInt(sValue)
                    Case TTSchemeColumn.eParticipantField.InitialPoints
                        If IsNumeric(sValue) Then oPart.InitialPoints = CDbl(sValue)
                    Case TTSchemeColumn.eParticipantField.LMSId
                        oPart.LmsId = sValue
                    Case TTSchemeColumn.eParticipantField.EMail
                        oPart.Email = sValue
                End Select
            Case TTSchemeColumn.eColumnType.CustomParticipantField
                ' A custom header is added to the list the first time a column names it.
                If Not oList.HeaderExists(oColumn.Value) Then oList.AddHeader(oColumn.Value)
                oPart.Header(oColumn.Value) = sValue
        End Select
    End Sub

End Class
