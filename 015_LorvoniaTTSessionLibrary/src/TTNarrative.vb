' Holds a titled narrative block belonging to a session: plain text, optional HTML content and a
' list of related file paths. GetHTML renders it by wrapping BuildHTMLNarrative between the
' session's HTML start and end, styled with the session template's question font. Load and
' LoadFiles read a "narrative" element written by Save, SaveChildren and SaveFiles. Copy and
' Update duplicate the content, including the GUID.
Imports System.ComponentModel
Imports System.Text

Public Class TTNarrative
  Implements INotifyPropertyChanged
  Implements IComparable(Of TTNarrative)

  Private _title As String = String.Empty
  Private _GUID As Guid

  Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

  Public Property GUID As Guid
    Get
      Return Me._GUID
    End Get
    Set(ByVal value As Guid)
      Me._GUID = value
    End Set
  End Property

  Public Property title As String
    Get
      Return _title
    End Get
    Set(value As String)
      ' PropertyChanged is raised only when the value actually changes; the GUID setter and the
      ' direct field writes in LoadChild never raise it.
      If Not value = _title Then
        _title = value
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("title"))
      End If
    End Set
  End Property

  Public Property text As String = String.Empty 'Optional short text
  Public Property html As String = String.Empty 'rich content
  Private _session As TTSession

  ''' <summary>
  ''' Each new narrative gets a fresh GUID; the session is kept for template fonts and HTML
  ''' building, so it must not be Nothing before rendering.
  ''' </summary>
  Public Sub New(oSession As TTSession)
    _GUID = Guid.NewGuid
    _session = oSession
  End Sub

  Public Function Copy(newSession As TTSession) As TTNarrative
    Dim result As TTNarrative = New TTNarrative(newSession)
    ' The copy keeps the same GUID, so original and copy share one identity across sessions.
    result.GUID = Me.GUID
    result.title = _title
    result.text = text
    result.html = html
    ' A new list is built, so adding files to the copy does not change the original.
    result._files = New List(Of String)(Me._files.ToArray)
    Return result
  End Function

  ''' <summary>
  ''' Copies the content and GUID but keeps this instance's own session.
  ''' </summary>
  Public Sub Update(ByVal source As TTNarrative)
    'Should move all the properties
    Me.GUID = source.GUID
    title = source.title
    text = source.text
    html = source.html
    _files = New List(Of String)(source._files.ToArray)
  End Sub

  Protected _files As New List(Of String)
  Public ReadOnly Property Files As List(Of String)
    Get
      Return _files
    End Get
  End Property

  Public ReadOnly Property HTMLNarrativeWithFullImagePaths(WorkingDirectory As String) As String
    Get
      Return ConvertImagePathsToFull(html, WorkingDirectory, False)
    End Get
  End Property

  Friend Sub BuildHTMLNarrative(htmlText As StringBuilder)
    'Always inlude a </span> </div> pair such that we know it's balanced        
    htmlText.Append("<div style='padding-bottom:14px; font-family: " & _session.Template.QuestionFont & ";")
    htmlText.AppendLine(" font-size: " & _session.Template.QuestionFontSize & "px;'>")
    If String.IsNullOrEmpty(html) Then
      htmlText.Append("<span style='font-family: " & _session.Template.QuestionFont & ";")
      htmlText.Append(" font-size: " & _session.Template.QuestionFontSize & "px;'>")
    End If
    If Not String.IsNullOrEmpty(html) Then
      htmlText.Append(html)
    ElseIf Not text Is Nothing Then
      htmlText.Append(text)
    End If
    If String.IsNullOrEmpty(html) Then
      htmlText.AppendLine("</span>")
    End If
    htmlText.AppendLine("</div>")

  End Sub

  Public Overridable Function GetHTML() As String
    Dim sHTMLText As New StringBuilder
    ' The order matters: session start, then this narrative, then session end, and only then are
    ' paths expanded by the session on the finished string.
    _session.BuildHTMLStart(sHTMLText)
    Me.BuildHTMLNarrative(sHTMLText)
    _session.BuildHTMLEnd(sHTMLText)
    Return _session.ProcessHTMLForFullPath((sHTMLText.ToString))
  End Function


  ''' <summary>
  ''' Paths are trimmed and stored with forward slashes; the duplicate check uses the same form.
  ''' </summary>
  Public Sub AddFile(sFile As String)
    ' For example, " img\a.png " is stored as "img/a.png"; List.Contains compares
    ' case-sensitively, so paths that differ only in case are both kept.
    If Not _files.Contains(Replace(Trim(sFile), "\", "/")) Then
      _files.Add(Replace(Trim(sFile), "\", "/"))
    End If
  End Sub

  Public Function CompareTo(narrative As TTNarrative) As Integer Implements IComparable(Of TTNarrative).CompareTo
    Return Me.title.CompareTo(narrative.title)
  End Function

  ''' <summary>
  ''' The first Read steps past the narrative start element. Children are then read until an end
  ''' element or a node named "shortanswer" is reached, and the final Read moves past it.
  ''' </summary>
  Public Sub Load(srData As Xml.XmlReader)
    srData.Read()
    While Not (srData.NodeType = Xml.XmlNodeType.EndElement OrElse srData.Name = "shortanswer")
      LoadChild(srData)
      EatWhiteSpace(srData)
    End While
    srData.Read()
  End Sub

  Protected Function LoadChild(srData As System.Xml.XmlReader) As Boolean
    Select Case srData.Name
      Case "guid"
        _GUID = New Guid(ReadXMLString(srData))
      Case "narrativetitle"
        _title = ReadXMLString(srData)
      Case "narrativetext"
        ' Writes the backing fields of the text and html auto-properties directly.
        _text = ReadXMLString(srData)
      Case "narrativehtml"
        _html = ReadXMLString(srData)
      Case "files"
        Me.LoadFiles(srData)
      Case Else
        DestroyUnknownNode(srData)
    End Select
    Return True
  End Function

  Public Sub LoadFiles(srData As Xml.XmlReader)
    Dim sTempPath As String = String.Empty
    ' An empty <files/> element holds no entries, so the reader only steps past it.
    If srData.IsEmptyElement Then
      srData.Read()
      Return
    End If
    srData.Read()
    EatWhiteSpace(srData)
    While Not (srData.NodeType = Xml.XmlNodeType.EndElement AndAlso srData.Name = "files")
      Select Case srData.Name
        Case "file"
          If srData.NodeType = Xml.XmlNodeType.EndElement Then _files.Add(sTempPath)
          srData.Read()
        Case "path"
          sTempPath = XMLUnEscape(ReadXMLString(srData))
        Case Else
          DestroyUnknownNode(srData)
      End Select
      EatWhiteSpace(srData)
    End While
    srData.Read()
  End Sub

  Public Sub Save(ByRef xWriter As Xml.XmlWriter)
    xWriter.WriteStartElement("narrative")
    Me.SaveChildren(xWriter)
    ' The files element is omitted when the list is empty; LoadFiles does not require it, so the
    ' list then loads as empty.
    If _files.Count > 0 Then
      Me.SaveFiles(xWriter, _files)
    End If
    xWriter.WriteEndElement()
  End Sub

  Protected Sub SaveChildren(ByRef xWriter As Xml.XmlWriter, Optional bQuestionList As Boolean = False)
    SimpleNode(xWriter, "guid", ShowGUID(Me._GUID))
    SimpleNode(xWriter, "narrativetitle", _title)
    SimpleNode(xWriter, "narrativetext", text)
    SimpleNode(xWriter, "narrativehtml", html)
  End Sub

  Protected Sub SaveFiles(xWriter As Xml.XmlWriter, oRelatedFiles As List(Of String))
    xWriter.WriteStartElement("files")
    For Each sFile As String In oRelatedFiles
      xWriter.WriteStartElement("file")
      ' Paths are written as stored; on load they pass through XMLUnEscape.
      SimpleNode(xWriter, "path", sFile)
      xWriter.WriteEndElement()
    Next
    xWriter.WriteEndElement()
  End Sub


End Class
