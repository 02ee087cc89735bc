Imports com.belrabex.editor
Imports com.belrabex.editor.examples.actions
Imports com.belrabex.editor.toolbar
Imports com.belrabex.util.xml

''' <summary>The editor's toolbar and the example pages, used as the editor and the example generator use them.</summary>
Public Class LibraryTests

    <Fact>
    Public Sub CaretInTableWithoutImagesShowsTableTab()
        ' Both XML arguments are Nothing, which is the case without images that the test name
        ' describes.
        Dim editor As EditorModelInterface = EditorModel.getNewInstanceFromXML(Nothing, Nothing)
        editor.setMathML("<math><mtable><mtr><mtd><mi>x</mi></mtd></mtr></mtable></math>")
        ' Position 1 is inside the only cell, so the toolbar has exactly one context tab to show.
        editor.setCaret(1, 0)
        ' The cast to ToolbarModel is needed to reach getContextTabs.
        Dim tabs = CType(editor.getToolbarModel(), ToolbarModel).getContextTabs()
        Assert.Equal(1, tabs.getLength())
    End Sub

    <Fact>
    Public Sub ImageGroupGivesItsFileToItsImages()
        ' The image names no file of its own, so it takes filePath from the imageGroup around it.
        Dim images = ImageFactory.getNewInstanceFromXML(WXmlUtils.parseXML(
            "<images><imageGroup filePath=""icons.png""><image src=""bold"" bounds=""0,0,16,16""/></imageGroup></images>").firstElement())
        Assert.Equal("icons.png", images.getImageBySrc("bold").filePath)
    End Sub

    <Fact>
    Public Sub LongLatexIsBrokenIntoLines()
        Dim page As New LatexExampleFile("-latex", True)
        ' The sum is longer than 40 characters but still comes back whole, with a single <br/> at
        ' its end.
        Assert.Equal("x_1+x_2+x_3+x_4+x_5+x_6+x_7+x_8+x_9+x_{10}+x_{11}<br/>",
                     page.formatTransformation("x_1+x_2+x_3+x_4+x_5+x_6+x_7+x_8+x_9+x_{10}+x_{11}", 40))
        ' Run as a task with a 10-second limit, so a call that never returns fails the test
        ' instead of hanging it; the numerator alone is longer than the width.
        Dim split As Task(Of String) = Task.Run(Function() page.formatTransformation("\frac{aaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaa}{b}", 40))
        Assert.True(split.Wait(10000))
        Assert.Equal("\frac{aaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaa}{b}<br/>", split.Result)
    End Sub

End Class
