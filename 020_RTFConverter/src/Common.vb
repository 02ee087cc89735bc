' Shared helpers: StripHTML turns HTML into plain text with image and line-break markers,
' FixImages points relative image sources at a working path, and SaveQuestionListDoc builds a
' questionlist XML document from the global question collection.
Imports System.Text.RegularExpressions
Imports System.Xml
Imports com.chilkatsoft
Imports Itenso.Sys
Imports Itenso.Rtf
Imports Itenso.Rtf.Support
Imports Itenso.Rtf.Converter.Html

Module Common

    Public saTrimText() As String = {"answer section", "true/false", "modified true/false", _
    "multiple choice", "multiple response", "bimodal", "yes/no", "numeric response", "completion", "matching", _
    "short answer", "problem", "essay", "case"}


    Public Function StripHTML(ByVal sData As String) As String

        ' Turning "<img " into "[IMAGE]<" leaves the rest of the tag for the regex to remove, so
        ' "a<img src='x'>b" ends up as "a[IMAGE]b".
        sData = Replace(sData, "<img ", "[IMAGE]<")
        sData = Replace(sData, "<br", vbCrLf & "<")
        sData = Replace(sData, "&nbsp;", vbCrLf)

        If sData Is Nothing Then
            Return ""
        End If
        ' Only removes bracketed runs that hold no other angle bracket.
        Return Regex.Replace(sData, "<[^<>]+>", "")
    End Function

    Public Function FixImages(ByVal sHTML As String, ByVal WorkingPath As String) As String

        ' All four cases (single or double quote, backslash or slash) are rewritten to use a
        ' forward slash after WorkingPath.
        sHTML = Replace(sHTML, "src='images\", "src='" & WorkingPath & "/images/")
        sHTML = Replace(sHTML, "src=" & Chr(34) & "images\", "src=" & Chr(34) & WorkingPath & "/images/")
        sHTML = Replace(sHTML, "src='images/", "src='" & WorkingPath & "/images/")
        sHTML = Replace(sHTML, "src=" & Chr(34) & "images/", "src=" & Chr(34) & WorkingPath & "/images/")

        Return sHTML


    End Function


    Public Function SaveQuestionListDoc() As XmlDocument

        Dim doc As New XmlDocument
        Dim oQ As Question
        Dim oChild As XmlElement
        Dim rootNode As XmlElement = SaveQuestionListNode(doc)
        Dim questionNode As XmlElement = doc.CreateElement("questions")
        questionNode.SetAttribute("count", CStr(QuestionInfo.oQuestions.Count))
        rootNode.AppendChild(questionNode)


        ' Each question writes its own element into the same document, in collection order.
        For Each oQ In QuestionInfo.oQuestions
            oChild = oQ.Save(doc)
            questionNode.AppendChild(oChild)
        Next

        ' The questiongroups element is always written empty.
        questionNode = doc.CreateElement("questiongroups")
        rootNode.AppendChild(questionNode)


        Return doc

    End Function

    Private Function SaveQuestionListNode(ByVal oDoc As XmlDocument) As XmlElement

        Dim sVersion As String
        ' Month is not zero-padded, so month 3 gives a ".3" suffix.
        sVersion = Now.Year.ToString & "." & Now.Month.ToString

        Dim rootNode As XmlElement
        rootNode = oDoc.CreateElement("questionlist")
        rootNode.SetAttribute("version", sVersion)
        rootNode.SetAttribute("type", "")
        ' An XmlDocument takes only one root, so this runs once per new document.
        oDoc.AppendChild(rootNode)

        Return rootNode

    End Function

End Module
