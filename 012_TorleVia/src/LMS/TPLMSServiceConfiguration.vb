' Reads the LMS descriptor list from an XML resource embedded in the calling assembly and hands
' out service adapters for those descriptors. The constructor loads the XML once. The descriptors
' property parses each LMS_Descriptor element into an LMSDescriptor on first access and caches the
' list. getLMSService then turns a descriptor's Service attribute into an adapter instance,
' created by reflection and cached by descriptor Name. Callers normally read descriptors first and
' pass one of them to getLMSService.
Imports System.Xml
Imports TorleVia.LMS.API
Imports TorleVia.LMS.Services

Namespace LMS
Friend Class TPLMSServiceConfiguration
    ''' <summary>
    ''' XPath tag that points to the list of LMS descriptors
    ''' </summary>
    Private Const LMS_SERVICE_DESCRIPTORS_TAG As String = "//LMS_Descriptors"
    ''' <summary>
    ''' XPath tag that points to a LMS Service descriptor
    ''' </summary>
    Private Const LMS_SERVICE_DESCRIPTOR_TAG As String = "//LMS_Descriptor"
    ''' <summary>
    ''' Name tag for LMS descriptor
    ''' </summary>
    Private Const LMS_SERVICE_DESCRIPTOR_NAME_TAG As String = "Name"
    ''' <summary>
    ''' Description tag for LMS descriptor
    ''' </summary>
    Private Const LMS_SERVICE_DESCRIPTOR_DESC_TAG As String = "Description"
    ''' <summary>
    ''' Attribute for descriptor ID tag
    ''' </summary>
    Private Const LMS_SERVICE_DESCRIPTOR_ID_TAG As String = "id"
    ''' <summary>
    ''' Attribute for service tag
    ''' </summary>
    Private Const LMS_SERVICE_DESCRIPTOR_SERVICE_TAG As String = "service"
    ''' <summary>
    ''' Version number tag for LMS descriptor
    ''' </summary>
    Private Const LMS_SERVICE_DESCRIPTOR_VERSION_TAG As String = "Version"
    ''' <summary>
    ''' Web service tag for LMS descriptor
    ''' </summary>
    Private Const LMS_SERVICE_DESCRIPTOR_URL_TAG As String = "URL"
    ''' <summary>
    ''' Flag for whether URL can change
    ''' </summary>
    Private Const LMS_SERVICE_DESCRIPTOR_URL_CHANGE_TAG As String = "@allowChange"
    ''' <summary>
    ''' Tag for language of the LMS
    ''' </summary>
    Private Const LMS_SERVICE_DESCRIPTOR_LANG_TAG As String = "Language"
    ''' <summary>
    ''' Flag for show export preview
    ''' </summary>
    Private Const LMS_SERVICE_DESCRIPTOR_EX_PREVIEW_TAG As String = "ShowExportPreview"

    ''' <summary>
    ''' Stays Nothing until descriptors is first read, so the XML is parsed at most once per
    ''' instance.
    ''' </summary>
    Private mDescriptors As List(Of ILMSDescriptor)
    ''' <summary>
    ''' Adapter cache keyed by descriptor Name, not ID, so two descriptors with the same Name share
    ''' one adapter.
    ''' </summary>
    Private mServices As New Dictionary(Of String, LMSServiceAdapter)
    Private mConfig As XmlDocument

    ''' <summary>
    ''' Initializes a new instance of the <see cref="TPLMSServiceConfiguration" /> class.
    ''' </summary>
    Sub New()
        ' The resource is looked up in the assembly that called this constructor, so the XML must
        ' be embedded there under this exact manifest name, or the load fails.
        If mConfig Is Nothing Then
            mConfig = New XmlDocument()
            Using s As IO.Stream = Reflection.Assembly.GetCallingAssembly.GetManifestResourceStream("TorleVia.lms_properties_torlevia.xml")
                mConfig.Load(s)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Gets the descriptors.
    ''' </summary>
    ''' <value>The descriptors.</value>
    Public ReadOnly Property descriptors() As List(Of ILMSDescriptor)
        Get
            ' Later reads return the same list object, so changes made by callers persist in the
            ' cache.
            If mDescriptors Is Nothing Then
                Dim ID As String
                Dim Version As String
                Dim Service As String
                Dim URL As String
                Dim Name As String
                Dim Description As String
                Dim language As String
                Dim canChangeURL As Boolean
                Dim showPreview As String

                mDescriptors = New List(Of ILMSDescriptor)

                ' This throws if the document has no LMS_Descriptors element. The inner pattern
                ' starts with //, so it matches LMS_Descriptor elements anywhere in the document,
                ' not only children of that element.
                Dim nodes As XmlNodeList = DirectCast(mConfig.SelectSingleNode(LMS_SERVICE_DESCRIPTORS_TAG), XmlElement).SelectNodes(LMS_SERVICE_DESCRIPTOR_TAG)
                For Each descriptor As XmlElement In nodes
                    ' Name, Description and Version are required child elements; a missing one
                    ' makes SelectSingleNode return Nothing and InnerText throw.
                    Name = descriptor.SelectSingleNode(LMS_SERVICE_DESCRIPTOR_NAME_TAG).InnerText
                    Description = descriptor.SelectSingleNode(LMS_SERVICE_DESCRIPTOR_DESC_TAG).InnerText
                    ' A missing id or service attribute yields an empty string, not Nothing.
                    ID = descriptor.GetAttribute(LMS_SERVICE_DESCRIPTOR_ID_TAG)
                    Service = descriptor.GetAttribute(LMS_SERVICE_DESCRIPTOR_SERVICE_TAG)
                    Version = descriptor.SelectSingleNode(LMS_SERVICE_DESCRIPTOR_VERSION_TAG).InnerText

                    ' URL changes are allowed unless an allowChange attribute on the URL element
                    ' says otherwise.
                    canChangeURL = True
                    Dim urlTag As XmlElement = DirectCast(descriptor.SelectSingleNode(LMS_SERVICE_DESCRIPTOR_URL_TAG), XmlElement)
                    If Not urlTag Is Nothing Then
                        URL = urlTag.InnerText
                        Dim changeTag As XmlAttribute = DirectCast(urlTag.SelectSingleNode(LMS_SERVICE_DESCRIPTOR_URL_CHANGE_TAG), XmlAttribute)
                        If Not changeTag Is Nothing Then
                            ' The comparison is exact and case-sensitive: allowChange="true" gives
                            ' True, but "True" or "yes" gives False.
                            canChangeURL = ("true" = changeTag.InnerText)
                        End If
                    Else
                        URL = Nothing
                    End If

                    ' The node is held as Object, so InnerText is resolved at run time.
                    Dim langNode As Object = descriptor.SelectSingleNode(LMS_SERVICE_DESCRIPTOR_LANG_TAG)
                    If Not langNode Is Nothing Then
                        language = langNode.InnerText
                    Else
                        language = Nothing
                    End If

                    Dim expTag As Object = descriptor.SelectSingleNode(LMS_SERVICE_DESCRIPTOR_EX_PREVIEW_TAG)
                    If Not expTag Is Nothing Then
                        ' Same exact match as allowChange. A missing ShowExportPreview element
                        ' defaults to showing the preview, while any value other than "true" hides
                        ' it.
                        If "true".Equals(expTag.innerText) Then
                            showPreview = True
                        Else
                            showPreview = False
                        End If
                    Else
                        showPreview = True
                    End If

                    ' ID, Name, Version, Description and Service come from the XML; URL,
                    ' CanChangeURL, LanguageID and ShowPreview are set afterwards as properties.
                    Dim lms As New LMSDescriptor(ID, Name, Version, Description, Service)
                    lms.URL = URL
                    lms.CanChangeURL = canChangeURL
                    lms.LanguageID = language
                    lms.ShowPreview = showPreview

                    mDescriptors.Add(lms)
                Next
            End If

            Return mDescriptors
        End Get
    End Property

    ''' <summary>
    ''' Gets the LMS service.
    ''' </summary>
    ''' <param name="lms">The LMS descriptor.</param>
    ''' <returns>LMSServiceAdapter.</returns>
    Function getLMSService(ByVal lms As ILMSDescriptor) As LMSServiceAdapter
        Dim service As LMSServiceAdapter = Nothing
        ' A descriptor without a Name cannot be cached, so it gets no adapter.
        If lms Is Nothing OrElse lms.Name Is Nothing Then
            Return Nothing
        End If

        If mServices.ContainsKey(lms.Name) Then
            service = mServices.Item(lms.Name)
        End If

        If service Is Nothing Then
            ' CreateInstance returns Nothing for an unknown type. Any exception here, including a
            ' cast failure, is swallowed and the method returns Nothing.
            Try
                ' The type name is built from the descriptor's service attribute, e.g.
                ' service="XService" gives "AnswerKey.XService". It is looked up in this assembly,
                ' not in the assembly that supplied the XML.
                service = Reflection.Assembly.GetExecutingAssembly().CreateInstance("AnswerKey." + lms.Service)

                ' Failed lookups are not cached, so each later call for that Name tries the
                ' reflection lookup again.
                If Not service Is Nothing Then
                    mServices.Add(lms.Name, service)
                End If
            Catch ex As Exception

            End Try
        End If

        Return service
    End Function

End Class
End Namespace
