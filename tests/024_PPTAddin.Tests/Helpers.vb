Imports PPTAddin
Imports PP = Microsoft.Office.Interop.PowerPoint

Public Module Helpers
    ''' <summary>Clicks a ribbon control and returns the slide being edited afterwards.</summary>
    Public Function Click(ByVal fx As AddinFixture, ByVal id As String) As PP.Slide
        Return fx.OnUI(Function()
                           fx.Host.ClickControl(id)
                           Return fx.App.ActiveWindow.View.Slide
                       End Function)
    End Function

    ''' <summary>Clicks a ribbon control that opens a dialog of that kind, works the dialog on the host's thread, and waits
    ''' until the click has run to its end.</summary>
    Public Sub ClickWithDialog(Of T As Form)(ByVal fx As AddinFixture, ByVal id As String, ByVal work As Action(Of T))
        Dim done = fx.BeginOnUI(Sub() fx.Host.ClickControl(id))
        Assert.True(fx.WaitFor(Function() Application.OpenForms.OfType(Of T)().Any()), GetType(T).Name & " shown")
        fx.OnUI(Sub()
                    Dim f = Application.OpenForms.OfType(Of T)().First()
                    Try
                        work(f)
                    Finally
                        If f.Visible Then f.Close() ' a failed check doesn't leave the dialog open
                    End Try
                End Sub)
        Assert.True(done.AsyncWaitHandle.WaitOne(20000), id & " ended")
    End Sub

    ''' <summary>A control or other member an object keeps to itself, by name.</summary>
    Public Function Member(Of T)(ByVal o As Object, ByVal name As String) As T
        Const all = Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Dim p = o.GetType().GetProperty(name, all)
        Return CType(If(p IsNot Nothing, p.GetValue(o), o.GetType().GetField(name, all).GetValue(o)), T)
    End Function

    ''' <summary>Picks an entry of a ribbon drop-down in the host's menus, as the user does (once the host shows it).</summary>
    Public Sub Choose(ByVal fx As AddinFixture, ByVal id As String, ByVal index As Integer)
        Dim found As ToolStripComboBox = Nothing
        Dim walk As Action(Of ToolStripItemCollection) = Nothing
        walk = Sub(items)
                   For Each i As ToolStripItem In items
                       If TypeOf i Is ToolStripComboBox AndAlso i.Name = id Then found = CType(i, ToolStripComboBox)
                       If TypeOf i Is ToolStripMenuItem Then walk(CType(i, ToolStripMenuItem).DropDownItems)
                   Next
               End Sub
        Assert.True(fx.WaitFor(Function()
                                   walk(fx.Host.MainMenuStrip.Items)
                                   Return found IsNot Nothing AndAlso found.Items.Count > index
                               End Function), id)
        fx.OnUI(Sub() found.SelectedIndex = index)
    End Sub

    Public Function ShapeNames(ByVal fx As AddinFixture, ByVal s As PP.Slide) As List(Of String)
        Return fx.OnUI(Function() s.Shapes.Cast(Of PP.Shape)().Select(Function(x) x.Name).ToList())
    End Function

    ''' <summary>The picture file a shape's fill was last given (the chart image).</summary>
    Public Function FillPicture(ByVal fx As AddinFixture, ByVal s As PP.Slide, ByVal name As String) As String
        Return fx.OnUI(Function()
                           Dim f = s.Shapes(name).Fill
                           Return CStr(f.GetType().GetField("PictureFile", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f))
                       End Function)
    End Function

    ''' <summary>A new presentation in its own window, so a show starts at its first slide.</summary>
    Public Sub NewPresentation(ByVal fx As AddinFixture)
        fx.EndShows()
        fx.OnUI(Sub() fx.App.Presentations.Add())
    End Sub

    Public Function Results(ByVal ParamArray pairs As Object()) As String
        Dim r As New Lorvonia.TTSessionLibrary.TTResults
        For i = 0 To pairs.Length - 2 Step 2
            r.Results.Add(New Lorvonia.TTSessionLibrary.TTResult(CStr(pairs(i)), CStr(i \ 2 + 1), CDbl(pairs(i + 1))) With {.SecondaryName = "Team " & (i \ 2 + 1)})
            r.Responses += CInt(pairs(i + 1))
        Next
        r.Responders = r.Responses
        Return r.Save()
    End Function
End Module
