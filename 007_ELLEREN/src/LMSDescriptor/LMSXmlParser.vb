' Turns an LMS settings XML file into a list of LMS descriptors, one for each run of consecutive
' element or comment nodes that contains a Name element. XmlParseforLMS walks the file with a
' forward-only reader and fills each descriptor from known child elements. Each URL is normalized
' through the LMSHelper passed in, and when the repository has FIPS enabled, entries not marked
' FIPS compliant are dropped.
Imports System.Xml
Imports System.IO

Namespace LMSDescriptor
    Public Class LMSXmlParser

        ''' <summary>
        ''' Parses the XML for LMS.
        ''' </summary>
        ''' <param name="FilePath">The file path.</param>
        ''' <returns>The List of LMS.</returns>
        Public Function XmlParseforLMS(ByVal FilePath As String, ByVal help As Helper.LMSHelper) As ArrayList
            Dim XmlReader As XmlTextReader = New XmlTextReader(FilePath)
            Try
                Dim descriptorobj As LMSDescriptor
                Dim LmsArrayList As ArrayList = New ArrayList
                ' With the resolver set to Nothing, external DTDs and entities referenced by the
                ' file are not fetched.
                XmlReader.XmlResolver = Nothing
                XmlReader.WhitespaceHandling = WhitespaceHandling.None

                ' Each outer pass builds one descriptor. The inner loop runs only while the reader
                ' sits on an element or comment, so an end tag or text node closes the current
                ' descriptor and starts a fresh one.
                While Not XmlReader.EOF
                    descriptorobj = New LMSDescriptor
                    XmlReader.Read()
                    While XmlReader.NodeType = XmlNodeType.Element OrElse XmlReader.NodeType = XmlNodeType.Comment
                        ' Any element carrying attributes overwrites both values, and GetAttribute
                        ' yields Nothing for an attribute that element lacks.
                        If (XmlReader.HasAttributes()) Then
                            descriptorobj.LMSService = XmlReader.GetAttribute("service")
                            descriptorobj.UrlAllowChange = XmlReader.GetAttribute("allowChange")
                        End If

                        ' ReadElementString consumes the whole element and leaves the reader on
                        ' the following node. That is why matched cases use Continue While and
                        ' skip the Read at the bottom.
                        Select Case (XmlReader.Name)
                            Case "Name"
                                descriptorobj.LmsName = XmlReader.ReadElementString("Name")
                                Continue While

                            Case "Description"
                                descriptorobj.LMSDescription = XmlReader.ReadElementString("Description")
                                Continue While

                            Case "URL"
                                descriptorobj.LMSUrl = help.AdjustServerName(XmlReader.ReadElementString("URL"))
                                Continue While

                            Case "Emailing"
                                ' CBool accepts text such as "True" or "false". Any other text
                                ' throws InvalidCastException, which leaves this method after
                                ' Finally closes the reader.
                                descriptorobj.ChkEmailing = CBool(XmlReader.ReadElementString("Emailing"))
                                Continue While

                            Case "Overriding"
                                descriptorobj.ChkOverriding = CBool(XmlReader.ReadElementString("Overriding"))
                                Continue While

                            ' Read only to consume it. Falling through to the Read below would
                            ' land on its text node, end the inner loop and split the remaining
                            ' fields into a separate descriptor.
                            Case "Version"
                                XmlReader.ReadElementString("Version")
                                Continue While

                            Case "ShowExportPreview"
                                XmlReader.ReadElementString("ShowExportPreview")
                                Continue While

                            Case "Language"
                                XmlReader.ReadElementString("Language")
                                Continue While

                            Case "CourseName"
                                descriptorobj.CourseName = XmlReader.ReadElementString("CourseName")
                                Continue While

                            Case "SessionName"
                                descriptorobj.SessionNames = XmlReader.ReadElementString("SessionName")
                                Continue While

                            Case "FIPSCompliant"
                                descriptorobj.FIPSCompliant = CBool(XmlReader.ReadElementString("FIPSCompliant"))
                                Continue While

                        End Select
                        ' Unmatched elements such as container tags, and comments, advance one
                        ' node, so the reader steps down into a container's children.
                        XmlReader.Read()
                    End While
                    ' Passes without a Name, such as those over the root or declaration, are
                    ' discarded.
                    If Not String.IsNullOrEmpty(descriptorobj.LmsName) Then
                        'if FIPS is enabled in repository, skip to add non-FIPS compliant LMS's
                        If Global.Turning.Repository.Repository.FIPSEnabled Then
                            If descriptorobj.FIPSCompliant Then
                                LmsArrayList.Add(descriptorobj)
                            End If
                        Else
                            LmsArrayList.Add(descriptorobj)
                        End If
                    End If
                End While
                Return LmsArrayList
            Finally
                XmlReader.Close()
            End Try
        End Function
    End Class
End Namespace
