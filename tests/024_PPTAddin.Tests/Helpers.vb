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
