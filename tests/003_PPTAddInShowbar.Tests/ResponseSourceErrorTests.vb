' The response source's errors as the showbar records them in the session.
Imports System.Reflection
Imports Lorvonia.TTResponseSources

<Collection("showbar")>
Public Class ResponseSourceErrorTests
    Private ReadOnly fx As ShowbarFixture

    Public Sub New(fixture As ShowbarFixture)
        fx = fixture
    End Sub

    <Fact>
    Public Sub BadDeviceIdError_BecomesAnEventOfTheSession()
        Using addin As New AddIn(fx)
            ' 001 hands a code it does not answer itself on to ErrorMessage subscribers.
            Dim raise = GetType(TTResponseSource).GetMethod("RaiseErrorMessage", BindingFlags.NonPublic Or BindingFlags.Instance)
            fx.OnUi(Function() raise.Invoke(fx.Source, {TTResponseSourceCodes.BadDeviceId, "0ZZZZZ", Nothing}))
            Dim ev = fx.OnUi(Function() PPTAddInShowbar.ControlModule.m_oSession.TTSessionEvents.OfType(Of TTEvents.BadDeviceIdEvent)().Single())
            Dim saved As New Text.StringBuilder
            Using w = Xml.XmlWriter.Create(saved)
                ev.Save(w)
            End Using
            Assert.Contains("<parameter>0ZZZZZ</parameter>", saved.ToString())
        End Using
    End Sub
End Class
