Imports System.IO
Imports System.Xml

#Region "TTParticipantList"

''' <summary>
''' A collection of TTParticipants, including methods to access and modify the list as well as the individual participants.
''' </summary>
Public Class TTParticipantList
    Public Const DEVICE_ID As String = "deviceid"
    Public Const FIRST_NAME As String = "firstname"
    Public Const LAST_NAME As String = "lastname"
    Public Const USER_ID As String = "userid"
    Public Const EMAIL_HEADER As String = "email"
    Public Const VOTING_WEIGHT As String = "votingweight"
    Public Const INITIAL_POINTS As String = "initialpoints"
    Public Const LORVONIA_ID As String = "lorvoniaid"
    Public Const LMS_ID As String = "lmsid"
    Public Const LMS_USERNAME As String = "lmsusername"
    Public Const ACTIVE_LICENSE As String = "activelicense"
    Public Const EXPIRATION As String = "licenseexpiration"


#Region "Headers"
    Friend _headers As New List(Of TTParticipantHeader)

    ''' <summary>
    ''' Returns true if there is user information available on the participant list or any of the devices that are assigned participants
    ''' </summary>
    ReadOnly Property HasUserInformation As Boolean
        Get
            'If there is user infomration available on the list itself, we know we can look for it
            If HeaderExists(USER_ID) OrElse HeaderExists(FIRST_NAME) OrElse HeaderExists(LAST_NAME) Then
                'if any of the registered devices have user information, then there is user information 
                'available
                For iLoop As Integer = 0 To _participants.Count - 1
                    If (_participants(iLoop).HasInfo) Then
                        Return True
                    End If
                Next
            End If

            Return False
        End Get
    End Property

    ''' <summary>
    ''' The collection of headers that have been added to the TTParticipantList
    ''' </summary>
    ReadOnly Property Headers As IEnumerable(Of TTParticipantHeader)
        Get
            Return _headers
        End Get
    End Property
    ''' <summary>
    ''' Returns the nth header in the list
    ''' </summary>
    ''' <param name="index">Index of the header to return</param>
    ''' <returns>The header at the specified index</returns>
    ReadOnly Property Headers(index As Integer) As TTParticipantHeader
        Get
            ' Out-of-range indexes return Nothing instead of throwing.
            If index >= 0 AndAlso index < _headers.Count Then
                Return _headers(index)
            End If
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' Returns the header that matches the specified lookupname
    ''' </summary>
    ''' <param name="lookupName">Name of the demographic or header to find</param>
    ''' <returns>Found header or nothing if not found</returns>
    Public ReadOnly Property Header(lookupName As String) As TTParticipantHeader
        Get
            Dim iIndex As Integer = FindHeader(lookupName)

            If iIndex = -1 Then
                Return Nothing
            Else
                Return _headers(iIndex)
            End If
        End Get
    End Property
    ''' <summary>
    ''' The number of Headers in the list
    ''' </summary>
    ReadOnly Property HeaderCount As Integer
        Get
            Return _headers.Count
        End Get
    End Property
    ''' <summary>
    ''' Returns the index of the named header
    ''' </summary>
    ''' <param name="headerName">Name of the header or demographic to find</param>
    ''' <returns>Index of the header or -1 if it is not found</returns>
    Private Function FindHeader(headerName As String) As Integer
        For iLoop As Integer = 0 To _headers.Count - 1
            If _headers(iLoop).Name = headerName Then
                Return iLoop
            End If
        Next
        Return -1
    End Function
    ''' <summary>
    ''' Removes all headers accept for the device to start over
    ''' </summary>
    Public Sub ClearHeaders()
        ' The device ID header is put back because RenameHeader and RemoveHeader rely on it
        ' staying in the list.
        _headers.Clear()
        _headers.Add(New TTParticipantHeader(DEVICE_ID))
    End Sub

    ''' <summary>
    ''' Renames a header
    ''' </summary>
    ''' <param name="oldName">current name of the header</param>
    ''' <param name="newName">new name for the header</param>
    Public Sub RenameHeader(oldName As String, newName As String)
        Dim iIndex As Integer = FindHeader(oldName)

        'don't rename the device ID, ignore invalid names
        If (oldName <> DEVICE_ID) AndAlso (iIndex > -1) Then
            _headers(iIndex).Name = newName
            'go through each of the participants, and set the new header value if applicable
            For Each part As TTParticipant In Participants
                ' Participant values are read and written by header name, so each value is
                ' copied across to the new name.
                part.Header(newName) = part.Header(oldName)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Returns true or false if a specified header is defined for the current list
    ''' </summary>
    ''' <param name="headerKey">Name of the header or demographic whose existence is to be determined.</param>
    ReadOnly Property HeaderExists(headerKey As String) As Boolean
        Get
            Dim iIndex As Integer = FindHeader(headerKey)
            Return iIndex <> -1
        End Get
    End Property

    ''' <summary>
    ''' Copies the list of demographics from another participant list into this one.
    ''' </summary>
    ''' <param name="oSource">List of participants containing the demographic list we want to merge</param>
    ''' <remarks>The "HasComplexDemographics" property is merged to true if the source list has
    ''' complex demographics and this list does not.</remarks>
    Public Sub MergeHeaders(oSource As TTParticipantList)

        ' Headers missing here are copied. A group header brings its choices and team flag; a
        ' plain header brings its hidden and read-only flags.
        For Each oHeader As TTParticipantHeader In oSource._headers
            Dim oMatchHeader As TTParticipantHeader = [Header](oHeader.Name)
            If (oMatchHeader Is Nothing) Then
                If oHeader._group Then
                    oMatchHeader = AddGroupHeader(oHeader.Name, oHeader._team)
                    For Each sChoice As String In oHeader._choices
                        oMatchHeader.AddChoice(sChoice)
                    Next

                Else
                    Dim oNewHeader As TTParticipantHeader = AddHeader(oHeader.Name)
                    oNewHeader.IsHidden = oHeader.IsHidden
                    oNewHeader.IsReadOnly = oHeader.IsReadOnly
                End If
            Else
                ' When both are group headers, the choices are merged and the team flag can
                ' only be turned on, never off.
                If (oHeader._group AndAlso oMatchHeader._group) Then
                    For Each sChoice As String In oHeader._choices
                        oMatchHeader.AddChoice(sChoice)
                    Next

                    If Not oMatchHeader._team Then
                        oMatchHeader._team = oHeader._team
                    End If
                ElseIf (Not oHeader._group And oMatchHeader._group) Then
                    oMatchHeader._group = False
                    oMatchHeader._team = False
                    oMatchHeader._choices.Clear()
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Copies the header into the list
    ''' </summary>
    ''' <param name="oSource">Source header</param>
    ''' <returns>New header if added, nothing if not</returns>
    Public Function CopyHeader(oSource As TTParticipantHeader) As TTParticipantHeader
        ' Returns Nothing when a header of that name exists, leaving the existing header
        ' untouched.
        If FindHeader(oSource.Name) = -1 Then

            Dim oNew As New TTParticipantHeader(oSource.Name, oSource._group)
            oNew.IsHidden = oSource.IsHidden
            oNew.IsReadOnly = oSource.IsReadOnly

            If (oNew._group) Then
                oNew._team = oSource.Team

                For Each sChoice As String In oSource._choices
                    oNew.AddChoice(sChoice)
                Next
            End If
            ' The device ID header is kept at index 0.
            If oNew.Name = DEVICE_ID Then
                _headers.Insert(0, oNew)
            Else
                _headers.Add(oNew)
            End If
            Return oNew
        End If
        Return Nothing
    End Function 'CopyHeader

    ''' <summary>
    ''' Adds a header to the list if it isn't already defined
    ''' </summary>
    ''' <param name="headerName">Name of the header to add</param>
    ''' <returns>The new header object or nothing if the header couldn't be added (because it already existed)</returns>
    Public Function AddHeader(headerName As String) As TTParticipantHeader
        'replace e-mail header aliases with proper name
        If String.Compare(headerName, EMAIL_HEADER, True) = 0 OrElse String.Compare(headerName, "e-mail", True) = 0 Then
            headerName = EMAIL_HEADER
        End If
        ' The alias mapping comes before the lookup, so "E-mail" and "EMAIL" both find an
        ' existing email header.
        If (FindHeader(headerName) = -1) Then
            Dim oNew As New TTParticipantHeader(headerName)
            ' The device ID header goes first; all other headers are appended.
            If headerName = DEVICE_ID Then
                _headers.Insert(0, oNew)
            Else
                _headers.Add(oNew)
            End If
            Return oNew
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Adds a group header to the list if it isn't already defined
    ''' </summary>
    ''' <param name="headerName">Name of the header to add</param>
    ''' <param name="checked">If the default state is team</param>
    ''' <returns>The new header object or nothing if the header couldn't be added (because it already existed)</returns>
    Public Function AddGroupHeader(headerName As String, Optional checked As Boolean = False) As TTParticipantHeader
        ' Group headers are always appended. A name already in use returns Nothing, even if
        ' that header is not a group.
        If (FindHeader(headerName) = -1) Then
            Dim oNew As New TTParticipantHeader(headerName, True, checked)
            _headers.Add(oNew)
            Return oNew
        Else
            Return Nothing
        End If
    End Function 'AddGroupHeader

    ''' <summary>
    ''' Removes a header from the list
    ''' </summary>
    ''' <param name="headerName">Name of the header to remove</param>
    Public Sub RemoveHeader(headerName As String)
        Dim iIndex As Integer = FindHeader(headerName)
        'do not remove the device ID header and ignore names that do not exist
        If (headerName <> DEVICE_ID) AndAlso (iIndex > -1) Then
            _headers.RemoveAt(iIndex)
        End If
    End Sub

    ''' <summary>
    ''' Changes the order of headers in the list
    ''' </summary>
    ''' <param name="oldIndex">Index of the header to change</param>
    ''' <param name="newIndex">New index to move the specified header to</param>
    Public Sub MoveHeader(oldIndex As Integer, newIndex As Integer)
        ' newIndex applies to the list after the header is taken out, and a newIndex of -1 or
        ' past the end appends. With [A,B,C], MoveHeader(0,2) gives [B,C,A] and
        ' MoveHeader(2,0) gives [C,A,B]. An oldIndex outside the list throws from the List
        ' indexer.
        Dim movedHeader = _headers(oldIndex)
        If Not (movedHeader Is Nothing) Then
            _headers.RemoveAt(oldIndex)
            If (newIndex >= 0 AndAlso newIndex < _headers.Count) Then
                _headers.Insert(newIndex, movedHeader)
            Else
                _headers.Add(movedHeader)
            End If
        End If
    End Sub

#End Region

#Region "Participant management"


    ''' <summary>
    ''' Removes participants with an empty ID, and only when the list has no session.
    ''' </summary>
    Public Sub StripUnassignedParticipants()
        If (_session Is Nothing) Then
            'delete all unassigned participants
            Dim iLoop As Integer = 0
            While iLoop < _participants.Count
                If String.IsNullOrEmpty(_participants(iLoop).ID) Then
                    ' The index advances only when nothing was removed. This relies on Remove
                    ' taking the participant out of _participants, which moves the next one
                    ' into the same slot.
                    _participants(iLoop).Remove()
                Else
                    iLoop += 1
                End If
            End While
        End If
    End Sub

    ''' <summary>
    ''' Makes a deep copy by writing this list to XML in memory and loading it into a new list,
    ''' so only what Save writes survives. LongName, EnforceParticipantList, the session link
    ''' and event handlers are not carried over. For an anonymous list Save stops after the
    ''' anonymous flag, so the copy has no dates, extra headers or participants.
    ''' </summary>
    Public Function MakeCopy(keepAssignments As Boolean) As TTParticipantList
        Dim nList As TTParticipantList = New TTParticipantList()

        Dim _mstream As MemoryStream = New MemoryStream()
        Dim xWriter As XmlWriter = XmlWriter.Create(_mstream)
        xWriter.WriteStartDocument()
        Save(xWriter, "participantlist")
        xWriter.WriteEndDocument()
        xWriter.Close()
        _mstream.Position = 0
        Dim xReader As XmlReader = XmlReader.Create(_mstream)
        ' The first Read lands on the XML declaration written by WriteStartDocument and the
        ' second on the participantlist element.
        xReader.Read()
        xReader.Read()
        nList.Load(xReader, "participantlist")
        xReader.Close()
        _mstream.Close()
        ' Assigned devices travel in the XML as assigneddevice elements, so they are cleared
        ' after loading when not wanted.
        If (Not keepAssignments) Then
            nList.ClearDeviceAssignments()
        End If


        ' Save never writes the password, so it is copied by hand. An empty password leaves
        ' the copy at its default "".
        If Not String.IsNullOrEmpty(Me.Password) Then
            nList.Password = Me.Password
        End If

        Return nList
    End Function
#End Region

#Region "Load Participant List"
    Public Function Load(sData As Stream) As Boolean
        Dim xReader As XmlReader = XmlReader.Create(sData)
        ' Elements other than participantlist are skipped with ReadOuterXml, which consumes
        ' their whole subtree. A participantlist nested inside another element is therefore
        ' never reached.
        While Not xReader.Name = "participantlist" AndAlso Not xReader.EOF
            If (xReader.NodeType = XmlNodeType.Element) Then
                xReader.ReadOuterXml()
            Else
                xReader.Read()
            End If
        End While
        If xReader.EOF Then
            Return False
        End If
        Return Load(xReader, "participantlist")
    End Function
    Public Function Load(srData As XmlReader, Optional sNodeName As String = "participantlist") As Boolean

        ' Reset so that a list that was auto before does not stay auto when the file has no
        ' auto element.
        _autoList = False

        PublicMethods.SetCultureInfo()
        Try

            'Get the list header
            While Not srData.Name = sNodeName AndAlso Not srData.EOF
                srData.Read()
            End While
            If srData.EOF Then
                Return False
            End If

            ' An empty root element yields False and loads nothing.
            If srData.IsEmptyElement Then
                srData.Read()
                Return False
            End If

            ' GUID is a Guid structure, so Nothing here means Guid.Empty. A file without a guid
            ' element leaves the list with an empty GUID, and Save then writes no guid element.
            GUID = Nothing

            'load the list header information
            srData.Read()
            While Not (srData.NodeType = XmlNodeType.EndElement AndAlso srData.Name = sNodeName)
                Select Case srData.Name
                    Case "ttxmlversion"
                        OriginalVersion = ReadXMLString(srData)
                    Case "auto"
                        _autoList = ReadXMLBoolean(srData)
                        ' Auto and anonymous lists carry no GUID. Clearing here also discards a
                        ' guid element read earlier in the same file.
                        GUID = Nothing
                    Case "anonymous"
                        _anonymousList = ReadXMLBoolean(srData)
                        GUID = Nothing
                    Case "guid"
                        Dim sGUID As String = ReadXMLString(srData)
                        If sGUID <> String.Empty Then
                            GUID = New Guid(sGUID)
                        End If
                    Case "name"
                        Name = ReadXMLString(srData)
                    Case "created"
                        CreationDate = ReadXMLDate(srData)
                    Case "modified"
                        ModifiedDate = ReadXMLDate(srData)
                    Case "headers"
                        LoadHeaders(srData)
                    Case "lmssource"
                        LMSSource = ReadXMLString(srData)
                    Case "lmsurl"
                        _lmsurl = ReadXMLString(srData)
                    Case "participants"
                        LoadParticipants(srData)
                    Case Else
                        ' Unknown elements are skipped whole, so files carrying extra elements
                        ' still load.
                        DestroyUnknownNode(srData)
                End Select

                EatWhiteSpace(srData)

            End While
            srData.Read()
        Finally
            PublicMethods.RestoreCultureInfo()
        End Try

        ' Only auto and anonymous lists may lack a name. The check runs after
        ' RestoreCultureInfo, so throwing here leaves the culture restored.
        If Name Is Nothing AndAlso _autoList = False AndAlso _anonymousList = False Then
            Throw New Exception(My.Resources.Localization.FileNotSupported)
        End If

        Return True
    End Function
    Private Sub LoadHeader(srData As XmlReader, headerName As String)
        Dim th As TTParticipantHeader = If(AddHeader(headerName), Header(headerName))

        ' Missing attributes leave the header's defaults. SaveHeader writes them only when
        ' true.
        If srData.HasAttributes Then
            Dim sAttribute = srData.GetAttribute("readonly")
            If Not String.IsNullOrEmpty(sAttribute) Then
                th.IsReadOnly = CBool(sAttribute)
            End If
            sAttribute = srData.GetAttribute("hidden")
            If Not String.IsNullOrEmpty(sAttribute) Then
                th.IsHidden = CBool(sAttribute)
            End If
        End If

    End Sub

    Private Sub LoadHeaders(srData As XmlReader)
        If srData.IsEmptyElement Then
            srData.Read()
            Exit Sub
        End If
        srData.Read()
        EatWhiteSpace(srData)
        While Not (srData.NodeType = XmlNodeType.EndElement AndAlso srData.Name = "headers")
            Select Case srData.Name
                Case FIRST_NAME
                    ' LoadHeader reads the attributes before ReadXMLString moves the reader
                    ' past the element, so this order has to stay.
                    LoadHeader(srData, FIRST_NAME)
                    ReadXMLString(srData)
                Case LAST_NAME
                    LoadHeader(srData, LAST_NAME)
                    ReadXMLString(srData)
                Case DEVICE_ID
                    LoadHeader(srData, DEVICE_ID)
                    ReadXMLString(srData)
                Case EMAIL_HEADER
                    LoadHeader(srData, EMAIL_HEADER)
                    ReadXMLString(srData)
                Case VOTING_WEIGHT
                    LoadHeader(srData, VOTING_WEIGHT)
                    ReadXMLString(srData)
                Case INITIAL_POINTS
                    LoadHeader(srData, INITIAL_POINTS)
                    ReadXMLString(srData)
                Case USER_ID
                    LoadHeader(srData, USER_ID)
                    ReadXMLString(srData)
                Case LORVONIA_ID
                    LoadHeader(srData, LORVONIA_ID)
                    ReadXMLString(srData)
                Case LMS_ID
                    LoadHeader(srData, LMS_ID)
                    ReadXMLString(srData)
                Case LMS_USERNAME
                    LoadHeader(srData, LMS_USERNAME)
                    ReadXMLString(srData)
                Case ACTIVE_LICENSE
                    LoadHeader(srData, ACTIVE_LICENSE)
                    ReadXMLString(srData)
                Case EXPIRATION
                    LoadHeader(srData, EXPIRATION)
                    ReadXMLString(srData)
                Case "custom"
                    ' A custom header's name is the element text, not the element name.
                    AddHeader(ReadXMLString(srData))
                Case "group"
                    Dim oCurrHeader As TTParticipantHeader = Nothing
                    srData.Read()
                    While Not (srData.Name = "group" AndAlso srData.NodeType = XmlNodeType.EndElement)
                        Select Case srData.Name
                            Case "name"
                                ' The name element must come before any option element,
                                ' because options are added to the header that name creates.
                                oCurrHeader = AddGroupHeader(ReadXMLString(srData))
                            Case "options"
                                srData.Read()
                            Case "option"
                                oCurrHeader.AddChoice(ReadXMLString(srData))
                            Case Else
                                DestroyUnknownNode(srData)
                        End Select
                        EatWhiteSpace(srData)
                    End While
                    srData.Read()
                Case "team"
                    Dim oCurrHeader As TTParticipantHeader = Nothing
                    srData.Read()
                    While Not (srData.Name = "team" AndAlso srData.NodeType = XmlNodeType.EndElement)
                        Select Case srData.Name
                            Case "name"
                                oCurrHeader = AddGroupHeader(ReadXMLString(srData), True)
                            Case "options"
                                srData.Read()
                            Case "option"
                                oCurrHeader.AddChoice(ReadXMLString(srData))
                            Case Else
                                DestroyUnknownNode(srData)
                        End Select
                        EatWhiteSpace(srData)
                    End While
                    srData.Read()
                Case Else
                    DestroyUnknownNode(srData)
            End Select
            EatWhiteSpace(srData)
        End While
        srData.Read()
    End Sub

    Private Sub LoadParticipants(srData As XmlReader)
        If (srData.IsEmptyElement) Then
            'Empty node
            srData.Read()
            Exit Sub
        End If

        srData.Read()
        EatWhiteSpace(srData)

        While Not (srData.NodeType = XmlNodeType.EndElement AndAlso srData.Name = "participants")
            If (srData.NodeType = XmlNodeType.Element AndAlso srData.Name = "participant") Then
                ' Each participant's Load must advance the reader, or this loop does not move
                ' forward.
                AddParticipant().Load(srData)
            End If
            EatWhiteSpace(srData)
        End While

        srData.Read()
    End Sub
    Private Sub SaveDemoHeader(xWriter As XmlWriter, oHeader As TTParticipantHeader)
        If (oHeader.Team) Then
            xWriter.WriteStartElement("team")
        Else
            xWriter.WriteStartElement("group")
        End If
        SimpleNode(xWriter, "name", oHeader.Name)
        xWriter.WriteStartElement("options")
        For iOption As Integer = 0 To oHeader.ChoiceCount - 1
            SimpleNode(xWriter, "option", oHeader(iOption))
        Next
        xWriter.WriteEndElement()
        xWriter.WriteEndElement()
    End Sub
    Private Sub SaveHeader(ByRef xWriter As XmlWriter, header As TTParticipantHeader)
        ' Header names are used directly as element names. Only the fixed names reach here;
        ' custom, group and team names go into element text.
        xWriter.WriteStartElement(header.Name)
        If header.IsReadOnly Then
            WriteAttribute(xWriter, "readonly", "true")
        End If
        If (header.IsHidden) Then
            WriteAttribute(xWriter, "hidden", "true")
        End If
        xWriter.WriteEndElement()
    End Sub
    Private Sub SaveHeaders(xWriter As XmlWriter)
        xWriter.WriteStartElement("headers")
        ' On load, headers are added in the order written here, after any the list already
        ' holds. A new list already has the device ID header at index 0, so that header stays
        ' first.
        For Each oHeader As TTParticipantHeader In Headers
            Select Case oHeader.Name
                Case FIRST_NAME
                    SaveHeader(xWriter, oHeader)
                Case LAST_NAME
                    SaveHeader(xWriter, oHeader)
                Case USER_ID
                    SaveHeader(xWriter, oHeader)
                Case EMAIL_HEADER
                    SaveHeader(xWriter, oHeader)
                Case VOTING_WEIGHT
                    SaveHeader(xWriter, oHeader)
                Case INITIAL_POINTS
                    SaveHeader(xWriter, oHeader)
                Case DEVICE_ID
                    SaveHeader(xWriter, oHeader)
                Case LORVONIA_ID
                    SaveHeader(xWriter, oHeader)
                Case LMS_ID
                    SaveHeader(xWriter, oHeader)
                Case LMS_USERNAME
                    SaveHeader(xWriter, oHeader)
                Case ACTIVE_LICENSE
                    SaveHeader(xWriter, oHeader)
                Case EXPIRATION
                    SaveHeader(xWriter, oHeader)
                Case Else
                    ' Team is tested first. A team header is written as a team element, which
                    ' LoadHeaders turns back into a group header with the team flag set.
                    If oHeader.Team Then
                        SaveDemoHeader(xWriter, oHeader)
                    ElseIf oHeader.Group Then
                        SaveDemoHeader(xWriter, oHeader)
                    Else
                        ' Custom headers are saved by name only, so their hidden and read-only
                        ' flags are not written.
                        SimpleNode(xWriter, "custom", oHeader.Name)
                    End If
            End Select
        Next ' End For Each header
        xWriter.WriteEndElement() 'End headers
    End Sub

    'Save_Participants
    Private Sub SaveParticipants(xWriter As XmlWriter)
        xWriter.WriteStartElement("participants")
        For Each oPart As TTParticipant In Participants
            xWriter.WriteStartElement("participant")
            ConditionalNode(xWriter, "participantid", oPart.ID)
            ConditionalNode(xWriter, "assigneddevice", oPart._assignedDeviceID)
            If oPart._deviceIDs.Count > 0 Then
                xWriter.WriteStartElement("devices")
                For Each sDevice As String In oPart._deviceIDs
                    SimpleNode(xWriter, "device", sDevice)
                Next
                xWriter.WriteEndElement()
            End If
            ' Participant fields are written in header order and only for headers the list
            ' has. A value under a header that is no longer on the list is not saved.
            For Each header As TTParticipantHeader In Headers
                Select Case header.Name
                    Case FIRST_NAME
                        ConditionalNode(xWriter, FIRST_NAME, oPart.FirstName)
                    Case LAST_NAME
                        ConditionalNode(xWriter, LAST_NAME, oPart.LastName)
                    Case USER_ID
                        ConditionalNode(xWriter, USER_ID, oPart.Userinfo)
                    Case VOTING_WEIGHT
                        ' CStr follows the current culture, which Save sets through
                        ' PublicMethods.SetCultureInfo before anything is written.
                        SimpleNode(xWriter, VOTING_WEIGHT, CStr(oPart.VotingWeight))
                    Case INITIAL_POINTS
                        SimpleNode(xWriter, INITIAL_POINTS, CStr(oPart.InitialPoints))
                    Case LORVONIA_ID, LMS_ID, LMS_USERNAME
                        SimpleNode(xWriter, header.Name, oPart.Header(header.Name))
                    Case EXPIRATION
                        If oPart._expiration.HasValue Then
                            SimpleNode(xWriter, header.Name, WriteXMLDate(oPart._expiration.GetValueOrDefault()))
                        End If
                    Case ACTIVE_LICENSE
                        SimpleNode(xWriter, header.Name, CStr(oPart.IsParticipantLicensed))
                    Case DEVICE_ID
                        'these are already exported as device IDs
                    Case EMAIL_HEADER
                        SimpleNode(xWriter, EMAIL_HEADER, oPart.Email)
                    Case Else
                        ' Custom, group and team values are written only when non-empty. Each
                        ' is written as an element named for the header type, with the header
                        ' name in id and the value in text.
                        If (oPart.Header(header.Name) IsNot Nothing) AndAlso (oPart.Header(header.Name) <> String.Empty) Then
                            Dim sGroupType As String
                            If header.Team Then
                                sGroupType = "team"
                            ElseIf header.Group Then
                                sGroupType = "group"
                            Else
                                sGroupType = "custom"
                            End If

                            xWriter.WriteStartElement(sGroupType)
                            SimpleNode(xWriter, "id", header.Name)
                            SimpleNode(xWriter, "text", oPart.Header(header.Name))
                            xWriter.WriteEndElement()
                        End If
                End Select
            Next
            xWriter.WriteEndElement() 'Close Participant
        Next 'End Part loop
        xWriter.WriteEndElement() 'End Participants
    End Sub

    Public Sub Save(ByRef xWriter As XmlWriter, Optional sNodeName As String = "participantlist", Optional bSaveAsTemplate As Boolean = False)
        PublicMethods.SetCultureInfo()

        xWriter.WriteStartElement(sNodeName)
        SimpleNode(xWriter, "ttxmlversion", TTSession.XMLVersion)
        ' Auto lists write no GUID, LMS fields or name; Load accepts the missing name because
        ' of the auto flag.
        If (_autoList) Then
            ConditionalNode(xWriter, "auto", _autoList)

        ElseIf (_anonymousList) Then
            ConditionalNode(xWriter, "anonymous", _anonymousList)
            ' Anonymous lists end here, so their dates, headers and participants are not
            ' written.
            xWriter.WriteEndElement()
            PublicMethods.RestoreCultureInfo()
            Exit Sub
        Else
            ' Guid.Empty counts as Nothing, so a list whose GUID was cleared by Load writes no
            ' guid element.
            If _GUID <> Nothing Then
                If Not bSaveAsTemplate Then
                    SimpleNode(xWriter, "guid", ShowGUID(_GUID))
                Else
                    ' In a template the list's own GUID is not written; ShowGUID gets Nothing
                    ' instead.
                    SimpleNode(xWriter, "guid", ShowGUID(Nothing))
                End If
            End If
            ConditionalNode(xWriter, "lmssource", _LMSSource)
            ConditionalNode(xWriter, "lmsurl", _lmsurl)
            SimpleNode(xWriter, "name", _Name)

        End If
        SimpleNode(xWriter, "created", WriteXMLDate(_CreationDate))
        SimpleNode(xWriter, "modified", WriteXMLDate(_ModifiedDate))
        SaveHeaders(xWriter)
        SaveParticipants(xWriter)

        xWriter.WriteEndElement()
        PublicMethods.RestoreCultureInfo()
    End Sub
#End Region
    ' End Save_Participantlist
#Region "Properties"
    ''' <summary>
    ''' Each new list gets its own GUID; Load resets it to Guid.Empty before reading.
    ''' </summary>
    Public Property GUID As Guid = Guid.NewGuid()

    Private _Name As String = Nothing
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    Public LongName As String

    Private _LMSSource As String = String.Empty
    Public Property LMSSource As String
        Get
            Return _LMSSource
        End Get
        Set(ByVal value As String)
            _LMSSource = value
        End Set
    End Property

    Private _CreationDate As Date = Now
    Public Property CreationDate As Date
        Get
            Return _CreationDate
        End Get
        Set(ByVal value As Date)
            _CreationDate = value
        End Set
    End Property

    Private _ModifiedDate As Date = Now
    Public Property ModifiedDate As Date
        Get
            Return _ModifiedDate
        End Get
        Set(ByVal value As Date)
            _ModifiedDate = value
        End Set
    End Property

    Private Const DEFAULT_ORIGINAL_VERSION As String = "2011"

    ''' <summary>
    ''' A fresh list keeps this value when the loaded file has no ttxmlversion element.
    ''' </summary>
    Private _OriginalVersion As String = DEFAULT_ORIGINAL_VERSION
    Public Property OriginalVersion As String
        Get
            Return _OriginalVersion
        End Get
        Set(ByVal value As String)
            _OriginalVersion = value
        End Set
    End Property

    Private _EnforceParticipantList As Boolean = False
    Public Property EnforceParticipantList As Boolean
        Get
            Return _EnforceParticipantList
        End Get
        Set(ByVal value As Boolean)
            _EnforceParticipantList = value
        End Set
    End Property

    Private _Password As String = ""
    Public Property Password As String
        Get
            Return _Password
        End Get
        Set(ByVal value As String)
            _Password = value
        End Set
    End Property

    Friend NextAnonymousIndex As Integer = 1
    Friend _autoList As Boolean = False
    Friend _anonymousList As Boolean = False
#End Region


#Region "Participant Events and Lookups"

    Friend _participantDeviceLookup As New Dictionary(Of String, TTParticipant)
    Friend _participants As New List(Of TTParticipant)
    Friend _participantIDLookup As New Dictionary(Of String, TTParticipant)

    Friend _existingDeviceIDCounts As New Dictionary(Of String, Integer)
    Friend _multiParticipantLookup As New Dictionary(Of String, List(Of TTParticipant))

    Friend _userIdLookup As New SortedList(Of String, List(Of TTParticipant))

    Public Event AddedParticipant(oPart As TTParticipant)
    Public Event ParticipantInfoChanged(oPart As TTParticipant)

    ''' <summary>
    ''' Loops through the list for all of the devices that are assigned to multiple devices and let's you pick which person is supposed to
    ''' be there (and get the right responses). Returns a list of all of the devices that need to be rescored
    ''' </summary>
    Public Function RemoveDuplicateDeviceRegistrations() As SortedList(Of String, List(Of TTParticipant))
        ' Every participant sharing a device loses it, and none keeps it. The returned lists
        ' are the same objects held in the lookup, so clearing the dictionary afterwards does
        ' not empty them.
        Dim oOutput As New SortedList(Of String, List(Of TTParticipant))

        For Each sDevice As String In _multiParticipantLookup.Keys
            oOutput.Add(sDevice, _multiParticipantLookup.Item(sDevice))
            For Each oPartID As TTParticipant In _multiParticipantLookup.Item(sDevice)
                If oPartID._deviceIDs.Contains(sDevice) Then
                    oPartID._deviceIDs.Remove(sDevice)
                End If
            Next
        Next
        ' After this, IsValid is True again.
        _multiParticipantLookup.Clear()
        Return oOutput
    End Function

    ''' <summary>
    ''' Removes references to the given device from participants assigned to devices that have
    ''' been reassigned to a new participant device ID, these devices are cleaned up before they turn into blocking devices
    ''' </summary>
    ''' <param name="newDeviceId">Device ID that is not to be cleaned up</param>
    Public Sub RemoveRegistrationsForDevice(newDeviceId As String)
        For Each part As TTParticipant In Participants
            ' Only the participant whose assigned device is newDeviceId keeps the
            ' registration.
            If part.AssignedDeviceID <> newDeviceId Then
                part.Unregister(newDeviceId)
            End If
        Next
    End Sub
#End Region

#Region "Handle Participants"
    Public Sub New()
        AddHeader(DEVICE_ID)
    End Sub

    Friend _session As TTSession = Nothing
    Private _onThefly As Boolean = False
#Region "Participants"
    Public ReadOnly Property OnTheFly As Boolean
        Get
            Return _onThefly
        End Get
    End Property

    ''' <summary>
    ''' The collection of participants in the list
    ''' </summary>
    ReadOnly Property Participants As IEnumerable(Of TTParticipant)
        Get
            Return _participants
        End Get
    End Property

    ''' <summary>
    ''' Return the requested Participant from the list
    ''' </summary>
    ''' <param name="index">Index of the participant to return</param>
    ''' <returns>TTParticipant</returns>
    ReadOnly Property Participants(index As Integer) As TTParticipant
        Get
            ' Out-of-range indexes return Nothing instead of throwing.
            If index >= 0 AndAlso index < _participants.Count Then
                Return _participants(index)
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns the TTParticipant object from the TTParticipantList whose Device ID is deviceID.
    ''' </summary>
    ''' <param name="deviceID">Device ID of the participant to retrieve</param>
    ''' <returns>TTParticipant</returns>
    ReadOnly Property Participants(deviceID As String) As TTParticipant
        Get
            ' Device IDs are looked up with leading zeros trimmed.
            deviceID = PublicMethods.LTrimZeros(deviceID)
            If deviceID Is Nothing Then
                Return Nothing
            ElseIf _participantDeviceLookup.ContainsKey(deviceID) Then
                Return _participantDeviceLookup(deviceID)
            Else
                Return Nothing 'device not assigned to this participantlist
            End If
        End Get
    End Property
    ReadOnly Property Count As Integer
        Get
            Return _participants.Count
        End Get
    End Property

    ReadOnly Property IsLocked As Boolean
        Get
            ' The list counts as locked whenever an LMS URL is set, including one read from a
            ' file.
            Return Not String.IsNullOrEmpty(_lmsurl)
        End Get
    End Property

    Private _lmsurl As String = Nothing

    Property LmsUrl As String
        Get
            Return _lmsurl
        End Get
        Set(value As String)
            _lmsurl = value
        End Set
    End Property

    ReadOnly Property IsValid As Boolean
        Get
            ' False while any device is registered to more than one participant.
            If _multiParticipantLookup.Count > 0 Then
                'evil, duplicate devices assigned to more than one user
                Return False
            Else
                Return True
            End If
        End Get
    End Property

    ''' <summary>
    ''' Looks up the Participant using their local Participant ID, typically used for personal response systems
    ''' </summary>
    ''' <param name="sID">Participant ID of the participant to lookup</param>
    ''' <returns>TTParticipant</returns>
    Public Function FindParticipantByID(sID As String) As TTParticipant
        If _participantIDLookup.ContainsKey(sID) Then
            Return _participantIDLookup(sID)
        Else
            Return Nothing
        End If
    End Function

    Public Sub ClearDeviceAssignments()
        ' Only the responder and assigned device are cleared; registered devices and the
        ' lookups stay.
        For Each part As TTParticipant In _participants
            part._responder = Nothing
            part._assignedDeviceID = Nothing
        Next
    End Sub

    ''' <summary>
    ''' Looks up the Participant using their User ID
    ''' </summary>
    ''' <param name="sUserID">User ID of the participant to lookup</param>
    ''' <returns>TTParticipant</returns>
    Public Function FindParticipantByUserID(sUserID As String) As TTParticipant
        ' Lookup keys are upper-case, so the search ignores letter case.
        If _userIdLookup.ContainsKey(UCase(sUserID)) Then
            Dim parts As List(Of TTParticipant) = _userIdLookup(UCase(sUserID))
            ' A user ID shared by several participants is ambiguous and yields Nothing.
            If parts.Count = 1 Then
                Return parts(0)
            Else
                Return Nothing
            End If
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Sometimes the display name of a TTParticipant is used to determine who we are 
    ''' </summary>
    ''' <param name="sDisplayName">Uses boolean flags and temporary objects to search the participant list by display to 
    ''' check for duplication then diplays the object if and only if there is one participant with the target display name
    ''' </param>
    Public Function FindParticipantByDisplayName(sDisplayName As String) As TTParticipant
        Dim BDupFlag As Boolean = False ' barring flag

        Dim displayNamePart As TTParticipant = Nothing 'instance of participant to be found by display name
        For Each part As TTParticipant In _participants 'steps through participants
            ' A second participant with the same display name makes the match ambiguous and
            ' returns Nothing; no match also returns Nothing.
            If part.DisplayName = sDisplayName Then 'reading through lists as passed
                If BDupFlag = False Then
                    BDupFlag = True 'starts as false and flips to true we keep it that way
                    displayNamePart = part ' selects true eligible participant
                Else
                    Return Nothing
                End If
            End If
        Next
        Return displayNamePart
    End Function
    Public Function FindParticipantByEmail(email As String) As TTParticipant
        Dim BDupFlag As Boolean = False ' barring flag

        Dim emailPart As TTParticipant = Nothing 'instance of participant to be found by email
        For Each part As TTParticipant In _participants 'steps through participants
            ' The same rule as for display names applies: exactly one matching email, compared
            ' as written, or Nothing.
            If part.Email = email Then 'reading through lists as passed
                If BDupFlag = False Then
                    BDupFlag = True 'starts as false and flips to true we keep it that way
                    emailPart = part ' selects true eligible participant
                Else
                    Return Nothing
                End If
            End If
        Next
        Return emailPart
    End Function


    ''' <summary>
    ''' For every registered device other than the assigned one, this participant is dropped
    ''' from the device lookups. Its own device list is left unchanged.
    ''' </summary>
    Friend Sub DisassociateFromAllButAssignedDeviceID(oPart As TTParticipant)
        If (oPart._deviceIDs.Count > 0) Then
            For Each Device As String In oPart._deviceIDs
                If oPart._assignedDeviceID <> Device Then
                    If (_participantDeviceLookup.ContainsKey(Device)) Then
                        'clean this up
                        If _participantDeviceLookup(Device) Is oPart Then
                            _participantDeviceLookup.Remove(Device)
                        End If
                    ElseIf _multiParticipantLookup.ContainsKey(Device) Then
                        Dim oList As List(Of TTParticipant) = _multiParticipantLookup(Device)
                        If oList IsNot Nothing Then
                            If oList.Contains(oPart) Then
                                oList.Remove(oPart)
                                ' A device with no claimants left is removed from the shared
                                ' lookup.
                                If (oList.Count = 0) Then
                                    _multiParticipantLookup.Remove(Device)
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Matching is tried in this order: a device already mapped to one participant; a device
    ''' shared by several participants, resolved by user ID; then a participant found by user ID
    ''' with no assigned device. Otherwise, or with ignoreMatching, a new participant with an
    ''' empty ID is created.
    ''' </summary>
    Public Function AddParticipant(responder As TTResponder, Optional ignoreMatching As Boolean = False) As TTParticipant
        _onThefly = True

        If Not _session Is Nothing AndAlso Not _session._responders.ContainsKey(responder.DeviceID) Then
            _session._responders.Add(responder.DeviceID, responder)
        End If

        'check if the device has already been registered
        If Not ignoreMatching Then
            If _participantDeviceLookup.ContainsKey(responder.DeviceID) Then
                Dim part = _participantDeviceLookup(responder.DeviceID)
                part.SetResponder(responder)
                DisassociateFromAllButAssignedDeviceID(part)
                Return part
            ElseIf _multiParticipantLookup.ContainsKey(responder.DeviceID) AndAlso responder._userData IsNot Nothing Then
                Dim _sameDevList As List(Of TTParticipant) = _multiParticipantLookup(responder.DeviceID)
                For i As Integer = 0 To _sameDevList.Count - 1
                    Dim part = _sameDevList(i)
                    If part.Userinfo = responder._userData.UserId Then
                        'note- this has already been sort of done
                        part.SetResponder(responder)
                        ' The matching user ID settles the shared device: it leaves the shared
                        ' lookup and maps to this participant alone.
                        _multiParticipantLookup.Remove(responder.DeviceID)
                        _participantDeviceLookup.Add(responder.DeviceID, part)
                        DisassociateFromAllButAssignedDeviceID(part)
                        Return part
                    End If
                Next

            ElseIf responder.UserID <> String.Empty AndAlso FindParticipantByUserID(responder.UserID) IsNot Nothing Then
                Dim _usrIDSrcPart = FindParticipantByUserID(responder._userData.UserId)
                ' A user-ID match that already holds a device is not taken over; a new
                ' participant is created instead.
                If _usrIDSrcPart.AssignedDeviceID = String.Empty Then
                    _usrIDSrcPart.SetResponder(responder)
                    _participantDeviceLookup.Add(responder.DeviceID, _usrIDSrcPart)
                    DisassociateFromAllButAssignedDeviceID(_usrIDSrcPart)
                    Return _usrIDSrcPart
                End If
            End If
        End If
        'otherwise create a new participant
        Dim newPart As New TTParticipant(Me)
        ' An empty ID marks the participant as unassigned, so StripUnassignedParticipants
        ' removes it when the list has no session.
        newPart.ID = String.Empty
        _participants.Add(newPart)
        _participantDeviceLookup.Add(responder.DeviceID, newPart)

        newPart.SetResponder(responder, ignoreMatching)
        responder.UpdateParticipantInfo(ignoreMatching)

        ' Raised last, so handlers see the participant with its responder already set.
        RaiseEvent AddedParticipant(newPart)
        Return newPart
    End Function
    Public Function AddParticipant() As TTParticipant
        Dim newPart As New TTParticipant(Me)
        _participants.Add(newPart)
        RaiseEvent AddedParticipant(newPart)
        Return newPart
    End Function
    Public Function InsertParticipant(position As Integer) As TTParticipant
        Dim newPart As New TTParticipant(Me)
        ' position must be from 0 to Count; List.Insert throws otherwise.
        _participants.Insert(position, newPart)
        RaiseEvent AddedParticipant(newPart)
        Return newPart
    End Function

    ''' <summary>
    ''' Known devices are always accepted. New ones are accepted only without a session or when
    ''' the session accepts new devices.
    ''' </summary>
    Public Function CanAddParticipant(deviceID As String) As Boolean
        deviceID = PublicMethods.LTrimZeros(deviceID)
        'check if the device has already been registered
        If _participantDeviceLookup.ContainsKey(deviceID) Then
            Dim oPart = _participantDeviceLookup(deviceID)
            If _session IsNot Nothing Then
                _session.RaiseParticipantInfoChanged(oPart)
            End If
            Return True
        Else
            'otherwise create a new participant
            If _session Is Nothing OrElse _session.AcceptNewDevices Then
                Return True
            Else
                Return False
            End If
        End If
    End Function 'CanAddParticipant

    ''' <summary>
    ''' Needs a session, since both branches call into _session. Returns Nothing when the device
    ''' is new and the session rejects new devices.
    ''' </summary>
    Public Function CheckAddParticipant(ByVal deviceID As String) As TTParticipant
        deviceID = PublicMethods.LTrimZeros(deviceID)
        Dim part As TTParticipant
        'check if the device has already been registered
        If _participantDeviceLookup.ContainsKey(deviceID) Then
            part = _participantDeviceLookup(deviceID)
            _session.RaiseParticipantInfoChanged(part)
            Return _participantDeviceLookup(deviceID)
        Else
            'otherwise create a new participant
            If _session.AcceptNewDevices Then
                part = New TTParticipant(Me)
                part.Devices.Add(deviceID)
                part.AssignDeviceID(deviceID)
                ' A new participant gets a fresh GUID as its ID, so
                ' StripUnassignedParticipants does not treat it as unassigned.
                part.ID = ShowGUID(Guid.NewGuid)
                _participants.Add(part)
                _existingDeviceIDCounts.Add(deviceID, 1)
                RaiseEventParticipantAdded(part)
                _session.RaiseParticipantInfoChanged(part)
                Return part
            End If
        End If
        Return Nothing
    End Function 'CheckAddParticipant

    Friend Sub RaiseEventParticipantAdded(oParticipant As TTParticipant)
        RaiseEvent AddedParticipant(oParticipant)
    End Sub 'RaiseEventParticipantAdded

    Friend Sub RaiseEventParticipantInfoChanged(participant As TTParticipant)
        RaiseEvent ParticipantInfoChanged(participant)
    End Sub 'RaiseEventParticipantInfoChanged

    Public Event RemovedParticipant(participant As TTParticipant)
    Friend Sub RaiseEventRemovedParticipant(participant As TTParticipant)
        RaiseEvent RemovedParticipant(participant)
    End Sub

    ''' <summary>
    ''' Unlike ClearHeaders, this leaves no device ID header. _userIdLookup and
    ''' _existingDeviceIDCounts are kept.
    ''' </summary>
    Public Sub Clear()
        _participants.Clear()
        _participantIDLookup.Clear()
        _participantDeviceLookup.Clear()
        _multiParticipantLookup.Clear()
        _headers.Clear()
    End Sub
#End Region

#End Region

#Region "Demographics"

    ''' <summary>
    ''' Returns true if there are supported demographics (headers with groups) in the list
    ''' </summary>
    ReadOnly Property HasDemographics As Boolean
        Get

            For iLoop As Integer = 0 To _headers.Count - 1
                If _headers(iLoop).Group Then
                    Return True
                End If
            Next


            ' Reached only when no header is a group; without a session there are no
            ' questions to check.
            If _session Is Nothing Then
                Return False
            End If
            For iLoop As Integer = 0 To _session.QuestionCount - 1
                If _session.Question(iLoop).GroupAssignment Then
                    Return True
                End If
            Next
            Return False
        End Get
    End Property
    Private ReadOnly _demographics As New List(Of TTDemographic)
    ''' <summary>
    ''' Rebuilt on every read of Demographics or Demographic. A list returned earlier is the
    ''' same object, so the next read clears and refills it. Header groups are added before
    ''' question groups, so a name match in Demographic finds the header first.
    ''' </summary>
    Private Sub RefreshDemographicData()
        _demographics.Clear()
        'create lists for each simple demographic header (group/sort headers)
        For iLoop As Integer = 0 To _headers.Count - 1
            If _headers(iLoop).Group Then
                _demographics.Add(TTDemographic.MakeDemographic(Participants, _headers(iLoop)))
            End If
        Next
        If (_session IsNot Nothing) Then
            'if we are associated with a session, create lists for each question that shares properties with headers
            '(groupable, group/team name)
            For iLoop As Integer = 0 To _session.QuestionCount - 1
                If (_session.Question(iLoop).GroupAssignment) Then
                    _demographics.Add(TTDemographic.MakeDemographic(Participants, _session.Question(iLoop), True))
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns a list of all of the demographic groupings for this list
    ''' </summary>
    ReadOnly Property Demographics As List(Of TTDemographic)
        Get
            RefreshDemographicData()
            Return _demographics
        End Get
    End Property
    ReadOnly Property Demographic(sName As String) As TTDemographic
        Get
            RefreshDemographicData()
            For iLoop As Integer = 0 To _demographics.Count - 1
                If _demographics(iLoop).Name = sName Then
                    Return _demographics(iLoop)
                End If
            Next
            Return Nothing
        End Get
    End Property
#End Region

End Class

#End Region
