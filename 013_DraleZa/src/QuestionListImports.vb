' Turns external question files into TTSession objects, and on failure shows a message and returns
' Nothing. ImportRTFFile, ImportTQL, ImportSessionQuestions and ImportQuestionPoint hand the file
' to a loader or importer chosen by extension. ImportFile instead runs PhoenixImport.jar in a
' separate Java process under the printing temp directory's Parser folder. It waits up to 60
' seconds for the process, then reads the output.xml the process writes. UnzipFile unpacks zip
' archives into that folder's Input subfolder before the parser runs.
Imports Microsoft.Win32
Imports System.IO
Imports Lorvonia.TTSessionLibrary
Imports Lorvonia.TTCore.TTImport
Imports DraleZa.FileIO
Imports Turning.Repository.Repository
Imports Lorvonia.TTCore
Imports CYVIRO.TTMsgBox
Imports Ionic.Zip
Imports System.Diagnostics
Imports System.Xml
Imports CYVIRO.frmProgress

Module QuestionListImports

    Friend Function ImportRTFFile(ByVal filename As String) As TTSession
        Dim outputSession As New TTSession(-1000)

        Try
            'Convert Examview Rich Text Format to TTSession
            Dim rtfImport = New TTImportRTF
            ' A Nothing result and any exception both end in the same message, and the function
            ' then returns Nothing.
            outputSession = rtfImport.LoadExamviewRTF(filename, Nothing)
            If outputSession IsNot Nothing Then
                Return outputSession
            Else
                CYVIRO.TTMsgBox.ShowForm(Common.DisplayString(My.Resources.Localization.UnableToCompile, "DraleZa"), MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")
            End If
        Catch ex As Exception
            CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.UnableToCompile, MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")
        End Try
        Return Nothing
    End Function

    Friend Function ImportTQL(ByVal filename As String) As TTSession
        Dim outputSession As TTSession = Nothing
        Dim ext As String

        ' The extension is taken from the last dot and upper-cased, so "quiz.tpqx" gives ".TPQX".
        ' Any extension not matched below leaves outputSession as Nothing.
        ext = UCase(filename.Substring(filename.LastIndexOf(".")))

        If ext = ".TPQ" Then
            outputSession = ImportQuestionList(filename, "", False, WorkingQuestionListImportPath, True)
        ElseIf ext = ".TPQX" Then
            outputSession = LoadQuestionListFile(filename, WorkingQuestionListImportPath, True)
            If outputSession Is Nothing Then DisplayCorruptedFileMessage(filename)
        ElseIf ext = ".TKY" Then
            ' The file read is outside the Try, so read errors reach the caller; only XML parsing
            ' and answer-key loading failures are caught.
            Dim sContents As String = System.IO.File.ReadAllText(filename)
            Dim xmlDoc As System.Xml.XmlDocument = New XmlDocument
            Try
                xmlDoc.LoadXml(sContents)
                Dim answerKeyImport As New TTImportTKY
                outputSession = answerKeyImport.LoadAnswerKeyXML(xmlDoc, Nothing)
            Catch ex As Exception
                xmlDoc = Nothing
            End Try
            ' xmlDoc is cleared only in the Catch. If LoadAnswerKeyXML returns Nothing without
            ' throwing, no message appears and Nothing is returned.
            If xmlDoc Is Nothing Then DisplayCorruptedFileMessage(filename)
        End If

        If outputSession IsNot Nothing Then
            Return outputSession
        Else
            Return Nothing
        End If

    End Function

    Friend Function ImportSessionQuestions(ByVal filename As String) As TTSession
        Dim session As New TTSession(-500)
        ' LoadSession unpacks into WorkingSessionPath. A Nothing result is reported as a corrupted
        ' file.
        session = LoadSession(filename, WorkingSessionPath)
        If session Is Nothing Then
            DisplayCorruptedFileMessage(filename)
            Return Nothing
        End If
        Return session
    End Function

    Friend Function ImportFile(ByVal filename As String) As TTSession
        Dim key As RegistryKey = Registry.LocalMachine
        ' If this registry key is absent, Java is treated as not installed and the download form
        ' is shown.
        Dim skey As RegistryKey = key.OpenSubKey("SOFTWARE\JavaSoft\Java Runtime Environment")
        Dim JavaParser As String = AppDomain.CurrentDomain.BaseDirectory & "PhoenixImport.jar"
        Dim Input As String
        Dim frmProgress As CYVIRO.frmProgress = CYVIRO.frmProgress.GetForm
        Dim progressindex As Integer = 0
        Dim inputFile As System.IO.FileStream = Nothing
        Dim session As New TTSession(-1000)
        Dim WorkingPath As String = PrintingTempDirectory & "Parser\"
        Input = PrintingTempDirectory & "Parser\Input"
        Dim OutputDir As String = PrintingTempDirectory & "Parser\Output"

        If IsNothing(skey) Then
            Call CYVIRO.frmJavaDownload.Display(Common.DisplayString(My.Resources.Localization.JavaFileNotLocated, "Java"))
            Return Nothing
        ElseIf Not File.Exists(JavaParser) Then
            CYVIRO.TTMsgBox.ShowForm(Common.DisplayString(My.Resources.Localization.JavaFileNotLocated, "Java"), MsgBoxStyle.OkOnly, My.Resources.Localization.QuestionListImport, Nothing, "OK")
            Return Nothing
        End If

        Try
            Dim startInfo = New ProcessStartInfo()

            ' The Parser folder is cleared first, so files from an earlier import can't be
            ' mistaken for this run's input or output.
            Common.DeleteIfExists(WorkingPath)
            Directory.CreateDirectory(Input)
            Directory.CreateDirectory(OutputDir)

            Select Case LCase(Path.GetExtension(filename))
                Case ".zip"
                    UnzipFile(filename, Input)
                    ' Inside an extracted zip, questionDB.xml is searched in all subfolders, and
                    ' the first match wins. Otherwise imsmanifest.xml must sit at the Input root.
                    Dim [Imports] As String() = Directory.GetFiles(Input, _
                                                             "questionDB.xml", _
                                                             SearchOption.AllDirectories)
                    If [Imports].Length > 0 Then
                        filename = [Imports](0)
                    ElseIf System.IO.File.Exists(Input & "\imsmanifest.xml") Then
                        filename = Input & "\imsmanifest.xml"
                    Else
                        CYVIRO.TTMsgBox.ShowForm(Common.DisplayString(My.Resources.Localization.InvalidQTIFile, "QTI"), MsgBoxStyle.OkOnly, My.Resources.Localization.QuestionListImport, Nothing, "OK")
                        Return Nothing
                    End If
                ' Word documents go to the parser from their original location, unextracted.
                Case ".doc", ".docx", ".docm"
                    filename = filename
                Case Else
                    CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.InvalidContentFile, MsgBoxStyle.OkOnly, My.Resources.Localization.QuestionListImport, Nothing, "OK")
                    Return Nothing
            End Select

            startInfo.FileName = JavaParser
            ' Both paths are quoted for the jar. For example, C:\a b\q.docx becomes "C:\a
            ' b\q.docx" "<temp>Parser\Output\output.xml".
            startInfo.Arguments = """" & filename & """ """ & OutputDir & "\output.xml"""
            startInfo.WindowStyle = ProcessWindowStyle.Maximized

            Dim proc As Process = Process.Start(startInfo)

            progressindex = frmProgress.StartProgress(My.Resources.Localization.ImportingQuestions, False, False)

            Dim exitsAt As Date = Now.AddSeconds(60)
            ' Application.DoEvents keeps the UI and progress form responsive while the parser
            ' runs. After 60 seconds the process is killed, and the loop keeps polling until
            ' HasExited turns true.
            While Not proc.HasExited
                Application.DoEvents()
                If (Now > exitsAt) Then
                    proc.Kill()
                End If
            End While

            session = New TTSession(-500) 'High value to prevent security issue with -1 session type
            ' A missing output.xml, for example after a kill or a parser crash, is thrown so the
            ' Catch shows the open-error message.
            If Not File.Exists(OutputDir & "\output.xml") Then
                Throw New Exception("No output")
            End If
            ' The working directory is set to the Output folder before the question list is loaded
            ' from there.
            session.WorkingDirectory = OutputDir
            inputFile = File.OpenRead(OutputDir & "\output.xml")
            session.LoadQuestionList(inputFile, Nothing, True)
            inputFile.Close()

            frmProgress.StopProgress(progressindex)

            If session IsNot Nothing Then
                Return session
            End If

            CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.NoValidQuestions, MsgBoxStyle.OkOnly, My.Resources.Localization.QuestionListImport, Nothing, "OK")
        Catch ex As Exception
            ' Closes the stream if LoadQuestionList threw after the file was opened.
            If inputFile IsNot Nothing Then
                inputFile.Close()
            End If
            CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.ErrorOpeningFile, MsgBoxStyle.OkOnly, My.Resources.Localization.QuestionListImport, Nothing, "OK")
            frmProgress.StopProgress(progressindex)
        Finally
        End Try

        Return Nothing

    End Function

    Friend Function ImportQuestionPoint(ByVal filename As String) As TTSession
        ' Same call as the .TPQ branch of ImportTQL.
        Dim session = ImportQuestionList(filename, "", False, WorkingQuestionListImportPath, True)
        If session IsNot Nothing Then Return session

        Return Nothing
    End Function

    ''' <summary>
    ''' Extracts every entry of the archive into workingPath, and the ZipFile is disposed even if
    ''' extraction throws. Read or extraction errors propagate to the caller.
    ''' </summary>
    Private Function UnzipFile(ByVal filename As String, ByVal workingPath As String) As Boolean
        Dim objZip As New ZipFile
        objZip = ZipFile.Read(filename)
        Try
            objZip.ExtractAll(workingPath)
        Finally
            objZip.Dispose()
        End Try
        Return True
    End Function

End Module
