' The participant tools of the bar: attendance and registration, each polling through the controller while its dialog is open.
Imports Lorvonia.TTSessionLibrary
Imports Turning.Repository
Imports SyraTix

<Collection("bar")>
Public Class ParticipantTests
    Inherits BarTestBase

    Public Sub New(fx As BarFixture)
        MyBase.New(fx)
    End Sub

    ''' <summary>
    ''' The search is recursive into child controls and takes the first match. It throws
    ''' IndexOutOfRangeException when no control has that name.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(owner As Control, name As String) As T
        Return CType(owner.Controls.Find(name, True)(0), T)
    End Function

    <Fact>
    Public Sub AttendanceMarksWhoRespondsPresent()
        Dim seen As New List(Of String)
        ' An empty question-list file starts the bar with no list. Bob holds 1A0002, so key 1 on
        ' that device marks him present.
        RunBar("", Course("Ann", "Bob"),
            [Do](Sub() Bar.mnuAttendance.PerformClick()),
            Once(Function() Visible(Of TTUserControls.frmAttendance)() IsNot Nothing,
                 Sub()
                     ' Records whether polling is open and whether the attendance form itself is
                     ' the controller's polling object.
                     seen.Add(AnywhereObject.CurrentPollingState.ToString() & " " & (AnywhereObject.PollingObject Is Visible(Of TTUserControls.frmAttendance)()))
                     Press("1A0002", "1")
                 End Sub),
            Once(Function() Find(Of Control)(Visible(Of TTUserControls.frmAttendance)(), "btnAttended").Text.Contains("1"),
                 Sub() Find(Of Control)(Visible(Of TTUserControls.frmAttendance)(), "btnClose").Select()),
            [Do](Sub() CType(Find(Of Control)(Visible(Of TTUserControls.frmAttendance)(), "btnClose"), IButtonControl).PerformClick()),
            Once(Function() Visible(Of TTUserControls.frmAttendance)() Is Nothing,
                 Sub() seen.Add(AnywhereObject.CurrentSession.AttendanceCount() & " " & (AnywhereObject.PollingObject Is Nothing) & " " & AnywhereObject.CurrentPollingState.ToString())))
        ' Expected: polling is open with the form as polling object; after closing, one attendee,
        ' no polling object, and polling closed.
        Assert.Equal({"Open True", "1 True Closed"}, seen)
    End Sub

    <Fact>
    Public Sub RegistrationAssignsTheDeviceThatAnswersToTheParticipantOfItsKey()
        Dim seen As New List(Of String)
        RunBar("", Course("Ann", "Bob"),
            [Do](Sub()
                     ' Records whether the registration menu item is enabled before it is clicked.
                     seen.Add(Bar.mnuRegistrationTool.Enabled.ToString())
                     Bar.mnuRegistrationTool.PerformClick()
                 End Sub),
            Once(Function() Visible(Of TTUserControls.frmRegistration)() IsNot Nothing,
                 Sub()
                     Dim reg = Visible(Of TTUserControls.frmRegistration)()
                     CType(Find(Of Control)(reg, "btnPoll"), IButtonControl).PerformClick()
                     seen.Add(AnywhereObject.CurrentPollingType.ToString() & " " & AnywhereObject.CurrentPollingState.ToString())
                     ' Key 2 on the first page takes the second participant.
                     Press("9E9999", "2")
                     reg.Close()
                 End Sub),
            Once(Function() Visible(Of TTUserControls.frmRegistration)() Is Nothing,
                 Sub()
                     Dim bob = AnywhereObject.CurrentSession.ParticipantList.Participants.Cast(Of TTParticipant)().Single(Function(p) p.FirstName = "Bob")
                     seen.Add(bob.AssignedDeviceID & " " & (AnywhereObject.PollingObject Is Nothing) & " " & AnywhereObject.CurrentPollingState.ToString())
                 End Sub))
        ' Expected: the menu is enabled, registration polling is open while the dialog runs, and
        ' afterwards Bob holds 9E9999 with polling closed.
        Assert.Equal({"True", "Registration Open", "9E9999 True Closed"}, seen)
    End Sub

End Class
