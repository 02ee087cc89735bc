' Places a user-chosen picture to the left of each correct answer, sharing one image path across
' all instances. AddObject clears old indicators through the base class and asks for an image file
' only while no path is stored. It then sizes and positions one embedded picture per correct
' answer from the TPAnswers paragraphs. Each picture is named and tagged CAI1, CAI2 and so on and
' passed to FinishAddObject.
Imports System.Windows.Forms
Imports Microsoft.Office.Interop
Public Class TPCustom
    Inherits TPCorrectAnswerIndicator

    ''' <summary>
    ''' Nothing means no choice has been made yet, so the next AddObject opens the file dialog. A
    ''' stored path is reused without asking. An empty string, set after a cancel, makes AddObject
    ''' stop once the old indicators are removed.
    ''' </summary>
    Friend Shared CurrentCustomIndicator As String = Nothing

    Public Overrides ReadOnly Property CorrectAnswerIndicatorType As TpCorrectAnswerIndicatorType
        Get
            Return TpCorrectAnswerIndicatorType.CUSTOM
        End Get
    End Property

    Public Overrides Sub AddObject(oQuestion As Lorvonia.TTSessionLibrary.TTQuestion, ByRef oSlide As TPPollingSlide)
        MyBase.AddObject(oQuestion, oSlide)
        If CurrentCustomIndicator IsNot Nothing AndAlso CurrentCustomIndicator.Length = 0 Then Return
        Dim iIndex As Integer
        Dim iTop As Integer
        Dim oShape As PowerPoint.Shape
        Dim oChartShape As PowerPoint.Shape
        Dim chartType As ITPChart.TpChartType = ITPChart.TpChartType.NONE
        Dim shpCAI As PowerPoint.Shape
        Dim objText As PowerPoint.TextRange
        Dim oMC As Lorvonia.TTSessionLibrary.MultiChoiceQuestion
        Dim iCAIIndex As Integer = 0
        Dim iWidth As Integer = -1

        Using browser As New OpenFileDialog()
            browser.InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            browser.Filter = "Image Files (*.bmp;*.jpg;*.gif;*.png;*.jpeg)|*.bmp;*.jpg;*.gif;*.png;*.jpeg"
            browser.FilterIndex = 1

            ' The dialog is shown only when no path is stored; a cancel or a blank file name falls
            ' through to the Else branch.
            If CurrentCustomIndicator IsNot Nothing OrElse (browser.ShowDialog() <> DialogResult.Cancel AndAlso browser.FileName <> "") Then
                If CurrentCustomIndicator Is Nothing Then CurrentCustomIndicator = browser.FileName
                oChartShape = Common.GetShape(oSlide.PowerPointSlide, "TPChart")
                If (oChartShape Is Nothing) = False Then chartType = CLng(oChartShape.Tags("Type"))

                oShape = Common.GetShape(oSlide.PowerPointSlide, "TPAnswers")
                If (oShape Is Nothing) = False Then
                    objText = oShape.TextFrame.TextRange
                    oMC = oQuestion
                    For iIndex = 0 To oMC.AnswerCount - 1
                        If oMC.Answers(iIndex).IsCorrect = True Then
                            ' The width is set once, from the first correct answer's own
                            ' paragraph, also under OFFSET, and is rounded to an Integer. A
                            ' 25-point paragraph gives 15, or 7.5 rounded to 8 under OFFSET.
                            If iWidth = -1 Then
                                If chartType = ITPChart.TpChartType.OFFSET Then
                                    iWidth = (objText.Paragraphs(iIndex + 1, -1).BoundHeight * 0.6) / 2
                                Else
                                    iWidth = objText.Paragraphs(iIndex + 1, -1).BoundHeight * 0.6
                                End If
                            End If
                            If iIndex = 0 Then
                                iTop = objText.Paragraphs(iIndex + 1, -1).BoundTop + (iWidth / 3)
                            Else
                                iTop = objText.Paragraphs(iIndex + 1, -1).BoundTop + (iWidth / 1.5)
                            End If
                            ' The image is embedded rather than linked and drawn as a square of
                            ' the computed width.
                            shpCAI = oSlide.PowerPointSlide.Shapes.AddPicture(CurrentCustomIndicator, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoTrue, oShape.Left - (iWidth * 0.8), iTop, iWidth, iWidth)
                            iCAIIndex += 1
                            shpCAI.Name = "CAI" & iCAIIndex
                            shpCAI.Tags.Add("IsCAI", "True")
                            shpCAI.Tags.Add("Type", TpCorrectAnswerIndicatorType.CUSTOM)
                            shpCAI.Fill.Visible = 0
                            shpCAI.Line.Weight = 2
                            MyBase.FinishAddObject(oSlide, shpCAI, iCAIIndex)
                        End If
                    Next iIndex
                End If
            Else
                CurrentCustomIndicator = ""
            End If
        End Using
    End Sub

    Public Overrides Sub FormatObject(ByRef oSlide As Microsoft.Office.Interop.PowerPoint.Slide, ByVal iTPSlideType As ITPSlide.TPSlideType)
        MyBase.FormatObject(oSlide, iTPSlideType)
    End Sub

End Class
