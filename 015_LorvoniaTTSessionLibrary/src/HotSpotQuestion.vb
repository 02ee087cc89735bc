' Hot-spot questions: a respondent clicks a point on an image, and the point is scored by which
' rectangular area it lands in. HotSpotQuestion owns a list of HotSpotGroup areas, each holding
' HotSpotRectangle shapes, and saves and loads them as nested XML elements through the XMLMethods
' helpers. Responses arrive as coordinates or text. InternalScore finds the matching group, stores
' it on the response and sets its points, and GetResults later reads that stored group to bucket
' responses for display. Image files are kept under the session working directory, and all
' instances share a one-entry cache of the last loaded image.
Imports System.IO, System.Xml
Imports System.Text
Imports System.Drawing
Imports System.Drawing.Imaging

''' <summary>
''' A named set of shapes that scores the same way. A point falling in any of its shapes counts as a
''' hit on the group.
''' </summary>
Public Class HotSpotGroup
    Public Name As String = Nothing
    ''' <summary>
    ''' Decides the fallback points and the result bucket when Value is not set.
    ''' </summary>
    Public ValueType As TTValueType = TTValueType.Correct
    ''' <summary>
    ''' When set, this overrides the question's Correct/Incorrect points for hits on the group, both
    ''' in MaxPoints and in InternalScore.
    ''' </summary>
    Public Value As Double? = Nothing
    Private _shapes As New List(Of HotSpotShape)
    ''' <summary>
    ''' A new GUID per instance that is never written to XML, so it changes on every load. It only
    ''' serves as a dictionary key for result buckets within one GetResults call.
    ''' </summary>
    Friend identifier As String = Guid.NewGuid().ToString()

    Public ReadOnly Property Label() As String
        Get
            ' An unnamed group is labelled by its value type. Any type other than Correct, NoValue
            ' included, shows the Incorrect text.
            If String.IsNullOrEmpty(Me.Name) Then
                If ValueType = TTValueType.Correct Then Return My.Resources.Localization.Correct
                Return My.Resources.Localization.Incorrect
            Else
                Return Me.Name
            End If
        End Get
    End Property

    Public ReadOnly Property Shapes() As List(Of HotSpotShape)
        Get
            ' The live list is returned, so callers add and remove shapes on it directly.
            Return _shapes
        End Get
    End Property

    Public Function ContainsPoint(ByVal point As PointF) As Boolean
        For Each s As HotSpotShape In Shapes
            If s.ContainsPoint(point) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Expects the reader on a group start element and leaves it after the matching end element.
    ''' Errors are swallowed, so a malformed group keeps whatever was read before the failure.
    ''' </summary>
    Public Sub Load(ByVal srData As XmlReader)
        Try
            ' A self-closing group has no children, so the reader is only advanced and the current
            ' shapes are kept.
            If (srData.IsEmptyElement) Then
                srData.Read()
                Return
            End If

            srData.Read()

            ' Clearing here means a reload replaces the shapes rather than appending to them.
            _shapes.Clear()

            Do While Not (srData.NodeType = XmlNodeType.EndElement AndAlso srData.Name = "group")
                Select Case srData.Name
                    Case "shapes"
                        srData.Read()
                        Do
                            ' The check sits at the loop top, so an empty shapes element exits at
                            ' once.
                            If srData.NodeType = XmlNodeType.EndElement AndAlso srData.Name = "shapes" Then Exit Do

                            Select Case srData.Name
                                Case "rectangle"
                                    Dim ho As New HotSpotRectangle
                                    ho.Load(srData)
                                    _shapes.Add(ho)
                                Case Else
                                    ' Only rectangles are understood. Any other shape element is
                                    ' skipped so the reader stays in step.
                                    XMLMethods.DestroyUnknownNode(srData)
                            End Select
                            XMLMethods.EatWhiteSpace(srData)
                        Loop
                        ' Consumes the closing shapes tag.
                        srData.Read()
                    Case "name"
                        Me.Name = XMLMethods.ReadXMLString(srData)
                    Case "value"
                        Me.Value = XMLMethods.ReadXMLDouble(srData)
                    Case "valuetype"
                        ValueType = CType(XMLMethods.ReadXMLInteger(srData), TTValueType)
                    Case Else
                        XMLMethods.DestroyUnknownNode(srData)
                End Select
                XMLMethods.EatWhiteSpace(srData)
            Loop
            ' Consumes the closing group tag, which HotSpotQuestion.Load relies on.
            srData.Read()
        Catch ex As Exception
        End Try
    End Sub

    Public Sub Save(ByRef xWriter As XmlWriter)
        ' A group without shapes is dropped from the output entirely, together with its name and
        ' value.
        If _shapes.Count > 0 Then
            xWriter.WriteStartElement("group")
            XMLMethods.SimpleNode(xWriter, "name", Name)
            XMLMethods.SimpleNode(xWriter, "valuetype", CInt(ValueType))
            ' The value node is written only when set, so a reload leaves Value as Nothing and the
            ' fallback scoring still applies.
            If Value.HasValue Then XMLMethods.SimpleNode(xWriter, "value", Value.Value)
            xWriter.WriteStartElement("shapes")
            For Each sh As HotSpotShape In _shapes
                sh.Save(xWriter)
            Next
            xWriter.WriteEndElement() 'shapes
            xWriter.WriteEndElement() 'group
        End If
    End Sub
End Class

''' <summary>
''' Axis-aligned rectangle shape. It is stored as location plus size but serialized as
''' left/top/right/bottom edges.
''' </summary>
Public Class HotSpotRectangle
    Implements HotSpotShape
    Public rectangle As New RectangleF

    Public Sub New()

    End Sub

    Public Sub New(ByVal source As RectangleF)
        rectangle = source
    End Sub

    Public Sub New(ByVal left As Single, ByVal top As Single, ByVal right As Single, ByVal bottom As Single)
        ' Edges are converted to a size. For example, left 10, top 20, right 50, bottom 80 gives
        ' width 40 and height 60.
        rectangle = New RectangleF(left, top, right - left, bottom - top)
    End Sub

    Public Function ContainsPoint(ByVal point As PointF) As Boolean Implements HotSpotShape.ContainsPoint
        ' RectangleF.Contains includes the left and top edges but excludes the right and bottom
        ' ones. With the rectangle above, (10,20) is inside and (50,20) is not.
        Return rectangle.Contains(point)
    End Function

    ''' <summary>
    ''' Reads the four edge attributes from the current element. Width and height are derived after
    ''' Location is set, so they use the parsed left and top.
    ''' </summary>
    Public Sub Load(ByVal srData As XmlReader) Implements HotSpotShape.Load
        Try
            rectangle.Location = New PointF(HotSpotResponse.ParseCoordinate(srData.GetAttribute("left")), HotSpotResponse.ParseCoordinate(srData.GetAttribute("top")))
            rectangle.Width = HotSpotResponse.ParseCoordinate(srData.GetAttribute("right")) - rectangle.Left
            rectangle.Height = HotSpotResponse.ParseCoordinate(srData.GetAttribute("bottom")) - rectangle.Top
        Catch ex As Exception
        End Try
        ' Runs even when parsing fails, so the caller's loop always moves past the rectangle
        ' element.
        srData.Read()
    End Sub

    Public Sub Save(ByRef xWriter As XmlWriter) Implements HotSpotShape.Save
        xWriter.WriteStartElement("rectangle")
        xWriter.WriteAttributeString("left", CStr(rectangle.Left))
        xWriter.WriteAttributeString("top", CStr(rectangle.Top))
        xWriter.WriteAttributeString("right", CStr(rectangle.Right))
        xWriter.WriteAttributeString("bottom", CStr(rectangle.Bottom))
        xWriter.WriteEndElement() 'Rectangle
    End Sub

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If TypeOf obj Is HotSpotRectangle Then
            ' Two rectangles are equal when their coordinates match exactly. Any other type falls
            ' back to reference equality.
            Return rectangle.Equals(CType(obj, HotSpotRectangle).rectangle)
        Else
            Return MyBase.Equals(obj)
        End If
    End Function
End Class

Public Class HotSpotQuestion
    Inherits TTQuestion

    ''' <summary>
    ''' Groups in evaluation order. InternalScore depends on this order when areas overlap.
    ''' </summary>
    Private _areas As New List(Of HotSpotGroup)

    Private _image As String
    ''' <summary>
    ''' Dimensions of the stored image. They are written as XML attributes and used to build a blank
    ''' placeholder when the file is missing.
    ''' </summary>
    Private imageHeight As Integer
    Private imageWidth As Integer

    ''' <summary>
    ''' Shared and publicly writable, so changing these limits affects every question.
    ''' </summary>
    Public Shared MAX_HOTSPOT_IMAGE_SIZE As Integer = 1048576
    Public Shared MAX_HOTSPOT_WIDTH As Integer = 1280
    Public Shared MAX_HOTSPOT_HEIGHT As Integer = 720
    ''' <summary>
    ''' Open-file dialog filter in the "description|patterns" form.
    ''' </summary>
    Public Shared IMAGE_FILTER As String = My.Resources.Localization.ImageFiles & " (*.bmp;*.jpg;*.gif;*.png;*.jpeg)|*.bmp;*.jpg;*.gif;*.png;*.jpeg"

    ''' <summary>
    ''' The highest single-group award, never below zero. Example: group values 3 and -1, plus an
    ''' unvalued Correct group with ScoringInfo.Correct = 2, give 3. Unvalued groups that are not
    ''' Correct contribute nothing.
    ''' </summary>
    Public Overrides ReadOnly Property MaxPoints As Double
        Get
            Dim m = 0.0
            If _areas.Count > 0 Then
                For Each a In _areas
                    If a.Value.HasValue Then
                        m = IIf(a.Value.GetValueOrDefault > m, a.Value.GetValueOrDefault, m)
                    ElseIf a.ValueType = TTValueType.Correct Then
                        ' Both question-level amounts are considered for an unvalued Correct
                        ' group.
                        m = IIf(ScoringInfo.Correct > m, ScoringInfo.Correct, m)
                        m = IIf(ScoringInfo.Incorrect > m, ScoringInfo.Incorrect, m)
                    End If
                Next
            End If
            Return m
        End Get
    End Property

    ''' <summary>
    ''' Records a click as "x|y" text in the entry log. The numeric X/Y on the response object are
    ''' what scoring reads.
    ''' </summary>
    Public Function AddPointResponse(ByVal deviceId As String, ByVal x As Single, ByVal y As Single, timeStamp As DateTime) As TTResponse
        Asked = True
        ' The device id goes through PublicMethods.LTrimZeros before any lookup, so the same key
        ' is used in _responses, the entry log and the responder table.
        deviceId = PublicMethods.LTrimZeros(deviceId)

        Dim response As String = CStr(x) + "|" + CStr(y)
        ' A repeat click from the same device updates the existing response in place rather than
        ' adding a second one.
        If _responses.ContainsKey(deviceId) Then
            AddResponseEntry(deviceId, response, timeStamp)
            If response <> String.Empty Then
                Dim R As HotSpotResponse = _responses(deviceId)
                R.X = x
                R.Y = y
                R.Time = timeStamp
                Return R
            Else
                Return _responses(deviceId)
            End If
        Else
            If Not String.IsNullOrEmpty(response) Then
                Dim R As HotSpotResponse
                AddResponseEntry(deviceId, response, timeStamp)
                If Not Parent._responders.ContainsKey(deviceId) Then
                    AddResponder(deviceId)
                End If
                ' New responses are built through GetNewResponseObject so the cast to
                ' HotSpotResponse holds.
                R = GetNewResponseObject()
                R.Responder = AddResponder(deviceId)
                R.Question = Me
                R.X = x
                R.Y = y
                ' The responder's own map is keyed by question key. A stale entry for this
                ' question is replaced rather than added again, which would throw.
                If R.Responder._responses.ContainsKey(Me.Key) Then
                    R.Responder._responses(Me.Key) = R
                Else
                    R.Responder._responses.Add(Me.Key, R)
                End If
                R.Time = timeStamp
                _responses.Add(deviceId, R)
                Return R
            Else
                Return Nothing
            End If
        End If
    End Function

    ''' <summary>
    ''' Text counterpart of AddPointResponse. An empty text from a known device is still logged but
    ''' leaves the response unchanged, and an empty text from a new device returns Nothing without
    ''' logging.
    ''' </summary>
    Public Overrides Function AddResponse(deviceID As String, response As String, timeStamp As DateTime) As TTResponse
        Asked = True
        deviceID = PublicMethods.LTrimZeros(deviceID)
        If _responses.ContainsKey(deviceID) Then
            AddResponseEntry(deviceID, response, timeStamp)
            If response <> String.Empty Then
                Dim eR = _responses(deviceID)
                eR.Response = response
                eR.Time = timeStamp
                Return eR
            Else
                Return _responses(deviceID)
            End If
        Else
            If Not String.IsNullOrEmpty(response) Then
                AddResponseEntry(deviceID, response, timeStamp)
                If Not Parent._responders.ContainsKey(deviceID) Then
                    AddResponder(deviceID)
                End If
                Dim R = GetNewResponseObject()
                R.Responder = AddResponder(deviceID)
                R.Question = Me
                R.Response = Trim(response)
                If R.Responder._responses.ContainsKey(Me.Key) Then
                    R.Responder._responses(Me.Key) = R
                Else
                    R.Responder._responses.Add(Me.Key, R)
                End If
                R.Time = timeStamp
                _responses.Add(deviceID, R)
                Return R
            Else
                Return Nothing
            End If
        End If
    End Function

    Protected Overrides Function GetNewResponseObject() As TTResponse
        Return New HotSpotResponse
    End Function

    Public Overrides ReadOnly Property IsGraded() As Boolean
        Get
            ' Anonymous questions are never graded. Otherwise one Correct group is enough to
            ' grade.
            If Not Anonymous Then
                For Each a In _areas
                    If a.ValueType = TTValueType.Correct Then
                        Return True
                    End If
                Next
            End If
            Return False
        End Get
    End Property

    ''' <summary>
    ''' A path relative to the session working directory, for example under HotSpotImages.
    ''' </summary>
    Public Property Image() As String
        Get
            Return _image
        End Get
        Friend Set(ByVal value As String)
            _image = value
        End Set
    End Property

    Public ReadOnly Property CanLoadHotSpotImage() As Boolean
        Get
            ' A cached image for this question counts even if the file has since disappeared.
            If lastImageQuestion Is Me AndAlso lastImage IsNot Nothing Then Return True
            Dim imagePath = ImageFullPath()
            If imagePath IsNot Nothing AndAlso File.Exists(imagePath) Then Return True
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Resolves the image name against the working directory, or the current directory when that is
    ''' empty. It returns Nothing for an empty name, an unresolvable path, or any result outside
    ''' that root.
    ''' </summary>
    Private Function ImageFullPath() As String
        If String.IsNullOrEmpty(_image) Then Return Nothing
        Try
            Dim baseDir As String = Parent.WorkingDirectory
            Dim root = Path.GetFullPath(If(String.IsNullOrEmpty(baseDir), Directory.GetCurrentDirectory(), baseDir))
            ' The trailing separator keeps the prefix test from accepting a sibling folder. For
            ' example, root C:\work\ rejects C:\work2\a.jpg, while C:\work would accept it.
            If Not root.EndsWith(Path.DirectorySeparatorChar.ToString()) Then root &= Path.DirectorySeparatorChar
            ' A rooted name replaces the root in Path.Combine, and ".." segments are collapsed by
            ' GetFullPath, so the check below applies to the final location.
            Dim full = Path.GetFullPath(Path.Combine(root, _image))
            If Not full.StartsWith(root, StringComparison.OrdinalIgnoreCase) Then Return Nothing
            Return full
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' One image cache shared by all hot-spot questions. lastImageQuestion records which question
    ''' lastImage belongs to.
    ''' </summary>
    Private Shared lastImageQuestion As HotSpotQuestion = Nothing
    Private Shared lastImage As Drawing.Image = Nothing

    Public Function LoadHotSpotImage() As Drawing.Image
        If lastImageQuestion IsNot Me Then
            If Not String.IsNullOrEmpty(_image) Then
                Dim imagePath = ImageFullPath()
                If imagePath IsNot Nothing AndAlso File.Exists(imagePath) Then
                    ' The file bitmap is copied and then disposed so the image file is not held
                    ' open while cached.
                    Using dI As Drawing.Image = New Bitmap(imagePath)
                        lastImage = New Bitmap(dI)
                    End Using
                Else
                    ' A missing file yields a blank bitmap of the stored size, so the click area
                    ' keeps its dimensions.
                    lastImage = New Bitmap(imageWidth, imageHeight)
                End If
                lastImageQuestion = Me
            Else
                lastImage = Nothing
                lastImageQuestion = Nothing
            End If

        End If
        If lastImage Is Nothing Then Return Nothing
        ' Runs on every call. After the first call the orientation tag is gone, so the cached
        ' image is not rotated again.
        Return CompressImage(lastImage)
    End Function

    ''' <summary>
    ''' Applies the EXIF orientation to the pixels, then shrinks images larger than the limits while
    ''' keeping the aspect ratio. Rotation changes the image passed in, and scaling returns the
    ''' result of ScaleImageAndDPI.
    ''' </summary>
    Shared Function CompressImage(image As Drawing.Image) As Drawing.Image
        ' Property id 274 is the EXIF Orientation tag. Values 2 to 8 map to the flips and
        ' rotations below, and 1 or unknown values leave the pixels as they are.
        If Array.IndexOf(image.PropertyIdList, 274) > -1 Then ' EXIF orientation tag
            Dim orientation As Integer = image.GetPropertyItem(274).Value(0)

            Select Case orientation
                Case 2
                    image.RotateFlip(RotateFlipType.RotateNoneFlipX)
                Case 3
                    image.RotateFlip(RotateFlipType.Rotate180FlipNone)
                Case 4
                    image.RotateFlip(RotateFlipType.Rotate180FlipX)
                Case 5
                    image.RotateFlip(RotateFlipType.Rotate90FlipX)
                Case 6
                    image.RotateFlip(RotateFlipType.Rotate90FlipNone)
                Case 7
                    image.RotateFlip(RotateFlipType.Rotate270FlipX)
                Case 8
                    image.RotateFlip(RotateFlipType.Rotate270FlipNone)
            End Select
            ' Removing the tag after rotating stops later viewers or calls from rotating the image
            ' a second time.
            image.RemovePropertyItem(274)
        End If
        If image.Size.Width > MAX_HOTSPOT_WIDTH OrElse image.Size.Height > MAX_HOTSPOT_HEIGHT Then
            Dim wP = MAX_HOTSPOT_WIDTH / image.Size.Width
            Dim hP = MAX_HOTSPOT_HEIGHT / image.Size.Height
            ' The smaller ratio makes both sides fit. For example, 2560x1440 gives 0.5, so
            ' 1280x720, and 1920x720 gives min(0.667, 1), so about 1280x480.
            Dim P = Math.Min(wP, hP)
            image = TurningControls.DrawingCommon.ScaleImageAndDPI(image, New SizeF(CSng(P), CSng(P)))
        End If

        Return image
    End Function

    ''' <summary>
    ''' Stores a new image as an 80-quality JPEG with a fresh GUID name under HotSpotImages, deletes
    ''' the previous file, and makes the compressed image the cached one.
    ''' </summary>
    Public Sub SaveHotSpotImage(ByVal image As Drawing.Image)
        ' The folder is created before the null check, so even a call with Nothing creates it.
        If Not Directory.Exists(Path.Combine(Parent.WorkingDirectory, "HotSpotImages")) Then
            Directory.CreateDirectory(Path.Combine(Parent.WorkingDirectory, "HotSpotImages"))
        End If
        If image Is Nothing Then
            Exit Sub
        End If
        Try
            Dim oldPath = ImageFullPath()
            ' A failed delete is ignored. The new image still gets its own new name, so nothing is
            ' overwritten.
            If oldPath IsNot Nothing AndAlso File.Exists(oldPath) Then
                File.Delete(oldPath)
            End If
        Catch ex As Exception
        End Try
        Dim M As New MemoryStream
        image = CompressImage(image)
        Dim codec As ImageCodecInfo = ImageCodecInfo.GetImageEncoders().FirstOrDefault(Function(x) x.FormatID = ImageFormat.Jpeg.Guid)
        Dim parameters = New EncoderParameters(1)
        parameters.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 80L)
        image.Save(M, codec, parameters)
        ' _image is set before the file is written, so Save and ImageFullPath point at the new
        ' file.
        _image = Path.Combine("HotSpotImages", Guid.NewGuid.ToString & ".jpg")
        Dim F = File.Create(Path.Combine(Parent.WorkingDirectory, _image))
        M.WriteTo(F)
        ' Dimensions come from the compressed image, which is what Save records and what a
        ' missing-file placeholder will use.
        imageHeight = image.Height
        imageWidth = image.Width
        lastImageQuestion = Me
        lastImage = image
        M.Flush()
        M.Close()
        F.Flush()
        F.Close()
    End Sub

    Public Overrides Sub Remove()
        ' After the base removal, the image file is deleted and any failure is ignored.
        MyBase.Remove()
        Try
            Dim imagePath = ImageFullPath()
            If imagePath IsNot Nothing AndAlso File.Exists(imagePath) Then
                File.Delete(imagePath)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Overrides Sub Save(ByRef xWriter As System.Xml.XmlWriter, Optional bQuestionList As Boolean = False)
        xWriter.WriteStartElement("hotspot")
        ' Element order matters here because Load hands every unrecognised child to the base
        ' LoadChild.
        Me.SaveChildren(xWriter, bQuestionList)
        If _files.Count > 0 Then SaveFiles(xWriter, _files)
        If Standards.Count > 0 Then SaveStandards(xWriter)
        XMLMethods.SimpleNode(xWriter, "correctvalue", CStr(_scoringInfo.Correct))
        XMLMethods.SimpleNode(xWriter, "incorrectvalue", CStr(_scoringInfo.Incorrect))
        XMLMethods.ConditionalNode(xWriter, "correctanswerindicator", Me.UseCorrectAnswerIndicator)
        XMLMethods.ConditionalNode(xWriter, "speedscoring", _scoringInfo.SpeedScoring)
        xWriter.WriteStartElement("image")
        ' The image element carries the dimensions as attributes and the relative path as text.
        xWriter.WriteAttributeString("width", CStr(imageWidth))
        xWriter.WriteAttributeString("height", CStr(imageHeight))
        xWriter.WriteString(_image)
        xWriter.WriteEndElement()
        If _areas.Count > 0 Then
            xWriter.WriteStartElement("areas")
            For Each hsl In _areas
                hsl.Save(xWriter)
            Next
            xWriter.WriteEndElement()
        End If
        ' A question-list export keeps structure only. Responses, their history and wagers are
        ' left out.
        If Not bQuestionList Then
            SaveResponses(xWriter)
            SaveResponseHistory(xWriter)
            SaveWager(xWriter)
        End If
        SaveMetadata(xWriter)
        xWriter.WriteEndElement() ' hotspot
    End Sub

    ''' <summary>
    ''' Reads children until the closing hotspot tag. Loaded groups are appended to _areas, not
    ''' replacing it, so this expects a fresh question.
    ''' </summary>
    Public Overrides Sub Load(ByVal srData As System.Xml.XmlReader)
        srData.Read()

        Do Until srData.NodeType = XmlNodeType.EndElement OrElse srData.Name = "hotspot"
            Select Case srData.Name
                Case "image"
                    imageWidth = CInt(srData.GetAttribute("width"))
                    imageHeight = CInt(srData.GetAttribute("height"))
                    ' ReadElementContentAsString also moves the reader past the image end tag.
                    _image = srData.ReadElementContentAsString()
                Case "areas"
                    srData.Read()
                    Do
                        ' Exits at once on an empty areas element. The loop condition repeats the
                        ' same test.
                        If (srData.NodeType = XmlNodeType.EndElement AndAlso srData.Name = "areas") Then Exit Do

                        Select Case srData.Name
                            Case "group"
                                Dim area = New HotSpotGroup()
                                area.Load(srData)
                                _areas.Add(area)
                            Case Else
                                XMLMethods.DestroyUnknownNode(srData)
                        End Select
                        XMLMethods.EatWhiteSpace(srData)
                    Loop While Not (srData.NodeType = XmlNodeType.EndElement AndAlso srData.Name = "areas")
                    ' Consumes the closing areas tag.
                    srData.Read()
                Case Else
                    MyBase.LoadChild(srData)
            End Select
            XMLMethods.EatWhiteSpace(srData)
        Loop

        ' Consumes the closing hotspot tag.
        srData.Read() ' Whole Question
    End Sub

    Public Overrides ReadOnly Property TPQuestionType() As TTQuestionType
        Get
            Return TTQuestionType.HotSpot
        End Get
    End Property

    Public Overrides ReadOnly Property BaseQuestionType() As TTQuestionType
        Get
            Return TTQuestionType.HotSpot
        End Get
    End Property


    Public Overrides Function GetResults() As TTResults
        Return GetResults(Nothing)
    End Function

    ''' <summary>
    ''' Buckets responses by the group InternalScore stored on them, so it reflects the last scoring
    ''' pass. Bucket counts add voting weights, while TotalCorrect counts responses.
    ''' </summary>
    Public Overrides Function GetResults(oList As System.Collections.Generic.ICollection(Of TTParticipant)) As TTResults
        Dim oDict As New SortedList(Of String, TTResult)
        Dim r As TTResult
        Dim responses = 0.0
        Dim oResults As New TTResults
        oResults.Title = Text
        For Each resp In GetRestrictedResponseSet(oList)
            Dim HSR = CType(resp, HotSpotResponse)
            ' Clicks outside every area share one bucket under the empty key. It is labelled
            ' Incorrect when the question is graded and Unknown otherwise.
            If HSR.Group Is Nothing Then
                If Not oDict.ContainsKey(String.Empty) Then
                    If Me.IsGraded Then
                        r = New TTResult(My.Resources.Localization.Incorrect, Nothing, 0)
                        r.ValueType = TTValueType.Incorrect
                    Else
                        r = New TTResult(My.Resources.Localization.Unknown, Nothing, 0)
                        r.ValueType = TTValueType.NoValue
                    End If
                    r.Key = String.Empty
                    r.PointResponses = New List(Of PointResponse)
                    oDict.Add(String.Empty, r)
                Else
                    r = oDict.Item(String.Empty)
                End If
            Else
                If Not oDict.ContainsKey(HSR.Group.identifier) Then
                    r = New TTResult(HSR.Group.Label, Nothing, 0)
                    r.PointResponses = New List(Of PointResponse)
                    r.Key = HSR.Group.identifier
                    oDict.Add(r.Key, r)
                    r.ValueType = HSR.Group.ValueType
                Else
                    r = oDict.Item(HSR.Group.identifier)
                End If
            End If
            ' Each click point is kept so the display can plot it inside its bucket.
            r.PointResponses.Add(HSR.PointResponse)
            r.Count += resp.VotingWeight
            responses += resp.VotingWeight
            If resp.State = TTValueType.Correct Then
                oResults.TotalCorrect += 1
            End If
        Next
        ' SortedList yields buckets in key order, so the empty-key bucket comes first. Correct
        ' buckets are then inserted at index 0 and all others appended.
        For Each r In oDict.Values
            If r.ValueType = TTValueType.Correct Then
                oResults.InsertResult(r.Key, r, 0)
            Else
                oResults.AddResult(r.Key, r)
            End If
        Next
        ' With only one bucket, a zero-count opposite is added, so a Correct-only result also
        ' shows Incorrect and an Incorrect-only one shows Correct. A single NoValue bucket gets no
        ' partner.
        If oResults.Results.Count = 1 Then
            If oResults.Results(0).ValueType = TTValueType.Correct Then
                r = New TTResult(My.Resources.Localization.Incorrect, Nothing, 0)
                r.ValueType = TTValueType.Incorrect
                r.PointResponses = New List(Of PointResponse)
                r.Key = "incorrect"
                oResults.AddResult(r.Key, r)
            ElseIf oResults.Results(0).ValueType = TTValueType.Incorrect Then
                r = New TTResult(My.Resources.Localization.Correct, Nothing, 0)
                r.ValueType = TTValueType.Correct
                r.PointResponses = New List(Of PointResponse)
                r.Key = "correct"
                oResults.InsertResult(r.Key, r, 0)
            End If
        End If
        oResults.Participants = GetParticipantListCount(oList)
        ' Responders and Responses both take the weighted total rounded by CInt, for example 2.5
        ' becomes 2.
        oResults.Responders = CInt(responses)
        oResults.Responses = CInt(responses)
        Return oResults
    End Function

    ''' <summary>
    ''' Sets the response's group, state and points. Invalid responses keep their current points
    ''' without being re-evaluated.
    ''' </summary>
    Friend Overrides Function InternalScore(ByVal response As TTResponse) As Double
        If response.Invalid Then Return response.Points
        Dim passedCorrect = False
        Dim hR = CType(response, HotSpotResponse)
        ' Cleared first so a point that now misses every area does not keep a group from an
        ' earlier scoring.
        hR.Group = Nothing
        For Each ar In _areas
            ' Records whether any Correct group has been seen so far in list order.
            passedCorrect = passedCorrect OrElse ar.ValueType = TTValueType.Correct
            If ar.ContainsPoint(hR.Point) Then
                hR.State = ar.ValueType
                hR.Group = ar
                ' Save the points for faster display. A group's own value comes first, as in
                ' MaxPoints.
                If ar.Value.HasValue Then
                    ' The matched group's points are stored on the response so results and
                    ' displays need not recompute them. An unvalued NoValue group leaves the
                    ' points as they were.
                    response._points = ar.Value.GetValueOrDefault
                ElseIf ar.ValueType = TTValueType.Correct Then
                    response._points = ScoringInfo.Correct
                ElseIf ar.ValueType = TTValueType.Incorrect Then
                    response._points = ScoringInfo.Incorrect
                End If
            End If

            ' Stops at the first match once a Correct group has been reached. Before that, later
            ' matches overwrite earlier ones. Example: with [A Incorrect, B Correct] and a point
            ' in both, B wins. A point only in A keeps A when B is reached.
            If passedCorrect AndAlso hR.Group IsNot Nothing Then Return response.Points
        Next

        If hR.Group IsNot Nothing Then
            ' A hit when the question has no Correct group is reset to NoValue, but the group's
            ' points are kept.
            response.State = TTValueType.NoValue
        ElseIf passedCorrect Then
            ' A miss on a graded question is Incorrect and earns the question's Incorrect points.
            ' On an ungraded question it earns 0.
            response.State = TTValueType.Incorrect
            response._points = ScoringInfo.Incorrect
        Else
            response.State = TTValueType.NoValue
            response._points = 0
        End If
        Return response.Points
    End Function

    Public Overrides Function GetPresentationHTML(Optional showCorrectAnswer As Boolean = True) As String
        Dim retVal = New StringBuilder
        Parent.BuildHTMLStart(retVal)
        BuildHTMLQuestion(retVal)

        ' Uri turns the checked full path into a file URL for the img source. A name that leaves
        ' the working directory gives an empty source.
        Dim fullPath = ImageFullPath()
        ' An unresolvable or outside name gives an empty source, so no file URL is built for it.
        Dim imagePath As String = If(fullPath Is Nothing, "", New Uri(fullPath).ToString())

        ' The URL is HTML-encoded because it is placed inside a single-quoted attribute.
        retVal.AppendLine("<div><img style='max-width: 100%; max-height: 80%;' src='" & System.Web.HttpUtility.HtmlEncode(imagePath) & "' /></div>")

        Parent.BuildHTMLEnd(retVal)

        Return Parent.ProcessHTMLForFullPath(retVal.ToString())
    End Function

    ''' <summary>
    ''' The live list of groups. Changes to it affect scoring and saving directly.
    ''' </summary>
    Public ReadOnly Property Areas() As List(Of HotSpotGroup)
        Get
            Return _areas
        End Get
    End Property

    Public Sub New(parent As TTSession)
        MyBase.New(parent)
    End Sub
End Class
