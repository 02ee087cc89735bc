' Rewrites HTML text one tag at a time. Each public function scans for "<" and ">" pairs, copies
' the text between tags unchanged, parses each tag into a TagObject (name, attributes, inline
' styles and classes), edits it, and writes it back with TagObject.Write. HtmlCleanUp strips
' editor and positioning attributes, can convert pixel font sizes to rem, and copies images into
' the working folder, either inlining them as base64 data URIs or pointing src at a file URI. The
' two Replace functions swap between a class name and a set of inline style pairs, and
' FindFirstLineHeight reports the first line-height style. HtmlCleanUp reads the shared
' currentSessionPath, so that field has to be set before it is called.
Imports System.Drawing
Imports System.IO

Public Module HTMLUtilities

    ''' <summary>
    ''' Folder prefix that HtmlCleanUp joins directly to an image's src with &amp;, so it needs a
    ''' trailing separator. Images missing from the working folder but present under this prefix are
    ''' copied across.
    ''' </summary>
    Friend currentSessionPath As String

    ''' <summary>
    ''' Draws the image into a new bitmap of the requested size. When a new bitmap is made, the
    ''' source is disposed, so callers keep only the returned reference.
    ''' </summary>
    Private Function ResizeImage(image As Image, newWidth As Integer, newHeight As Integer) As Drawing.Image
        If (image.Width = newWidth OrElse image.Height = newHeight) Then
            Return image
        End If


        Dim resizedImage = New Bitmap(newWidth, newHeight)
        ' Using disposes only the Graphics; the new bitmap outlives the block and belongs to the
        ' caller.
        Using graphics1 = Drawing.Graphics.FromImage(resizedImage)

            graphics1.InterpolationMode = Drawing2D.InterpolationMode.Default
            graphics1.DrawImage(image, 0, 0, newWidth, newHeight)
        End Using

        ' The caller replaces its reference with the result, so the source would otherwise be left
        ' undisposed.
        image.Dispose()

        Return resizedImage
    End Function
    ''' <summary>
    ''' Prefixes each relative image src with workingPath by plain concatenation. If any image is
    ''' over the pixel budget, the rest of the document is still processed and the complete output
    ''' is returned inside an ImageTooLargeException instead of as the result.
    ''' </summary>
    Public Function HtmlCleanUp(ByVal incoming As String, ByVal workingPath As String, ByVal convertToRem As Boolean, ByVal insertImages As Boolean) As String

        ' Static, so every call reuses one builder with a 2 MB starting capacity. It is cleared
        ' below, and each result is taken with ToString before the next call.
        Static output As New System.Text.StringBuilder(2 * 1024 * 1024)

        Dim position As Integer = -1
        Dim findTag As Integer = 0
        Dim imageTooLarge = False
        output.Length = 0



        ' findTag marks the end of the last copied tag. For "a<b>c": position is 1 and "a" is
        ' copied, findTag becomes 4 and "<b>" is parsed, the next search from 4 finds nothing, and
        ' "c" is appended after the loop.
        position = incoming.IndexOf("<", findTag, StringComparison.CurrentCultureIgnoreCase)
        Do While position >= 0
            output.Append(incoming.Substring(findTag, position - findTag))
            ' IndexOf returns -1 when there is no ">", so adding 1 yields 0, which is the value
            ' tested next.
            findTag = incoming.IndexOf(">", position, StringComparison.CurrentCultureIgnoreCase) + 1
            If findTag = 0 Then
                ' No closing ">", so the rest is copied as text after the loop.
                findTag = position
                Exit Do
            End If

            ' The tag text passed in includes both angle brackets.
            Dim tag As New TagObject(incoming.Substring(position, findTag - position))
            ' Remove drops the name from both the attributes and the inline styles, matching
            ' case-insensitively.
            tag.Remove("_mce_src")
            tag.Remove("_mce_style")
            ' FindKeyValue looks only in Styles, so the marker has to be inside the style
            ' attribute; style='examview: keep' leaves display and position in place.
            If tag.FindKeyValue("examview") <> "keep" Then
                tag.Remove("display")
                tag.Remove("position")
            End If

            If convertToRem Then
                ' Only font-size values written in px are changed.
                tag.FixFontSizes()
            End If

            If LCase(tag.Name) = "img" Then
                ' ReadStyle checks attributes and then styles, with a style of the same name
                ' winning. The value keeps the quotes it was written with.
                Dim tempImage As String = Trim(tag.ReadStyle("src"))
                ' Added to every img tag, including one without a src.
                tag.SetStyle("vertical-align", "middle")

                If Not String.IsNullOrEmpty(tempImage) Then

                    ' src keeps the quote it was written with. A quoted value's first character is
                    ' taken as the delimiter, and the path is the text up to its next occurrence, so
                    ' 'images/a.png' gives images/a.png. An unquoted value is the path itself.
                    Dim tempchar As String = tempImage.Substring(0, 1)
                    If tempchar = """" OrElse tempchar = "'" Then
                        Dim tempindex = tempImage.IndexOf(tempchar, 1, StringComparison.CurrentCultureIgnoreCase)
                        tempImage = tempImage.Substring(1, tempindex - 1)
                    End If

                    ' A file is copied only when it is missing from the working folder and present
                    ' in the session folder. CopyFile receives the source, the destination folder
                    ' and the relative name.
                    If (File.Exists(workingPath & tempImage) = False) AndAlso File.Exists(currentSessionPath & tempImage) Then
                        CopyFile(currentSessionPath & tempImage, workingPath, tempImage)
                    End If
                    ' If the file still isn't in the working folder, the tag keeps its original
                    ' src.
                    If File.Exists(workingPath & tempImage) Then
                        If insertImages Then
                            Dim bigImage As Image
                            Dim imageWidth As String = Nothing
                            Dim imageheight As String = Nothing

                            ' The requested sizes are read before removal, because Remove clears
                            ' both the attribute and the style forms.
                            imageWidth = tag.ReadStyle("width")
                            tag.Remove("width")
                            imageheight = tag.ReadStyle("height")
                            tag.Remove("height")

                            'Strip out any width/height specifications and add a max-width to match the image
                            'to the page width.       
                            tag.SetStyle("max-width", "100%")
                            tag.SetStyle("height", "Auto")

                            ' An SVG is inlined from its raw bytes, with no resizing and no pixel
                            ' budget check.
                            If tempImage.EndsWith(".svg", StringComparison.CurrentCultureIgnoreCase) = True Then
                                ' Write emits attribute values verbatim, so the quotes are part of
                                ' the value.
                                tempImage = """data:image/svg+xml;base64," & Convert.ToBase64String(File.ReadAllBytes(workingPath & tempImage)) & """"
                                tag.SetAttribute("src", tempImage)
                            Else

                                'Get the image to perform Aspect Radio resizing and the Max Image Allowance.
                                '============================================================================
                                Dim tempBitmapFile = New FileStream(workingPath & tempImage, FileMode.Open)
                                Try
                                    ' The arguments turn off embedded colour management and data
                                    ' validation. A GDI+ image needs its stream to stay open while
                                    ' it is used, which is why the file stream is closed only
                                    ' after the image is disposed.
                                    bigImage = Bitmap.FromStream(tempBitmapFile, False, False)

                                    ' Keeps the first run of digits plus any percent signs.
                                    ' "120px" gives "120", "50%" gives "50%", and "auto" gives "".
                                    imageWidth = GetNumericValue(imageWidth)
                                    imageheight = GetNumericValue(imageheight)

                                    ' With neither size given, the natural width is used. With
                                    ' only a numeric height, the width is scaled to match it: an
                                    ' 800x600 image with height 300 gives 800*(300/600)=400. The
                                    ' strings are converted to numbers implicitly in this
                                    ' arithmetic.
                                    If String.IsNullOrEmpty(imageWidth) Then
                                        If String.IsNullOrEmpty(imageheight) Then
                                            imageWidth = bigImage.Width
                                        Else
                                            ' A percentage height stays as a CSS style for the
                                            ' browser, and the bitmap keeps its natural width.
                                            If (imageheight.EndsWith("%")) Then
                                                tag.SetStyle("height", imageheight)
                                                imageWidth = bigImage.Width

                                            Else
                                                imageWidth = bigImage.Width * (imageheight / bigImage.Height)
                                            End If
                                        End If

                                    Else
                                        ' A percentage width is moved back into the style and the
                                        ' bitmap uses its natural width. A numeric width is used
                                        ' as given.
                                        If (imageWidth.EndsWith("%")) Then
                                            tag.SetStyle("width", imageWidth)
                                            imageWidth = bigImage.Width

                                        End If

                                    End If

                                    ' The missing height follows the aspect ratio: width 400 on an
                                    ' 800x600 image gives 600*(400/800)=300.
                                    If String.IsNullOrEmpty(imageheight) Then
                                        imageheight = bigImage.Height * (imageWidth / bigImage.Width)
                                    Else
                                        If (imageheight.EndsWith("%")) Then
                                            tag.SetStyle("height", imageheight)
                                            imageheight = bigImage.Height

                                        End If
                                    End If

                                    ' Pixel budget on the target area, with a strict comparison:
                                    ' 1600x1200 (1,920,000) passes, while 2000x1250 (exactly
                                    ' 2,500,000) does not.
                                    If (imageWidth * imageheight) < 2500000 Then
                                        'This fixes the Aspect ratio squishing issue.
                                        bigImage = ResizeImage(bigImage, CInt(imageWidth), CInt(imageheight))

                                        Dim bitmapStream As New MemoryStream


                                        ' The match is case-sensitive and only ".jpg" is kept as
                                        ' JPEG. ".JPG", ".jpeg", ".gif" and every other type are
                                        ' re-encoded as PNG.
                                        If tempImage.EndsWith(".jpg") Then
                                            bigImage.Save(bitmapStream, Imaging.ImageFormat.Jpeg)
                                            bitmapStream.Flush()
                                            ' GetBuffer returns the whole internal array, which
                                            ' can be longer than the data written, so the count is
                                            ' limited to Length.
                                            tempImage = """data:image/jpg;base64," & Convert.ToBase64String(bitmapStream.GetBuffer, 0, bitmapStream.Length) & """"
                                        Else
                                            bigImage.Save(bitmapStream, Imaging.ImageFormat.Png)
                                            bitmapStream.Flush()
                                            tempImage = """data:image/png;base64," & Convert.ToBase64String(bitmapStream.GetBuffer, 0, bitmapStream.Length) & """"

                                        End If

                                        bitmapStream.Close()
                                        bitmapStream.Dispose()

                                        tag.SetAttribute("src", tempImage)
                                        bigImage.Dispose()
                                        tempBitmapFile.Close()
                                        tempBitmapFile.Dispose()
                                    Else
                                        ' Processing carries on so that every tag is still
                                        ' written. The flag makes the function throw once the
                                        ' whole document is done.
                                        tempImage = """errorimage.png"""
                                        bigImage.Dispose()
                                        tempBitmapFile.Close()
                                        tempBitmapFile.Dispose()
                                        imageTooLarge = True

                                    End If
                                Finally
                                    ' Runs even if decoding throws. Disposing a FileStream again
                                    ' after Close has no further effect.
                                    tempBitmapFile.Dispose()
                                End Try
                            End If
                        Else
                            ' When images aren't inlined, src becomes an absolute file URI.
                            ' workingPath has to be an absolute path here, or the Uri constructor
                            ' throws UriFormatException.
                            Dim tempURI = New Uri(workingPath & tempImage)
                            tempImage = """" & tempURI.AbsoluteUri & """"
                            tag.SetAttribute("src", tempImage)
                        End If


                    End If
                End If
            End If

            ' Every tag is rewritten, changed or not. Its text is regenerated by Write, not copied
            ' from the input.
            tag.Write(output)
            tag.Dispose()
            position = incoming.IndexOf("<", findTag, StringComparison.CurrentCultureIgnoreCase)
        Loop
        ' Appends the text after the last tag, or everything from an unclosed "<" onwards.
        output.Append(incoming.Substring(findTag))
        If imageTooLarge Then
            ' The rewritten HTML travels with the exception, so the caller can still use it.
            Throw New ImageTooLargeException(output.ToString())
        End If
        Return output.ToString()

    End Function

    ''' <summary>
    ''' Each key is a class name, and its list holds style name and value pairs. When a tag has
    ''' every pair with an exactly equal value, those styles are removed and the class is added.
    ''' Keys are tried in SortedList order, so an earlier class that consumes a style blocks a later
    ''' one that needs it. A key with an empty list matches every tag.
    ''' </summary>
    Public Function ReplaceStylesWithClasses(ByVal source As String, ByVal classReplacements As SortedList(Of String, List(Of KeyValuePair(Of String, String)))) As String
        Static output As New System.Text.StringBuilder(2 * 1024 * 1024)
        Dim position As Integer = -1
        Dim findTag As Integer = 0
        Dim imageTooLarge = False
        output.Length = 0

        position = source.IndexOf("<", findTag, StringComparison.CurrentCultureIgnoreCase)
        Do While position >= 0
            output.Append(source.Substring(findTag, position - findTag))
            findTag = source.IndexOf(">", position, StringComparison.CurrentCultureIgnoreCase) + 1
            If findTag = 0 Then
                findTag = position
                Exit Do
            End If

            Dim tag As New TagObject(source.Substring(position, findTag - position))
            For Each key In classReplacements.Keys
                Dim found = True

                For Each style In classReplacements(key)
                    ' Lookups in Styles are case-sensitive on the name, and values are compared
                    ' exactly after the parser's trimming.
                    If tag.Styles.ContainsKey(style.Key) = False OrElse tag.Styles(style.Key) <> style.Value Then
                        found = False
                        Exit For
                    End If
                Next
                If found Then
                    For Each style In classReplacements(key)
                        tag.Styles.Remove(style.Key)
                    Next
                    ' With "bold" mapped to [font-weight: bold], style='font-weight: bold; color:
                    ' red' is written as style='color: red;' class='bold'.
                    tag.AddClass(key)
                End If
            Next
            tag.Write(output)
            tag.Dispose()
            position = source.IndexOf("<", findTag, StringComparison.CurrentCultureIgnoreCase)
        Loop
        output.Append(source.Substring(findTag))
        If imageTooLarge Then
            Throw New ImageTooLargeException(output.ToString())
        End If
        Return output.ToString()
    End Function
    ''' <summary>
    ''' Reverses ReplaceStylesWithClasses. Each listed class found on a tag is removed and its style
    ''' pairs are added inline. Class names are matched case-sensitively.
    ''' </summary>
    Public Function ReplaceClassesWithStyles(ByVal source As String, ByVal classReplacements As SortedList(Of String, List(Of KeyValuePair(Of String, String)))) As String
        Static output As New System.Text.StringBuilder(2 * 1024 * 1024)
        Dim position As Integer = -1
        Dim findTag As Integer = 0
        Dim imageTooLarge = False
        output.Length = 0

        position = source.IndexOf("<", findTag, StringComparison.CurrentCultureIgnoreCase)
        Do While position >= 0
            output.Append(source.Substring(findTag, position - findTag))
            findTag = source.IndexOf(">", position, StringComparison.CurrentCultureIgnoreCase) + 1
            If findTag = 0 Then
                findTag = position
                Exit Do
            End If

            Dim tag As New TagObject(source.Substring(position, findTag - position))
            For Each key In classReplacements.Keys
                If tag.HasClass(key) Then
                    tag.RemoveClass(key)

                    For Each style In classReplacements(key)
                        ' An inline style of the same name is kept, as it takes precedence over the class.
                        If Not tag.Styles.ContainsKey(style.Key) Then tag.Styles.Add(style.Key, style.Value)
                    Next
                End If
            Next
            tag.Write(output)
            tag.Dispose()
            position = source.IndexOf("<", findTag, StringComparison.CurrentCultureIgnoreCase)
        Loop
        output.Append(source.Substring(findTag))
        If imageTooLarge Then
            Throw New ImageTooLargeException(output.ToString())
        End If
        Return output.ToString()
    End Function
    ''' <summary>
    ''' Returns the first match of digits followed by any percent signs. Decimals are cut at the
    ''' point, so "12.5px" gives "12". Input with no digits gives "", and Nothing or "" is returned
    ''' unchanged.
    ''' </summary>
    Private Function GetNumericValue(value As String) As String
        If Not String.IsNullOrEmpty(value) Then
            Dim inetMatch As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(value, "\d+%*")
            Return inetMatch.Value

        Else
            Return value
        End If
    End Function

    ''' <summary>
    ''' Returns the line-height style of the first tag in document order that has one. It returns
    ''' Nothing when no tag has one or when the scan reaches an unclosed "&lt;".
    ''' </summary>
    Public Function FindFirstLineHeight(source As String) As String
        Static output As New System.Text.StringBuilder(2 * 1024 * 1024)
        Dim position As Integer = -1
        Dim findTag As Integer = 0
        output.Length = 0

        position = source.IndexOf("<", findTag, StringComparison.CurrentCultureIgnoreCase)
        Do While position >= 0
            output.Append(source.Substring(findTag, position - findTag))
            findTag = source.IndexOf(">", position, StringComparison.CurrentCultureIgnoreCase) + 1
            If findTag = 0 Then
                findTag = position
                Exit Do
            End If

            Dim tag As New TagObject(source.Substring(position, findTag - position))
            If tag.Styles.ContainsKey("line-height") Then
                Return tag.Styles("line-height")
            End If
            position = source.IndexOf("<", findTag, StringComparison.CurrentCultureIgnoreCase)
        Loop
        Return Nothing
    End Function

    ''' <summary>
    ''' Parsed form of one tag. Properties holds attribute values as written, quotes included.
    ''' Styles and Classes are split out of the style and class attributes. Write rebuilds the tag
    ''' text from these three collections.
    ''' </summary>
    Private Class TagObject
        Public Name As String
        Public Properties As Dictionary(Of String, String) = New Dictionary(Of String, String)
        Public Styles As Dictionary(Of String, String) = New Dictionary(Of String, String)
        Public Classes As List(Of String) = New List(Of String)
        ''' <summary>
        ''' Set when the tag text contains "/&gt;", which makes Write end the tag with " /&gt;".
        ''' </summary>
        Public EndTag As Boolean = False

        ''' <summary>
        ''' A state machine walks from index 1, just past "&lt;", with position marking where the
        ''' current token starts. For &lt;img src="a.png" alt=x&gt;, the space ends the name "img".
        ''' "=" ends the name src, the quote switches to QUOTE_PROPERTY_VALUE, and the closing quote
        ''' gives "a.png" with its quotes. Then x is ended by "&gt;". An attribute without a value
        ''' never gets a propName, so it is dropped.
        ''' </summary>
        Public Sub New(html As String)
            Dim current As Integer = 0
            Dim position As Integer = 1
            Dim propName As String = Nothing
            Dim propValue As String = Nothing
            Dim stage As ReadStage = ReadStage.TAG_NAME
            Dim foundPropsList As Boolean = False

            ' The last index checked is the closing ">", which ends an unquoted value or a bare
            ' name such as "</p>", read as "/p".
            For current = 1 To html.Length - 1
                If Char.IsWhiteSpace(html.Chars(current)) AndAlso stage = ReadStage.TAG_NAME Then
                    Name = Trim(html.Substring(position, current - position))
                    stage = ReadStage.NONE
                ElseIf html.Chars(current) = "'" AndAlso stage = ReadStage.SINGLE_QUOTE_PROPERTY_VALUE Then
                    ' The length includes the closing quote, so the stored value keeps both quote
                    ' characters.
                    propValue = Trim(html.Substring(position, current - position + 1))
                    stage = ReadStage.NONE
                    foundPropsList = False
                ElseIf html.Chars(current) = """" AndAlso stage = ReadStage.QUOTE_PROPERTY_VALUE Then
                    propValue = Trim(html.Substring(position, current - position + 1))
                    stage = ReadStage.NONE
                    foundPropsList = False
                ElseIf Char.IsWhiteSpace(html.Chars(current)) AndAlso stage = ReadStage.PLAIN_PROPERTY_VALUE Then
                    propValue = Trim(html.Substring(position, current - position))
                    stage = ReadStage.NONE
                    ' foundPropsList marks an unquoted value, so the class split below doesn't
                    ' strip delimiter characters.
                    foundPropsList = True
                ElseIf (html.Chars(current) = "="c AndAlso stage = ReadStage.PROPERTY_NAME) Then
                    propName = Trim(html.Substring(position, current - position))
                    stage = ReadStage.PLAIN_PROPERTY_VALUE
                    position = current + 1
                ElseIf stage = ReadStage.PROPERTY_NAME AndAlso Char.IsWhiteSpace(html.Chars(current - 1)) AndAlso Not Char.IsWhiteSpace(html.Chars(current)) Then
                    ' A name after whitespace replaces a preceding valueless attribute.
                    position = current
                ElseIf stage = ReadStage.PLAIN_PROPERTY_VALUE AndAlso html.Chars(current) = "'" Then
                    stage = ReadStage.SINGLE_QUOTE_PROPERTY_VALUE
                ElseIf stage = ReadStage.PLAIN_PROPERTY_VALUE AndAlso html.Chars(current) = """" Then
                    stage = ReadStage.QUOTE_PROPERTY_VALUE
                ElseIf stage = ReadStage.NONE AndAlso Not Char.IsWhiteSpace(html.Chars(current)) Then
                    stage = ReadStage.PROPERTY_NAME
                    position = current
                ElseIf html.Chars(current) = ">"c AndAlso stage = ReadStage.PLAIN_PROPERTY_VALUE Then
                    propValue = Trim(html.Substring(position, current - position))
                    stage = ReadStage.NONE
                    foundPropsList = True
                ElseIf html.Chars(current) = ">"c AndAlso stage = ReadStage.TAG_NAME Then
                    Name = Trim(html.Substring(position, current - position))
                    stage = ReadStage.NONE
                End If


                ' A pair is recorded as soon as both its parts are known. Both are reset at the
                ' end so the next attribute starts empty.
                If Not String.IsNullOrEmpty(propName) AndAlso Not String.IsNullOrEmpty(propValue) Then
                    propName = Trim(propName)
                    propValue = Trim(propValue)

                    'properties not always reliable!
                    If Not Properties.ContainsKey(propName) Then
                        Properties.Add(propName, propValue)
                    End If
                    ' Style and class parsing runs for every occurrence of the attribute, even
                    ' when a duplicate was not added to Properties, so repeated style attributes
                    ' merge.
                    If LCase(propName) = "style" AndAlso Trim(propValue).Length > 0 Then
                        Try
                            ' Entity quotes become real ones, so font-family: &quot;Arial&quot; is
                            ' stored as "Arial". Write later turns any ' in a value into ".
                            propValue = propValue.Replace("&quot;", """")
                            ' The first and last characters, the quotes, are dropped before
                            ' splitting on ";".
                            For Each attributes In Split(propValue.Substring(1, propValue.Length - 2), ";")
                                If Trim(attributes).Length > 0 Then
                                    Dim attrib = attributes.Split(New Char() {":"c}, 2)
                                    ' All the text after the first colon becomes the value. A
                                    ' repeated property keeps its last value, and a declaration
                                    ' without a colon is skipped.
                                    If attrib.Length > 1 Then Styles(Trim(attrib(0))) = Trim(attrib(1))
                                End If
                            Next
                        Catch ex As Exception
                        End Try

                    ElseIf LCase(propName) = "class" AndAlso Trim(propValue).Length > 0 Then
                        Try
                            propValue = propValue.Replace("&quot;", """")
                            Dim classNames() As String
                            If (foundPropsList) Then
                                ' Splitting on single spaces means two adjacent spaces produce an
                                ' empty class name.
                                classNames = Split(propValue.Substring(0, propValue.Length), " ")
                            Else
                                classNames = Split(propValue.Substring(1, propValue.Length - 2), " ")

                            End If
                            For Each className In classNames
                                ' Repeated class names are kept here; only AddClass checks for
                                ' duplicates.
                                Classes.Add(className)
                            Next
                        Catch ex As Exception
                        End Try
                    End If
                    propName = Nothing
                    propValue = Nothing
                End If
            Next
            ' Any "/>" in the tag counts, including one inside an attribute value.
            If html.Contains("/>") Then EndTag = True

        End Sub
        ''' <summary>
        ''' States of the constructor's scan. NONE means it is between tokens and waiting for the
        ''' next attribute name.
        ''' </summary>
        Private Enum ReadStage
            NONE = 0
            TAG_NAME = 1
            PROPERTY_NAME = 2
            PLAIN_PROPERTY_VALUE = 3
            QUOTE_PROPERTY_VALUE = 4
            SINGLE_QUOTE_PROPERTY_VALUE = 5
        End Enum
        ''' <summary>
        ''' Returns the key as stored, not as asked for, so that it can index the case-sensitive
        ''' dictionary. Returns Nothing when there is no case-insensitive match.
        ''' </summary>
        Private Function FindKey(name As String, data As Dictionary(Of String, String)) As String
            Dim found As String = Nothing
            Dim foundName As Boolean = False
            For Each key In data.Keys
                found = key
                If String.Compare(found, name, True) = 0 Then
                    foundName = True
                    Exit For
                End If
            Next
            If foundName = False Then found = Nothing
            Return found
        End Function
        ''' <summary>
        ''' Looks only in Styles, never in the attributes, and matches the name case-insensitively.
        ''' </summary>
        Public Function FindKeyValue(name As String) As String
            Dim found As String = Nothing

            For Each key In Styles.Keys
                found = key
                If String.Compare(found, name, True) = 0 Then
                    Return Styles.Item(found)
                End If
            Next
            Return Nothing
        End Function
        ''' <summary>
        ''' Exact, case-sensitive match against the parsed class list.
        ''' </summary>
        Public Function HasClass(className As String) As Boolean
            Return Classes.Contains(className)
        End Function
        Public Sub AddClass(className As String)
            If Classes.Contains(className) = False Then Classes.Add(className)
        End Sub
        Public Sub RemoveClass(className As String)
            If Classes.Contains(className) = True Then Classes.Remove(className)
        End Sub
        ''' <summary>
        ''' Removes the first case-insensitive match from the attributes and from the styles
        ''' independently, so "width" clears both width='100' and a style width.
        ''' </summary>
        Public Sub Remove(name As String)
            Dim actualKey As String = FindKey(name, Properties)
            If actualKey IsNot Nothing Then Properties.Remove(actualKey)
            actualKey = FindKey(name, Styles)
            If actualKey IsNot Nothing Then Styles.Remove(actualKey)
        End Sub
        ''' <summary>
        ''' Converts both a font-size attribute and a font-size style. pos &gt; 0 requires at least
        ''' one character before "px", so a bare "px" is left alone.
        ''' </summary>
        Public Sub FixFontSizes()
            Dim pos As Integer = -1
            Dim value As String

            'Do we have a font-size property?
            Dim key As String = FindKey("font-size", Properties)
            'Yes, so is it expressed in pixels
            If key IsNot Nothing Then
                value = Properties.Item(key)
                pos = value.IndexOf("px", 0, StringComparison.CurrentCultureIgnoreCase)
                If pos > 0 Then
                    value = PixelsToRem(value, pos)
                    Properties.Item(key) = value
                End If
            End If
            'Do we have a font-size style?
            key = FindKey("font-size", Styles)
            'Yes, so is it expressed in pixels
            If key IsNot Nothing Then
                value = Styles.Item(key)
                pos = value.IndexOf("px", 0, StringComparison.CurrentCultureIgnoreCase)
                If pos > 0 Then
                    value = PixelsToRem(value, pos)
                    Styles.Item(key) = value
                End If
            End If
        End Sub

        ''' <summary>
        ''' A pixel size becomes rem at 12px per rem, pos being where "px" starts. "18px" gives "1.5rem", and any
        ''' text after "px" is kept, as in "1.5rem !important". The number is read and written in the invariant
        ''' culture, and a non-numeric prefix throws.
        ''' </summary>
        Private Shared Function PixelsToRem(value As String, pos As Integer) As String
            Return (Double.Parse(value.Substring(0, pos), System.Globalization.CultureInfo.InvariantCulture) / 12).ToString(System.Globalization.CultureInfo.InvariantCulture) & "rem" & value.Substring(pos + 2)
        End Function

        ''' <summary>
        ''' Checks attributes first and then styles, so a style wins. An attribute width='100' with
        ''' style width: 50px gives "50px". Returns Nothing when neither is present.
        ''' </summary>
        Public Function ReadStyle(name As String) As String
            Dim style As String = Nothing
            Dim styleKey As String = Nothing

            styleKey = FindKey(name, Properties)
            If styleKey IsNot Nothing Then
                style = Properties.Item(styleKey)
            End If

            styleKey = FindKey(name, Styles)
            If styleKey IsNot Nothing Then
                style = Styles.Item(styleKey)
            End If

            Return style
        End Function
        ''' <summary>
        ''' The value is stored and written verbatim, so the caller supplies any quotes. An existing
        ''' attribute is updated under its stored casing.
        ''' </summary>
        Public Sub SetAttribute(name As String, ByRef value As String)
            Dim style As String = Nothing
            Dim styleKey As String = Nothing

            styleKey = FindKey(name, Properties)
            If styleKey IsNot Nothing Then
                Properties.Item(styleKey) = value
            Else
                Properties.Add(name, value)
            End If

        End Sub

        ''' <summary>
        ''' Updates an existing style under its stored casing, or adds a new entry that is written
        ''' at the end of the style list.
        ''' </summary>
        Public Sub SetStyle(name As String, value As String)
            Dim style As String = Nothing
            Dim styleKey As String = Nothing

            styleKey = FindKey(name, Styles)
            If styleKey IsNot Nothing Then
                Styles.Item(styleKey) = value
            Else
                Styles.Add(name, value)
            End If
        End Sub
        ''' <summary>
        ''' Attributes are written in insertion order as name=value, with values as stored. The
        ''' style and class attributes are rebuilt at the position of the original and wrapped in
        ''' single quotes. Either one is appended after the others when the tag had none. Each style
        ''' is written as "key: value;".
        ''' </summary>
        Public Sub Write(builder As System.Text.StringBuilder)
            Dim stylesWritten As Boolean = False
            Dim classesWritten As Boolean = False
            builder.Append("<" & Name)
            For Each propName In Properties.Keys
                If LCase(propName) = "style" Then
                    builder.Append(" " & "style='")
                    For Each key In Styles.Keys
                        ' Single quotes inside a value become double quotes so the single-quoted
                        ' style attribute stays intact.
                        builder.Append(key & ": " & Replace(Styles.Item(key), "'", """") & ";")
                    Next
                    builder.Append("'")
                    stylesWritten = True
                ElseIf LCase(propName) = "class" Then
                    builder.Append(" " & "class='")
                    builder.Append(Join(Classes.ToArray, " "))
                    builder.Append("'")
                    classesWritten = True
                Else
                    builder.Append(" " & propName & "=" & Properties.Item(propName))
                End If
            Next
            ' Covers styles added by SetStyle or ConvertToRem handling to a tag that had no style
            ' attribute.
            If stylesWritten = False And Styles.Count > 0 Then
                builder.Append(" " & "style='")
                For Each key In Styles.Keys
                    builder.Append(key & ": " & Replace(Styles.Item(key), "'", """") & ";")
                Next
                builder.Append("'")
                stylesWritten = True
            End If
            If classesWritten = False And Classes.Count > 0 Then
                builder.Append(" " & "class='")
                builder.Append(Join(Classes.ToArray, " "))
                builder.Append("'")
                classesWritten = True
            End If
            ' Self-closing tags are written as " />", whatever spacing the input used.
            If EndTag Then
                builder.Append(" />")
            Else
                builder.Append(">")
            End If
        End Sub

        ''' <summary>
        ''' A plain method, not IDisposable. Properties and Styles are set to Nothing, so the object
        ''' can't be used after this call.
        ''' </summary>
        Public Sub Dispose()
            Name = Nothing
            Properties.Clear()
            Styles.Clear()
            Classes.Clear()
            Properties = Nothing
            Styles = Nothing
        End Sub

    End Class

End Module
''' <summary>
''' Thrown by HtmlCleanUp after the whole document has been processed when an image was over the
''' pixel budget. It carries the rewritten HTML.
''' </summary>
Public Class ImageTooLargeException
    Inherits Exception
    Private _html As String = ""

    Public Sub New(html As String)
        MyBase.New("One or more images could not be opened by DraleZa do to it's potential size.")
        _html = html

    End Sub

    ''' <summary>
    ''' The complete output of the HtmlCleanUp call that threw. Tags for oversized images are
    ''' included.
    ''' </summary>
    Public ReadOnly Property HTML As String
        Get
            Return _html
        End Get
    End Property
End Class
