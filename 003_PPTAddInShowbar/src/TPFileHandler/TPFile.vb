' Builds file-dialog filters for each file type, shows open and save dialogs, loads XML with
' external resolution switched off and writes it back as indented UTF-8. TPFile holds the shared
' filter table, the initial-directory fallback and the cancel flag. TPSingleFile remembers one
' path, which Open and SilentOpen set and SilentSave reuses, so a SilentSave without a name only
' works after one of those has run. Failures come back as Nothing or False rather than as
' exceptions.
Option Explicit On
Option Strict On
Imports System.IO
Imports System.Xml
Imports System.Text

Namespace TPFileHandler
	Public MustInherit Class TPFile
#Region "TPFile Enums"
		Public Enum SaveError
			PathOK
			DirectoryNotFound
			DirectoryReadOnly
			FileNotFound
			FileReadOnly
			DriveOK
			DriveNotFound
			DriveReadOnly
		End Enum
		Public Enum FileType
			Session
			ParticipantList
			Test
			AnswerKey
			FlatFile
			PListTemplate
			TPQuestions
			HTMLFile
			CSVFile
			SessionAndQuestionList
			QuestionPoint
			QTIZipFile
			Standards
			XMLFile
		End Enum
#End Region
#Region "TPFile Calling Functions"
#Region "TPFile Variables"
		Public eSaveError As SaveError = SaveError.PathOK
		''' <summary>
		''' Open sets this when the user cancels, so callers can tell a cancel from a failed load
		''' even though both return Nothing.
		''' </summary>
		Friend bUserCancelled As Boolean = False
#End Region
#Region "TPFile Properties"
		Public ReadOnly Property UserCancelled() As Boolean
			Get
				Return bUserCancelled
			End Get
		End Property
#End Region
#Region "TPFile Methods"
#Region "TPFile Dialog Filter"
		''' <summary>
		''' Returns a FileDialog.Filter string in "description (pattern)|pattern" form, with the
		''' description taken from localized resources; a type with no case returns an empty string.
		''' </summary>
		Public Overloads Shared Function GetDialogFilter(ByVal eFileType As FileType) As String
			Dim sFilter As String = ""
			Select Case eFileType
				Case TPFile.FileType.Session
					sFilter = My.Resources.Localization.Sessions + " (*.tpz)|*.tpz"
				Case TPFile.FileType.ParticipantList
					sFilter = My.Resources.Localization.ParticipantLists + " (*.tpl;*tpp)|*.tpl;*.tpp"
				Case TPFile.FileType.Test
					sFilter = My.Resources.Localization.Tests + " (*.txlt)|*.txlt"
				Case TPFile.FileType.AnswerKey
					sFilter = My.Resources.Localization.AnswerKeys + " (*.tpa;*.txt)|*.tpa;*.txt"
				Case TPFile.FileType.FlatFile
					sFilter = My.Resources.Localization.TextFiles + " (*.csv;*.txt)|*.csv;*.txt"
				Case TPFile.FileType.PListTemplate
					sFilter = My.Resources.Localization.PartListTemplates + " (*.tpc)|*.tpc"
				Case TPFile.FileType.TPQuestions
					sFilter = My.Resources.Localization.TPQuestionFiles + " (*.tpq)|*.tpq"
				Case TPFile.FileType.HTMLFile
					sFilter = My.Resources.Localization.HTMLReps + " (*.html)|*.html"
				Case TPFile.FileType.CSVFile
					sFilter = My.Resources.Localization.CSVReps + " (*.csv)|*.csv"
				Case TPFile.FileType.SessionAndQuestionList
					sFilter = My.Resources.Localization.TPQuestionFiles + " (*.tpq;*tpz)|*.tpq;*.tpz"
				Case TPFile.FileType.QuestionPoint
					sFilter = "QuestionPoint (*.tqz)|*.tqz"
				Case TPFile.FileType.QTIZipFile
					sFilter = My.Resources.Localization.QTIDocument + " (*.zip)|*.zip"
				Case TPFile.FileType.Standards
					sFilter = My.Resources.Localization.Standards + " (*.tps)|*.tps"
				Case TPFile.FileType.XMLFile
					sFilter = My.Resources.Localization.XMLDocument + " (*.xml)|*.xml"
			End Select
			Return sFilter
		End Function
#End Region
#Region "Common Dialog Functions"
		''' <summary>
		''' An empty value is replaced by the settings' EXECPATH when that folder exists; otherwise
		''' the value is returned as given.
		''' </summary>
		Public Function GetInitialDirectory(ByVal InitialDirectory As String) As String
			If InitialDirectory = "" Then
				If Directory.Exists(ControlModule.g_oSettings.EXECPATH) Then
					InitialDirectory = ControlModule.g_oSettings.EXECPATH
				End If
			End If
			Return InitialDirectory
		End Function
#End Region
#End Region
#End Region
	End Class
	Public Class TPSingleFile
		Inherits TPFile
		Private _FileSavePath As String = ""
		Public Sub New()
			MyBase.New()
		End Sub
#Region "TPSingleFile Properties"
		Public ReadOnly Property GetFileSavePath() As String
			Get
				Return _FileSavePath
			End Get
		End Property
		''' <summary>
		''' Takes the text after the last backslash and drops the last extension, so
		''' "C:\Quizzes\week.1.tpq" gives "week.1". A path with no backslash is used whole, a name
		''' with no dot is returned whole, and an empty path or one ending in a backslash gives "".
		''' </summary>
		Public ReadOnly Property ShortFileName() As String
			Get
				Dim sFileName As String = _FileSavePath.Substring(_FileSavePath.LastIndexOf("\") + 1)
				If sFileName <> "" Then
					If sFileName.LastIndexOf(".") < 0 Then Return sFileName
					Return sFileName.Remove(sFileName.LastIndexOf("."))
				Else
					Return ""
				End If
			End Get
		End Property
#End Region
		Public Function Open(ByVal eType As FileType, Optional ByVal sInitialDirectory As String = "", Optional ByRef sSavePath As String = "") As XmlDocument
			Dim oOpenDialog As New OpenFileDialog
			Dim diagResult As DialogResult = New DialogResult
			Dim oRetDoc As New XmlDocument
			' Clearing the resolver stops Load from fetching external DTDs or entities that the
			' file refers to.
			oRetDoc.XmlResolver = Nothing

			oOpenDialog.Filter = GetDialogFilter(eType)
			oOpenDialog.InitialDirectory = GetInitialDirectory(sInitialDirectory)
			' The main form is passed as owner when it is alive, which keeps the dialog in front
			' of it.
			If ControlModule.m_ofrmMain IsNot Nothing AndAlso Not ControlModule.m_ofrmMain.IsDisposed Then
				diagResult = oOpenDialog.ShowDialog(ControlModule.m_ofrmMain)
			Else
				diagResult = oOpenDialog.ShowDialog()
			End If
			If diagResult <> Windows.Forms.DialogResult.Cancel Then
				If (oOpenDialog.FileName IsNot Nothing) AndAlso (oOpenDialog.FileName <> "") Then
					Try
						oRetDoc.Load(oOpenDialog.FileName)
						' The path is remembered only after Load succeeds, so a malformed file
						' leaves both sSavePath and the remembered path unchanged.
						sSavePath = oOpenDialog.FileName
						_FileSavePath = sSavePath
						Return oRetDoc
					Catch oEx As Exception
						Return Nothing
					End Try
				Else
					Return Nothing
				End If
			Else
				bUserCancelled = True
				Return Nothing
			End If
		End Function
		Public Function SilentOpen(ByVal sFilePath As String) As XmlDocument
			Dim oDoc As New XmlDocument
			oDoc.XmlResolver = Nothing

			' The path is remembered before the existence check, so a later SilentSave without a
			' name writes here even if this load failed.
			_FileSavePath = sFilePath
			If File.Exists(sFilePath) Then
				Try
					oDoc.Load(sFilePath)
					Return oDoc
				Catch oEx As Exception
					Return Nothing
				End Try
			Else
				Return Nothing
			End If
		End Function
		Public Function Save(ByVal oDoc As XmlDocument, ByVal eType As FileType, _
			Optional ByVal sInitialDirectory As String = "", Optional ByRef sFileName As String = "", Optional ByRef sSavePath As String = "") As Boolean

			Dim oSaveDialog As New SaveFileDialog

			oSaveDialog.Filter = GetDialogFilter(eType)
			sFileName = ReplaceInvalidFileChars(sFileName, "_")
			oSaveDialog.FileName = sFileName
			'Check if the file being saved is a participant list or participant list template
			If eType = FileType.ParticipantList Then
				oSaveDialog.DefaultExt = ".tpl"
			ElseIf eType = FileType.TPQuestions Then
				oSaveDialog.DefaultExt = ".tpq"
			ElseIf eType = FileType.PListTemplate Then
				oSaveDialog.DefaultExt = ".tpc"
			End If
			oSaveDialog.InitialDirectory = GetInitialDirectory(sInitialDirectory)
			If oSaveDialog.ShowDialog <> Windows.Forms.DialogResult.Cancel Then
				If (oSaveDialog.FileName IsNot Nothing) AndAlso (oSaveDialog.FileName <> "") Then
					Try
						' A null or empty document is refused before anything is written, and
						' sSavePath is left as it was.
						If oDoc IsNot Nothing AndAlso oDoc.HasChildNodes Then
							sSavePath = oSaveDialog.FileName
							' For participant lists with a suggested name, sFileName is rewritten
							' to the chosen name without extension, so "D:\Lists\Period 3.tpl"
							' gives "Period 3". A chosen name with no dot makes Remove throw, and
							' the Catch turns that into False.
							If eType = FileType.ParticipantList AndAlso sSavePath <> "" AndAlso sFileName <> "" Then
								sFileName = sSavePath.Substring(sSavePath.LastIndexOf("\") + 1)
								sFileName = sFileName.Remove(sFileName.LastIndexOf("."))
							End If
							Return WriteXML(oDoc, oSaveDialog.FileName)
						Else
							Return False
						End If
					Catch oEx As Exception
						Return False
					End Try
				Else
					Return False
				End If
			Else
				Return False
			End If
		End Function
		''' <summary>
		''' Replaces each character from Path.GetInvalidFileNameChars with ReplacementChar, so
		''' "Quiz: Week 1?" with "_" becomes "Quiz_ Week 1_".
		''' </summary>
		Public Function ReplaceInvalidFileChars(ByVal StringToValidate As String, ByVal ReplacementChar As String) As String
			For Each Char_Loop As Char In System.IO.Path.GetInvalidFileNameChars()
				StringToValidate = StringToValidate.Replace(Char_Loop.ToString, ReplacementChar)
			Next
			Return StringToValidate
		End Function
		Public Function SilentSave(ByVal oDoc As XmlDocument, Optional ByVal sFilename As String = Nothing) As Boolean
			' A remembered path is required even when sFilename is given; an explicit name is
			' written to but does not replace the remembered path.
			If (oDoc IsNot Nothing) AndAlso (GetFileSavePath IsNot Nothing) AndAlso (GetFileSavePath <> "") Then
				Try
					If sFilename Is Nothing OrElse sFilename = "" Then
						' An existing file is deleted before writing; if the delete throws, for
						' example on a read-only file, the result is False.
						If File.Exists(GetFileSavePath) Then File.Delete(GetFileSavePath)
						Return WriteXML(oDoc, _FileSavePath)
					Else
						If File.Exists(sFilename) Then File.Delete(sFilename)
						Return WriteXML(oDoc, sFilename)
					End If
				Catch oEx As Exception
					Return False
				End Try
			Else
				Return False
			End If
		End Function
		Private Function WriteXML(ByVal oDoc As XmlDocument, ByVal SavePath As String) As Boolean
			Dim oWriter As New XmlTextWriter(SavePath, Encoding.UTF8)

			oWriter.Formatting = Formatting.Indented
			oWriter.IndentChar = " "c
			Try
				oDoc.Save(oWriter)
				oWriter.WriteEndDocument()
				oWriter.Flush()
				oWriter.Close()
				Return True
			Catch oEx As Exception
				' After a failure the writer is still closed so the file handle is released; the
				' document end is written only when the writer is not in the Error state, where
				' further writes would throw.
				If oWriter.WriteState <> WriteState.Error Then
					oWriter.WriteEndDocument()
					oWriter.Flush()
				End If
				oWriter.Close()
				Return False
			End Try
		End Function
	End Class
End Namespace
