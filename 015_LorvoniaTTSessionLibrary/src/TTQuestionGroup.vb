' Holds a question group's identity, name, content file, message and file paths, and reads and
' writes them as a "questiongroup" XML element. Save writes the scalar children through
' SaveChildren, then adds "files" and "questions" blocks only when those lists are non-empty. Load
' hands each child element to LoadChild, which passes "files" and "questions" on to LoadFiles and
' LoadQuestions. Questions are stored only by GUID. On load, each GUID is resolved through the
' owning session, and the question that is found gets this group as its Group.
Option Strict On

Imports System.IO
Imports System.Xml

Public Class TTQuestionGroup

#Region "Fields"
    ''' <summary>
    ''' Only LoadQuestions uses this, to turn stored question GUIDs back into question objects.
    ''' </summary>
    Private _Session As TTSession
    Private _ID As Guid
    Private _Name As String
    Private _ContentFile As String
    Private _Message As String
    ''' <summary>
    ''' Entries come through AddFile, so they are trimmed, use forward slashes and hold no
    ''' duplicates.
    ''' </summary>
    Protected _files As List(Of String)

    ''' <summary>
    ''' QuestionCount and SaveQuestions read this list; LoadQuestions does not add to it directly.
    ''' </summary>
    Friend _questions As List(Of TTQuestion)
#End Region

#Region "Properties"

#Region "ID"
    Public Property ID() As Guid
        Get
            Return _ID
        End Get
        Set(ByVal value As Guid)
            _ID = value
        End Set
    End Property
#End Region

#Region "Name"
    ''' <summary>
    ''' For Lecture Tools, this is the name of the SRS session (The session name is therefore the name of the document)
    ''' </summary>
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property
#End Region

#Region "ContentFile"
    ''' <summary>
    ''' The name of the content file associated with the Lecture Tools Question Group.
    ''' </summary>
    Public Property ContentFile() As String
        Get
            Return _ContentFile
        End Get
        Set(ByVal value As String)
            _ContentFile = value
        End Set
    End Property
#End Region

#Region "Message"
    ''' <summary>
    ''' The Lecture Tools Course and Section number of the session
    ''' </summary>
    Public Property Message() As String
        Get
            Return _Message
        End Get
        Set(ByVal value As String)
            _Message = value
        End Set
    End Property
#End Region

#End Region

#Region "New"
    Public Sub New(oSession As TTSession)
        ' A fresh GUID per instance; a loaded "guid" element overwrites it.
        Me.ID = Guid.NewGuid()
        Me.Name = String.Empty
        Me.ContentFile = String.Empty
        Me.Message = String.Empty
        _files = New List(Of String)
        _questions = New List(Of TTQuestion)
        _Session = oSession
    End Sub
#End Region

#Region "AddFile"
    Public Sub AddFile(ByVal sFile As String)
        ' Normalising before the check makes " a\b.ppt " and "a/b.ppt" both "a/b.ppt", so the
        ' second call adds nothing; the comparison is case-sensitive.
        If Not _files.Contains(Replace(Trim(sFile), "\", "/")) Then
            _files.Add(Replace(Trim(sFile), "\", "/"))
        End If
    End Sub
#End Region

#Region "Files"
    Public ReadOnly Property Files() As IEnumerable(Of String)
        Get
            ' Returns the list itself rather than a copy, so later AddFile calls show through.
            Return _files
        End Get
    End Property
#End Region

#Region "QuestionCount"
    Public ReadOnly Property QuestionCount() As Integer
        Get
            Return _questions.Count
        End Get
    End Property
#End Region

#Region "LoadFiles"
    Protected Sub LoadFiles(srData As XmlReader)
        Dim sPath As String = String.Empty

        ' Moves past the "files" start tag to its first child.
        srData.Read()
        EatWhiteSpace(srData)

        While srData.NodeType <> XmlNodeType.EndElement OrElse srData.Name <> "files"
            Select Case srData.Name
                ' The "file" start tag only advances the reader; the nested "path" read in between
                ' sets sPath, and the closing "file" tag commits it. A "file" with no "path"
                ' repeats the previous path, which AddFile then drops as a duplicate.
                Case "file"
                    If srData.NodeType = XmlNodeType.EndElement Then
                        AddFile(sPath)
                    End If
                    srData.Read()
                Case "path"
                    sPath = XMLUnEscape(ReadXMLString(srData))
                Case Else
                    DestroyUnknownNode(srData)
            End Select

            EatWhiteSpace(srData)
        End While

        ' Consumes the closing "files" tag so LoadChild's caller resumes at the next sibling.
        srData.Read()
    End Sub
#End Region

#Region "LoadQuestions"
    Protected Sub LoadQuestions(srData As XmlReader)
        Dim qID As New Guid()
        Dim oQuestion As TTQuestion

        srData.Read()
        EatWhiteSpace(srData)

        While (srData.NodeType <> XmlNodeType.EndElement OrElse srData.Name <> "questions")
            Select Case srData.Name
                Case "question"
                    ' The Guid constructor throws FormatException if the element text is not a
                    ' GUID.
                    qID = New Guid(ReadXMLString(srData))

                    oQuestion = _Session.FindQuestionByID(qID)
                    ' A GUID the session cannot resolve is skipped silently.
                    If oQuestion IsNot Nothing Then oQuestion.Group = Me

                Case Else
                    DestroyUnknownNode(srData)
            End Select

            EatWhiteSpace(srData)
        End While

        srData.Read()
    End Sub
#End Region

#Region "SaveFiles"
    Protected Sub SaveFiles(xWriter As XmlWriter)
        xWriter.WriteStartElement("files")
        For Each sFile As String In _files
            xWriter.WriteStartElement("file")
            SimpleNode(xWriter, "path", sFile)
            xWriter.WriteEndElement()
        Next
        xWriter.WriteEndElement()
    End Sub
#End Region

#Region "SaveQuestions"
    Protected Sub SaveQuestions(xWriter As XmlWriter)
        xWriter.WriteStartElement("questions")
        For Each oQuestion As TTQuestion In _questions
            SimpleNode(xWriter, "question", ShowGUID(oQuestion.GUID))
        Next
        xWriter.WriteEndElement()
    End Sub
#End Region

#Region "Save"
    ''' <summary>
    ''' Element order is guid, name, message, contentfile, then files and questions; LoadChild
    ''' matches by name, so the order does not matter when reading.
    ''' </summary>
    Public Sub Save(ByRef xWriter As XmlWriter, Optional bQuestionList As Boolean = False)
        xWriter.WriteStartElement("questiongroup")

        SaveChildren(xWriter)

        ' An empty list writes no element, and on load the list simply stays empty.
        If _files.Count > 0 Then SaveFiles(xWriter)

        If _questions.Count > 0 Then SaveQuestions(xWriter)

        xWriter.WriteEndElement()
    End Sub
#End Region

#Region "LOAD"
    Public Sub Load(srData As XmlReader)

        ' Steps past the "questiongroup" start tag to its first child.
        srData.Read()

        While (srData.NodeType <> XmlNodeType.EndElement AndAlso srData.Name <> "shortanswer")

            LoadChild(srData)
            EatWhiteSpace(srData)
        End While

        srData.Read()
    End Sub

    ''' <summary>
    ''' Each branch consumes its whole element, so the reader has moved forward when the caller's
    ''' loop checks again. Unrecognised elements are discarded through DestroyUnknownNode, and the
    ''' result is True in every case.
    ''' </summary>
    Protected Function LoadChild(srData As XmlReader) As Boolean
        Select Case srData.Name
            Case "guid"
                Me._ID = New Guid(ReadXMLString(srData))
            Case "files"
                LoadFiles(srData)
            Case "name"
                _Name = ReadXMLString(srData)
            Case "contentfile"
                _ContentFile = ReadXMLString(srData)
            Case "questions"
                LoadQuestions(srData)
            Case "message"
                _Message = ReadXMLString(srData)
            Case Else
                DestroyUnknownNode(srData)
        End Select
        Return True
    End Function
#End Region

#Region "SaveChildren"

    Protected Sub SaveChildren(ByRef xWriter As XmlWriter, Optional bQuestionList As Boolean = False)
        ' guid and name go through SimpleNode, while message and contentfile go through
        ' ConditionalNode.
        SimpleNode(xWriter, "guid", ShowGUID(Me.ID))
        SimpleNode(xWriter, "name", Me.Name)
        ConditionalNode(xWriter, "message", _Message)
        ConditionalNode(xWriter, "contentfile", Me.ContentFile)

    End Sub

#End Region

End Class
