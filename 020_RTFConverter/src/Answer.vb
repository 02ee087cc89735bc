' Builds the XML for one answer choice. It keeps both the original HTML and a plain-text copy, a
' flag for whether it is the correct choice, and its index. Save writes those values and calls
' SaveImages, which lists the image files referenced in the HTML using the shared scanner in
' Question.GetImages.
Imports System
Imports System.Collections.Generic
Imports System.Xml

Class Answer
    Public AnswerHTML As String
    Public AnswerText As String
    ''' <summary>
    ''' Starts False. Question.Save sets it to True for the answer whose key matches the ANS
    ''' property, before it saves the answers.
    ''' </summary>
    Public IsCorrect As Boolean = False
    Public Index As String

    Public Sub New(ByVal sIndex As String, ByVal sHTML As String)
        AnswerHTML = sHTML
        ' Both forms are kept, so the saved element has a text copy and an HTML copy of the same
        ' content.
        AnswerText = Common.StripHTML(sHTML)
        Index = sIndex
    End Sub
    Public Function Save(ByVal oDoc As XmlDocument) As XmlElement
        ' Used to build entire xml structure
        Dim oTopElement As XmlElement = oDoc.CreateElement("answer")
        ' Create any other desired XML nodes 
        Dim oElement As XmlElement

        oTopElement.SetAttribute("index", Index.ToString())
        ' Boolean.ToString gives "True" or "False". The value attribute carries the same fact as
        ' "correct" or "incorrect".
        oTopElement.SetAttribute("iscorrect", IsCorrect.ToString())
        If IsCorrect Then
            oTopElement.SetAttribute("value", "correct")
        Else
            oTopElement.SetAttribute("value", "incorrect")
        End If
        oElement = oDoc.CreateElement("answertext")
        oElement.InnerText = AnswerText
        oTopElement.AppendChild(oElement)
        oElement = oDoc.CreateElement("answerhtml")
        oElement.InnerText = AnswerHTML
        oTopElement.AppendChild(oElement)
        oElement = SaveImages(oDoc)
        oTopElement.AppendChild(oElement)
        Return oTopElement
    End Function
    Private Function SaveImages(ByVal oDoc As XmlDocument) As XmlElement
        Dim oImagesElement As XmlElement
        Dim oImageElement As XmlElement
        Dim oImages As List(Of String)
        oImagesElement = oDoc.CreateElement("images")
        ' The filenames come back without the "images\" prefix that Question.ProcessImages adds,
        ' so they are relative to the images folder.
        oImages = Question.GetImages(AnswerHTML)
        oImagesElement.SetAttribute("count", oImages.Count.ToString())
        For Each sIndex As String In oImages
            oImageElement = oDoc.CreateElement("image")
            oImageElement.SetAttribute("filename", sIndex)
            oImagesElement.AppendChild(oImageElement)
        Next
        Return oImagesElement
    End Function
End Class
