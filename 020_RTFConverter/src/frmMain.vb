Imports System.IO

Partial Friend Class frmMain

    ' Secret Key for Encrypt/Decrypt
    Private kKEY() As Byte = {0, 0, 0, 0, 0, 0, 0, 0, _
        0, 0, 0, 0, 0, 0, 0, 0}

    ' Init Vector for Encrypt/Decrypt
    Private kIV() As Byte = {0, 0, 0, 0, 0, 0, 0, 0, _
            0, 0, 0, 0, 0, 0, 0, 0}

    ' Form Constructor
    Public Sub New()

        ' Initialize base components for designer
        InitializeComponent()

    End Sub

#Region " UI Event Handlers "

    Private Sub btnLoadRTF_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLoadRTF.Click

        Dim iCount As Integer
        Dim oQuestion As Question

        ' Ask user for path to RTF file to parse
        If ofdRTF.ShowDialog() = Windows.Forms.DialogResult.OK Then

            ' Run Parser by calling the frmParser.Parse() method
            frmParser.Parse(ofdRTF.FileName)

            ' Enable the [Save TQZ] button if we have any questions
            If QuestionInfo.oQuestions.Count <> 0 Then
                btnSave.Enabled = True
            Else
                btnSave.Enabled = False
            End If

            ' Clear the Question textbox
            cboQuestions.Items.Clear()

            ' Display questions in cbo
            iCount = 1
            For Each oQuestion In QuestionInfo.oQuestions
                cboQuestions.Items.Add(iCount & ". " & oQuestion.QuestionText)
                iCount += 1
            Next

        End If

    End Sub ' btnLoadRTF_Click

#End Region

#Region " Public Methods "

    Public Function GenerateTQZ() As Boolean

        Dim dlgSaveFile As New SaveFileDialog
        Dim oSTR As StringWriter
        Dim oXML As Xml.XmlTextWriter
        Dim oCrypt As AESEncryption
        Dim sEncryptedText As String
        Dim oQuestionDoc As Xml.XmlDocument
        Dim sPath As String = ""

        ' Step 1: Get Document to Save
        dlgSaveFile.Filter = "QuestionPoint File (*.tqz)|*.tqz"

        If dlgSaveFile.ShowDialog() = DialogResult.Cancel Then Return False

        ' Step 2: Create XML Document
        oCrypt = New AESEncryption(kKEY, kIV)
        oSTR = New StringWriter()
        oXML = New Xml.XmlTextWriter(oSTR)

        Dim sEnvelope As String = ""

        oQuestionDoc = Common.SaveQuestionListDoc()

        ' Indicate that the document is formatted with an Indented layout
        oQuestionDoc.PreserveWhitespace = True
        oXML.Formatting = Xml.Formatting.Indented

        ' Step 3: Write XML to stream
        oQuestionDoc.WriteTo(oXML)
        oXML.Flush()

        ' Create RTFConverter folder in App Data folder
        ' - Copy the images into .\images
        sPath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)

        If Directory.Exists(sPath & "\RTFConverter") Then Directory.Delete(sPath & "\RTFConverter", True)
        Directory.CreateDirectory(sPath & "\RTFConverter")

        sPath &= "\RTFConverter"

        If Directory.Exists(RTFDocumentParser.ImageDirectory & "\images") Then
            Microsoft.VisualBasic.FileIO.FileSystem.CopyDirectory(RTFDocumentParser.ImageDirectory & "\images", sPath & "\images")
        End If

        sEncryptedText = oCrypt.Encrypt(oSTR.ToString())

        ' Step 4: Create Envelope and save to Disk
        sEnvelope = "<securefile type='DraleZa Question File' version='1.0'>"
        sEnvelope &= sEncryptedText
        sEnvelope &= "</securefile>"

        System.IO.File.WriteAllText(sPath & "\QuestionData.xml", sEnvelope)

        ' Step 5: Zip File 
        Dim zPath As String

        Dim zip As New Chilkat.Zip()

        zPath = sPath
        Dim success As Boolean = zip.UnlockComponent("YOUR_CHILKAT_UNLOCK_CODE")
        ' Indicate we are creating a new zip.  If a zip by the same name exists, it will be truncted and replaced with this new zip.
        success = zip.NewZip(dlgSaveFile.FileName)

        ' Add our files to the archive.  (This will also add all files 
        ' in any subdirectories of the folder.)
        zip.AppendFiles(sPath, True)

        ' Write the .zip to a file.
        ' To create an in-memory zip, call WriteZipToMemory and 
        ' access the Zip binary data from the Data property.
        success = zip.WriteZipAndClose()
        success = zip.CloseZip()

        Return True

    End Function

#End Region

    Private Sub cboQuestions_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboQuestions.SelectedIndexChanged

        Dim sHTML As String = ""
        Dim oQ As Question
        Dim sAnswers As String
        Dim sKey As String

        ' Nothing selected (e.g. while the list is being cleared)
        If cboQuestions.SelectedIndex < 0 Then Exit Sub

        ' Get Current Question Text
        oQ = QuestionInfo.oQuestions.Item(cboQuestions.SelectedIndex)
        sHTML = "<table border='2'>"
        sHTML &= "</td></tr><tr><td align='center'> ***** QUESTION ***** </td></tr><tr><td>" & Common.FixImages(oQ.QuestionHTML, RTFDocumentParser.ImageDirectory)

        ' Build Answer For Display on Web Browser control
        sAnswers = "<table>"

        For Each sKey In oQ.Answers.Keys
            sAnswers &= "<tr><td valign='middle'>" & sKey & "</td><td valign='middle'>" & oQ.Answers(sKey).AnswerHTML & "</td></tr>" & vbCrLf
        Next

        sAnswers &= "</table>"

        sHTML &= "</td></tr><tr><td align='center'> ***** ANSWERS ***** </td></tr><tr><td>" & Common.FixImages(sAnswers, RTFDocumentParser.ImageDirectory)

        sHTML &= "</td></tr></table>"

        txtProperties.Clear()

        For Each sKey In QuestionInfo.oQuestions.Item(cboQuestions.SelectedIndex).Properties.Keys
            txtProperties.AppendText(sKey & " = " & QuestionInfo.oQuestions.Item(cboQuestions.SelectedIndex).Properties(sKey) & vbCrLf)
        Next

        oBrowser.DocumentText = sHTML

    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click

        If GenerateTQZ() Then btnSave.Enabled = False

    End Sub

End Class
