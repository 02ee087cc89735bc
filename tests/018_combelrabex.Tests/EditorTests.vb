Imports com.belrabex.editor
Imports com.belrabex.javaEditor

''' <summary>The formula editor's model, driven as its editor window drives it.</summary>
Public Class EditorTests

    <Fact>
    Public Sub DeletingEveryEmptyCellKeepsTheTable()
        Dim table As String = "<math xmlns=""http://www.w3.org/1998/Math/MathML""><mtable><mtr><mtd /><mtd /></mtr><mtr><mtd /><mtd /></mtr></mtable></math>"
        Dim editor As EditorModelInterface = EditorModel.getNewInstance()
        editor.setMathML(table)
        ' Positions 1 to 9 run from before the first cell to after the last one; 127 is Delete.
        editor.setCaret(1, 8)
        editor.handleKeyEvent(127, False, False)
        Assert.Equal(table, editor.getMathML())
    End Sub

    <Fact>
    Public Sub WritesScriptsAndDisplayStyleAsStandardMathML()
        Dim editor As EditorModelInterface = EditorModel.getNewInstance()
        ' A script with an empty base stays in front of what follows it.
        Dim prescript As String = "<math xmlns=""http://www.w3.org/1998/Math/MathML""><msup><mrow /><mn>2</mn></msup><mi>x</mi></math>"
        editor.setMathML(prescript)
        Assert.Equal(prescript, editor.getMathML())
        ' A one-element row with displaystyle becomes that element inside an mstyle, nothing more.
        Assert.Equal("<math><mstyle displaystyle=""false""><mi>x</mi></mstyle><mo>+</mo></math>",
                     editor.formulaToStandard("<math><mrow displaystyle=""false""><mi>x</mi></mrow><mo>+</mo></math>"))
    End Sub

    <Fact>
    Public Sub RepaintingAnEmptyLargeOperatorDrawsItInTheSamePlace()
        Dim editor As EditorModelInterface = EditorModel.getNewInstance()
        editor.setDefaultStyles(editor.getDesiredDefaultStyles())
        editor.setMathML("<math><mo largeop=""true""></mo></math>")
        Dim image As New EditorImage()
        image.create(1, 1)
        editor.recalc(image.getGraphics())
        ' A window repaints without a new layout while nothing changes; the empty box is drawn as a square.
        Dim heights As New List(Of Integer)
        For i As Integer = 1 To 2
            image.create(editor.getFormulaWidth(), editor.getFormulaHeight())
            editor.paint(image.getGraphics())
            heights.Add(image.clipImage(0, 0, "false", &HFFFFFF).bi.Height)
        Next
        Assert.Equal(heights(0), heights(1))
    End Sub

End Class
