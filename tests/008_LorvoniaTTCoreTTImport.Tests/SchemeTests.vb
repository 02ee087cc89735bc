Imports System.Xml
Imports Lorvonia.TTSessionLibrary
Imports Lorvonia.TTCore.TTImport
Imports Turning.Repository

''' <summary>Import/export schemes (*.tpex) from the program's Resources\Schemes folder and the repository's Schemes folder.</summary>
Public Class SchemeTests

    ''' <summary>
    ''' One file holds both an import part and an export part, so it is expected to be listed twice
    ''' under one name. include is accepted as both 'true' and 'TRUE'. The attendance rules go from
    ''' minpercent 100 down to a rule with no threshold.
    ''' </summary>
    Private Const kStandard As String = "<scheme version='1.2'>" &
        "<import include='true'><guid>11111111111111111111111111111111</guid><numheaderlines>1</numheaderlines><delimiter>,</delimiter>" &
        "<columns><column type='BuiltInParticipantField' value='1'/><column type='Ignored'/></columns></import>" &
        "<export include='TRUE'><guid>22222222222222222222222222222222</guid><delimiter>[tab]</delimiter><qualifier isoptional='true'>""</qualifier><extension>txt</extension>" &
        "<headercolumns><column type='ConstantString' value='Name'/><column type='QuestionResponses' value='Q[TTIndex]'/></headercolumns>" &
        "<columns><column type='BuiltInParticipantField' value='4' trimstring='0' trimlocation='TrimAllLeading'/><column type='TotalPointsEarned'/>" &
        "<column type='Percentage_PointsEarned_MaxPoints' value='%'/><column type='PerformanceScaleValue'/><column type='TotalPointsPossible'/><column type='QuestionResponses'/>" &
        "<column type='AttendanceStatus'><attendancerule status='Present' minpercent='100'/><attendancerule status='Partial' minpercent='1'/><attendancerule status='Absent'/></column></columns></export></scheme>"

    ''' <summary>
    ''' Turns each scheme into 'Type:Name', so both the order and the kind can be checked in one
    ''' assert.
    ''' </summary>
    Private Shared Function SchemesFound(oList As TTSchemeList) As String()
        Return oList.Schemes.Select(Function(s) s.SchemeType.ToString() & ":" & s.Name).ToArray()
    End Function

    <Fact>
    Public Sub SchemesAreListedFromProgramAndRepositoryFoldersAndApplyToSession()
        ' Built-in schemes are looked up in Resources\Schemes beside the assembly that holds
        ' TTSchemeList, so the test writes there.
        Dim sProgram As String = Path.Combine(Path.GetDirectoryName(GetType(TTSchemeList).Assembly.Location), "Resources", "Schemes")
        Dim sMaster As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        ' MasterDirectory is global. The old value is kept and put back in Finally, so later tests
        ' see the original folder.
        Dim sOldMaster As String = Repository.MasterDirectory
        Repository.MasterDirectory = sMaster & Path.DirectorySeparatorChar
        Directory.CreateDirectory(sProgram)
        Directory.CreateDirectory(Repository.SchemesDirectory)
        File.WriteAllText(Path.Combine(sProgram, "standard.tpex"), kStandard)
        ' The 'mine' scheme is expected to load with Hardcoded set. 'newer' at version 1.5 and
        ' 'off' with include='false' are expected to be left out.
        File.WriteAllText(Path.Combine(Repository.SchemesDirectory, "mine.tpex"),
                          "<scheme version='1.4'><export include='true'><guid>33333333333333333333333333333333</guid><hardcoded>true</hardcoded></export></scheme>")
        File.WriteAllText(Path.Combine(Repository.SchemesDirectory, "newer.tpex"),
                          "<scheme version='1.5'><export include='true'><guid>44444444444444444444444444444444</guid></export></scheme>")
        File.WriteAllText(Path.Combine(Repository.SchemesDirectory, "off.tpex"), "<scheme version='1.0'><export include='false'/></scheme>")
        Dim oList As New TTSchemeList()
        Try
            Assert.True(oList.LoadSchemes(TTSchemeList.eSchemeLoadType.Both))
        Finally
            ' The folders can be removed before the asserts, because LoadSchemes has already
            ' parsed every file into oList.
            Directory.Delete(sProgram, True)
            Directory.Delete(sMaster, True)
            Repository.MasterDirectory = sOldMaster
        End Try

        ' Program-folder schemes come first, and for one file the import comes before the export.
        Assert.Equal({"Import:standard", "Export:standard", "Export:mine"}, SchemesFound(oList))
        Assert.Equal(1, oList.ImportSchemes(0).NumHeaderLines)
        Assert.True(oList.ExportSchemes(1).Hardcoded)
        Dim oScheme As TTExportScheme = oList.ExportSchemes(0)
        Assert.Equal("22222222222222222222222222222222", oScheme.Id)
        ' The '[tab]' delimiter becomes vbTab, and the qualifier is the double quote written in
        ' the XML.
        Assert.Equal({vbTab, """", "txt"}, {oScheme.Delimiter, oScheme.Qualifier, oScheme.Extension})
        Assert.True(oScheme.IsQualifierOptional)
        Assert.True(oScheme.RequiresSession)
        Assert.Equal({TTSchemeColumn.eColumnType.ConstantString, TTSchemeColumn.eColumnType.QuestionResponses}, oScheme.HeaderColumns.Select(Function(c) c.Type).ToArray())
        Assert.Equal({TTSchemeColumn.eColumnType.BuiltInParticipantField, TTSchemeColumn.eColumnType.TotalPointsEarned, TTSchemeColumn.eColumnType.Percentage_PointsEarned_MaxPoints,
                      TTSchemeColumn.eColumnType.PerformanceScaleValue, TTSchemeColumn.eColumnType.TotalPointsPossible, TTSchemeColumn.eColumnType.QuestionResponses,
                      TTSchemeColumn.eColumnType.AttendanceStatus}, oScheme.Columns.Select(Function(c) c.Type).ToArray())
        Assert.Equal(TTSchemeColumn.eTrimType.TrimAllLeading, oScheme.Columns(0).TrimLocation)
        Assert.Equal("%", oScheme.Columns(2).Value)

        ' The attendance column against a session with two polls: all, one and none attended.
        Dim oSession As New TTSession(TTSessionType.DraleZa)
        Dim oParts As New TTParticipantList()
        For Each sDevice In {"1", "2", "3"}
            ' Each participant gets one device id, and the device ids are what the polls and the
            ' Participants lookup use.
            oParts.AddParticipant().AssignDeviceID(sDevice)
        Next
        oSession.ApplyParticipantList(oParts)
        Dim oPoll1 As TTAttendance = oSession.AddAttendance()
        Dim oPoll2 As TTAttendance = oSession.AddAttendance()
        ' The polls are indexed by device id. Device 1 attends 2 of 2 polls, device 2 attends 1 of
        ' 2, and device 3 attends none.
        oPoll1("1") = True
        oPoll2("1") = True
        oPoll2("2") = True
        Dim oColumn As TTSchemeColumn = oScheme.Columns(6)
        ' Device 1 at 100% meets the Present rule. Device 2 at 50% is below 100 but at least 1, so
        ' it is Partial. Device 3 at 0% falls through to Absent.
        Assert.Equal({"Present", "Partial", "Absent"}, {"1", "2", "3"}.Select(Function(d) oColumn.AttendanceStatus(oSession, oSession.Participants(d))).ToArray())
    End Sub
End Class
