' A presenter on loopback talking to 001's TTPresenterWare while the bar runs: connecting, state, the question list, results, and the port from the settings.
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports Turning.Repository
Imports SyraTix

''' <summary>
''' Shares the "bar" collection, so it never runs alongside the other bar tests, whose bar would
''' hold the same settings.
''' </summary>
<Collection("bar")>
Public Class PresenterTests
    Inherits BarTestBase

    Public Sub New(fx As BarFixture)
        MyBase.New(fx)
        ' Set in the constructor, which runs before RunBar, so the bar starts its presenter
        ' listener on this port.
        Settings.EnableiPadPresenter = True
        Settings.IpadPresenterPort = FreePort()
    End Sub

    Private Shared Function FreePort() As Integer
        ' Port 0 makes the OS pick an unused port; it is read from the bound endpoint, and the
        ' listener is then stopped so the bar can bind it.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        FreePort = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
    End Function

    ''' <summary>A paired presenter: it connects (the bar's reply is returned by Accepted) and goes on as an already paired device does.</summary>
    Private NotInheritable Class Presenter
        Implements IDisposable
        Private _client As TcpClient
        ''' <summary>
        ''' The reply to the connect request, kept so tests can check what the bar accepted with.
        ''' </summary>
        Public ReadOnly Accepted As XElement

        Public Sub New(port As Integer)
            ' The bar may not be listening yet, so a refused connection is retried every 50 ms for
            ' up to 5 seconds.
            Dim deadline = Date.Now.AddSeconds(5)
            Do
                _client = New TcpClient()
                Try
                    _client.Connect(IPAddress.Loopback, port)
                Catch ex As SocketException When Date.Now < deadline
                    Thread.Sleep(50)
                End Try
            Loop Until _client.Connected
            ' Makes a read with no data throw an IOException after 5 s instead of blocking for
            ' ever.
            _client.GetStream().ReadTimeout = 5000
            Accepted = Ask("<connect version=""1.0"" />")
            ' A paired device follows connect with continue, and the bar must acknowledge it
            ' before requests are answered.
            Assert.Equal("acknowledge", Ask("<continue />").Name.LocalName)
        End Sub

        ''' <summary>Sends one request and reads its reply (the bar's keep-alives are skipped).</summary>
        Public Function Ask(request As String) As XElement
            Dim bytes = Encoding.ASCII.GetBytes(request)
            _client.GetStream().Write(bytes, 0, bytes.Length)
            Dim text As String = ""
            Dim buffer(4095) As Byte
            Dim deadline = Date.Now.AddSeconds(10)
            Do
                Dim count = _client.GetStream().Read(buffer, 0, buffer.Length)
                ' Zero bytes means the bar closed the connection, so there is no reply to parse.
                If count = 0 Then Return Nothing
                ' Keep-alive elements can arrive before or inside a reply, so they are removed
                ' from the whole accumulated text before parsing.
                text = (text & Encoding.ASCII.GetString(buffer, 0, count)).Replace("<connectiontest />", "")
                Try
                    ' Parsing fails until the whole element has arrived, so a reply split across
                    ' several reads is retried after each read.
                    Return XElement.Parse(text)
                Catch ex As Xml.XmlException
                    ' Not all of the reply has come yet.
                End Try
            Loop Until Date.Now > deadline
            ' The deadline is only checked after a read returns, and any single read is also
            ' bounded by the 5 s read timeout.
            Return Nothing
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Closing the client ends this presenter's connection, so each Using block pairs once.
            _client.Close()
        End Sub
    End Class

    <Fact>
    Public Sub PresenterIsAcceptedAndReadsTheStateAndTheQuestionList()
        Dim file = QuestionListFile("Presenter", "Best colour?", "Best fruit?")
        Dim seen As New List(Of String)
        RunBar(file, Repository.Auto,
            [Do](Sub()
                     ' The Using block closes the connection before the bar is shut down.
                     Using presenter As New Presenter(Settings.IpadPresenterPort)
                         seen.Add(presenter.Accepted.ToString(SaveOptions.DisableFormatting))
                         seen.Add(presenter.Ask("<staterequest />").ToString(SaveOptions.DisableFormatting))
                         seen.Add(String.Join("|", presenter.Ask("<slidelistrequest />").Elements("slide").Select(Function(s) s.Element("title").Value)))
                         ' The session holds no question yet, so the first slide has no notes.
                         seen.Add(presenter.Ask("<sliderequest index=""1"" />").ToString(SaveOptions.DisableFormatting))
                         ' Starts the first question, after which the same slide request returns a
                         ' notes element.
                         Bar.btnPoll.PerformClick()
                         seen.Add(presenter.Ask("<sliderequest index=""1"" />").ToString(SaveOptions.DisableFormatting))
                     End Using
                 End Sub))
        ' The accept reply carries the current user name as its id.
        Assert.Equal({"<accept type=""2"" version=""1.0"" id=""" & Environment.UserName & """ />",
                      "<state polling=""closed"" response=""0"" feedback=""0"" index=""0"" count=""2"" />",
                      "Best colour?|Best fruit?",
                      "<slide />",
                      "<slide><notes /></slide>"}, seen)
    End Sub

    <Fact>
    Public Sub PresenterReadsThePollsStateAndResultsFromThreeKeypads()
        Dim file = QuestionListFile("Presenter", "Best colour?", "Best fruit?")
        Dim seen As New List(Of String)
        RunBar(file, Repository.Auto,
            [Do](Sub() Bar.btnPoll.PerformClick()),
            Once(Function() AnywhereObject.IsPolling,
                 Sub()
                     ' One keypad on 1 and two on 2 give the results 1, 2 and 0, with the divisor
                     ' 3 equal to the response count.
                     Press("1A2B3C", "1")
                     Press("4D5E6F", "2")
                     Press("7A8B9C", "2")
                     ' The presenter pairs while the poll is open, so its state shows
                     ' polling="open" with three responses.
                     Using presenter As New Presenter(Settings.IpadPresenterPort)
                         seen.Add(presenter.Ask("<staterequest />").ToString(SaveOptions.DisableFormatting))
                         Dim results = presenter.Ask("<resultsrequest />")
                         seen.Add(results.Attribute("divisor").Value & ": " & String.Join(" ", results.Elements("result").Select(Function(r) r.Value)))
                     End Using
                 End Sub))
        Assert.Equal({"<state polling=""open"" response=""3"" feedback=""0"" index=""0"" count=""2"" />", "3: 1 2 0"}, seen)
    End Sub

    <Fact>
    Public Sub ChangingThePortInTheSettingsMovesTheListener()
        ' The port the constructor chose before the bar started.
        Dim oldPort = Settings.IpadPresenterPort
        Dim newPort = FreePort()
        Dim seen As New List(Of String)
        RunBar("", Repository.Auto,
            [Do](Sub()
                     ' Changed while the bar runs: the next connection must reach the new port.
                     Settings.IpadPresenterPort = newPort
                     Using presenter As New Presenter(newPort)
                         seen.Add(presenter.Accepted.Name.LocalName)
                     End Using
                     Using client As New TcpClient()
                         ' Nothing listens on the old port any more, so connecting there is
                         ' refused.
                         Assert.Throws(Of SocketException)(Sub() client.Connect(IPAddress.Loopback, oldPort))
                     End Using
                 End Sub))
        Assert.Equal({"accept"}, seen)
    End Sub

End Class
