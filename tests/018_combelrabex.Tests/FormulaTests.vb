Imports System.Collections.Generic
Imports System.Drawing
Imports com.belrabex.editor.services

''' <summary>The formula engine's public services, called as the question editor calls them.</summary>
Public Class FormulaTests

    <Fact>
    Public Sub RendersFractionRootAndSumToPng()
        ' A sum with limits below and above, followed by one over the square root of i.
        Dim mml As String = "<math><munderover><mo>&#x2211;</mo><mrow><mi>i</mi><mo>=</mo><mn>1</mn></mrow><mi>n</mi></munderover>" &
            "<mfrac><mn>1</mn><msqrt><mi>i</mi></msqrt></mfrac></math>"
        ' renderPng returns the encoded image as bytes, which are read back through a
        ' MemoryStream.
        Dim png As Byte() = New PublicServices().renderPng(mml, Nothing, New Dictionary(Of String, String), Nothing)

        Using bmp As New Bitmap(New MemoryStream(png))
            ' Limits above and below the sum make it three lines high.
            Assert.InRange(bmp.Width, 40, 200)
            Assert.InRange(bmp.Height, 40, 120)
            ' The fraction bar is the longest run of dark pixels in one row.
            Dim longest As Integer = 0
            ' Every row is scanned for its longest unbroken run of pixels darker than half
            ' brightness; the run starts again at each light pixel and at each new row.
            For y As Integer = 0 To bmp.Height - 1
                Dim run As Integer = 0
                For x As Integer = 0 To bmp.Width - 1
                    ' For a row reading dark, dark, light, dark, run goes 1, 2, 0, 1 and longest
                    ' stays at 2.
                    run = If(bmp.GetPixel(x, y).GetBrightness() < 0.5F, run + 1, 0)
                    longest = Math.Max(longest, run)
                Next
            Next
            Assert.InRange(longest, 12, 40)
        End Using
    End Sub

    <Fact>
    Public Sub LatexToMathMLAndBack()
        Dim services As New PublicServices()
        ' With False, an unknown command is not kept; the last test shows it then throws.
        Dim mml As String = services.latex2mathml("x^{2}+\frac{1}{\sqrt{y}}", False, Nothing)
        ' The result wraps the whole formula in one mrow and carries the MathML namespace.
        Assert.Equal("<math xmlns=""http://www.w3.org/1998/Math/MathML""><mrow><msup><mi>x</mi><mn>2</mn></msup><mo>+</mo>" &
                     "<mfrac><mn>1</mn><msqrt><mi>y</mi></msqrt></mfrac></mrow></math>", mml)
        ' On the way back, braces around a single-character argument are dropped, so x^{2} becomes
        ' x^2 and \frac{1} becomes \frac1, while the second fraction argument keeps its braces
        ' around \sqrt{y}.
        Assert.Equal("x^2+\frac1{\sqrt{y}}", services.mathml2latex(mml, False, Nothing))
    End Sub

    <Fact>
    Public Sub MathMLToAccessibleText()
        Dim mml As String = "<math><msup><mi>x</mi><mn>2</mn></msup><mo>+</mo><mfrac><mn>1</mn><msqrt><mi>&#x3c0;</mi></msqrt></mfrac></math>"
        ' Each structure is read with an opening phrase and a matching closing word: end power,
        ' end root, end fraction.
        Assert.Equal("x to the power of 2 end power plus fraction 1 over square root of pi end root end fraction",
                     New PublicServices().mathml2accessible(mml, "en", Nothing))
    End Sub

    <Fact>
    Public Sub LatexWithoutMathMLIsKeptOnlyWhenAsked()
        Dim services As New PublicServices()
        ' With True, the unknown command is kept as a LaTeX annotation inside the returned MathML;
        ' with False, the same input throws ServicesException.
        Assert.Contains("<annotation encoding=""LaTeX"">\unknown{x}</annotation>", services.latex2mathml("\unknown{x}", True, Nothing))
        Assert.Throws(Of ServicesException)(Function() services.latex2mathml("\unknown{x}", False, Nothing))
    End Sub

End Class
