Imports System.Security.Cryptography
Imports System.Text

' WinForms under Mono must not run on two threads at once.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' These tests show a modal dialog on the test's own thread and use timers to act on it while
''' ShowDialog is running.
''' </summary>
Public Class EULATests

    ''' <summary>
    ''' A 50 ms timer looks for a visible modal form and calls act once, then stops. After 10 s it
    ''' stops without calling act.
    ''' </summary>
    Private Shared Sub WhenShown(act As Action(Of Form))
        Dim started = Date.Now
        Dim tm As New Timer With {.Interval = 50}
        AddHandler tm.Tick, Sub()
                                ' LastOrDefault takes the most recently opened modal form, which
                                ' is how the nested WhenShown in the print test reaches the print
                                ' dialog rather than the EULA.
                                Dim f = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(x) x.Visible AndAlso x.Modal)
                                If f IsNot Nothing OrElse (Date.Now - started).TotalSeconds > 10 Then
                                    tm.Stop()
                                    If f IsNot Nothing Then act(f)
                                End If
                            End Sub
        tm.Start()
    End Sub

    Private Shared Function Control(f As Form, name As String) As Control
        ' Single requires exactly one control of that name anywhere in the form's tree and throws
        ' otherwise.
        Return f.Controls.Find(name, True).Single()
    End Function

    <Fact>
    Public Sub FirstStart_AcceptNeedsTheTickBox()
        Dim states As New List(Of Boolean)
        Using eula As New CYVIRO.frmEULA(True)
            WhenShown(Sub(f)
                          Dim accept = Control(f, "btnAcceptClose"), tick = CType(Control(f, "chkAccept"), CheckBox)
                          states.Add(accept.Enabled)
                          tick.Checked = True
                          states.Add(accept.Enabled)
                          states.Add(Control(f, "btnDecline").Visible)
                          ' Clicking Accept ends the dialog with OK, which the ShowDialog assert
                          ' below checks.
                          CType(accept, IButtonControl).PerformClick()
                      End Sub)
            Assert.Equal(DialogResult.OK, eula.ShowDialog())
        End Using
        ' Accept is disabled before the box is ticked and enabled after it, and Decline is visible
        ' on first start.
        Assert.Equal({False, True, True}, states)
    End Sub

    <Fact>
    Public Sub LaterViewing_OnlyCloses()
        Dim states As New List(Of Boolean)
        Using eula As New CYVIRO.frmEULA(False)
            WhenShown(Sub(f)
                          states.Add(Control(f, "chkAccept").Visible)
                          states.Add(Control(f, "btnDecline").Visible)
                          CType(Control(f, "btnAcceptClose"), IButtonControl).PerformClick()
                      End Sub)
            eula.ShowDialog()
            ' For later viewing, the Accept button reads "Close".
            Assert.Equal("Close", Control(eula, "btnAcceptClose").Text)
        End Using
        Assert.Equal({False, False}, states)
    End Sub

    <Fact>
    Public Sub StartUpHash_IsTheHashOfTheShownAgreement()
        ' The hash is SHA-1 over the UTF-8 bytes of the agreement HTML. BitConverter writes the
        ' bytes as hex pairs joined by hyphens, and GetEULAHash must give the same text.
        Dim hash = BitConverter.ToString(New SHA1CryptoServiceProvider().ComputeHash(Encoding.UTF8.GetBytes(CYVIRO.Common.EULAHTML)))
        Assert.Equal(hash, New EvraTro.EULA().GetEULAHash())
        Assert.Contains("License Agreement", CYVIRO.Common.EULAHTML)
    End Sub

    <Fact>
    Public Sub Print_WritesThePdfThenAsksThePrintDialog()
        Dim temp = Path.Combine(Path.GetTempPath(), "eula-" & Guid.NewGuid().ToString("N"))
        ' Temp is pointed at a fresh folder so the PDF lands somewhere known. The Finally block
        ' restores it and deletes the folder.
        Dim oldTemp = Environment.GetEnvironmentVariable("Temp")
        Environment.SetEnvironmentVariable("Temp", temp)
        Dim asked As String = Nothing
        Try
            Using eula As New CYVIRO.frmEULA(False)
                WhenShown(Sub(f)
                              ' The inner wait is set up before Print is clicked, so its timer
                              ' catches the print dialog opened during the click.
                              WhenShown(Sub(dlg)
                                            asked = dlg.Text
                                            dlg.Close()
                                        End Sub)
                              CType(Control(f, "btnPrint"), IButtonControl).PerformClick()
                              ' Closing the EULA form ends its ShowDialog.
                              f.Close()
                          End Sub)
                eula.ShowDialog()
            End Using
            ' A PDF file starts with the "%PDF-" header.
            Assert.StartsWith("%PDF-", File.ReadAllText(Path.Combine(temp, "Northwind Response Systems", "Printing", "EULA.pdf")))
            Assert.Equal("Print", asked)
        Finally
            Environment.SetEnvironmentVariable("Temp", oldTemp)
            If Directory.Exists(temp) Then Directory.Delete(temp, True)
        End Try
    End Sub

End Class
