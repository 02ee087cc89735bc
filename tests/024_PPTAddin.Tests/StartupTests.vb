Imports PPTAddin

<Collection("addin")>
Public Class StartupTests
    Private ReadOnly fx As AddinFixture

    Public Sub New(fixture As AddinFixture)
        fx = fixture
    End Sub

    ''' <summary>
    ''' Waits for the add-in to find the main program, then checks that the Settings message arrived
    ''' and that the countdown default of 30 came from it.
    ''' </summary>
    <Fact>
    Public Sub HostLoadsAddin_ItConnectsToTheMainProgram_AndItsTabShows()
        Assert.True(fx.WaitFor(Function() ControlModule.ServerFound), "ServerFound")
        Assert.NotEmpty(fx.MessagesOf(ClientMessages.Settings))
        Assert.True(fx.WaitFor(Function() Common.g_oTPRibbon IsNot Nothing))
        Assert.Equal(30, ControlModule.g_oSettings.DefaultCountdownTime)
        ' The add-in's tab shows once the main program is found: its groups become the host's menus.
        Assert.True(fx.WaitFor(Function() fx.Host.MainMenuStrip.Items.Count > 2), "ribbon tab")
    End Sub
End Class

''' <summary>
''' Binds the "addin" collection name to one shared AddinFixture, so every test class marked with
''' that collection runs against the same host and add-in, one after another.
''' </summary>
<CollectionDefinition("addin")>
Public Class AddinCollection
    Implements ICollectionFixture(Of AddinFixture)
End Class
