Imports System.Threading.Tasks
Imports com.belrabex.chartparsing
Imports com.belrabex.tokens
Imports com.belrabex.tokens.system

''' <summary>The chart parser and the tokenizers it reads, used as a grammar is loaded and applied.</summary>
Public Class ParsingTests

    <Fact>
    Public Sub UnknownWordIsAParseError()
        Dim g As New GrammarBNFBuilder()
        ' The two rules make sum a chain of x joined by +, with one rule on each line.
        g.load("sum ::= x + sum" & vbLf & "sum ::= x")
        Dim parser As TopDownParser = TopDownParser.newTopDownParser(g, "sum")
        ' Only x and + are reserved words, so y has no category and parsing throws.
        parser.setCategoryChooser(New ReservedWordsCategoryChooser(New com.belrabex.std.Array(Of String)(New String() {"x", "+"})))
        Assert.Throws(Of ChartParsingException)(Sub() parser.parse(New PlainTokens("x + y")))
    End Sub

    <Fact>
    Public Sub ParserIsReusedAfterAnAmbiguity()
        Dim g As New GrammarBNFBuilder()
        ' With no precedence, x + x * x can be grouped two ways, so the first parse records an
        ' ambiguity.
        g.load("e ::= e + e" & vbLf & "e ::= e * e" & vbLf & "e ::= x")
        Dim parser As TopDownParser = TopDownParser.newTopDownParser(g, "e")
        parser.parse(New PlainTokens("x + x * x"))
        ' The ambiguity is read from the chart's last error; it is not thrown.
        Assert.StartsWith("Ambiguity found.", parser.getChart().getLastError().Message)
        ' The same parser is used again, so it must not keep the failed state: a single x has one
        ' parse and finishes.
        parser.parse(New PlainTokens("x"))
        Assert.True(parser.getResultTree().parserFinished())
    End Sub

    <Fact>
    Public Sub SelfClosingElementWithAttributeIsClosed()
        Dim tokens As New SAXTokenizer("<mrow><mspace width=""1em""/></mrow>", "formula")
        ' The self-closing mspace comes out as an opening and closing tag pair, with its tokens
        ' joined by spaces.
        Assert.Equal("<mrow> <mspace  width = "" 1em "" > </mspace> </mrow>", PlainTokens.toString2(tokens.getVector(), True))
    End Sub

    <Fact>
    Public Sub EmptyDocumentHasAnEmptySpan()
        Dim tokens As New SAXTokenizer("", "formula")
        ' Run as a task with a 10-second limit, so a call that never returns fails instead of
        ' hanging; empty text must give the span 0 to 0.
        Dim span As Task(Of Long()) = Task.Run(Function() tokens.getParentPositions(0, 0))
        Assert.True(span.Wait(10000))
        Assert.Equal(New Long() {0, 0}, span.Result)
    End Sub

    <Fact>
    Public Sub FileThatImportsItselfIsReadOnce()
        Dim dir = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())).FullName
        IO.File.WriteAllText(IO.Path.Combine(dir, "g.txt"), "a" & vbLf & "@import g.txt" & vbLf & "b")
        ' The file imports itself between a and b, and the expected "a b" shows that the nested
        ' import adds nothing.
        Dim tokens As New StorageTokens(com.belrabex.system.Storage.newStorage(IO.Path.Combine(dir, "g.txt")))
        ' The folder is deleted before getVector is called, so the tokens must already hold the
        ' whole file once they are constructed.
        IO.Directory.Delete(dir, True)
        Assert.Equal("a b", PlainTokens.toString2(tokens.getVector(), True))
    End Sub

End Class
