Namespace LMSDescriptor
    ''' <summary>
    ''' This is a plain holder filled from several sources, each setting only some of the members.
    ''' LMSXmlParser fills it from lms_properties.xml, GetUserInfo from the saved settings, and
    ''' getsessionsvalue fills only CourseName and SessionNames. Members a source does not set stay
    ''' Nothing or False.
    ''' </summary>
    Public Class LMSDescriptor

        Private m_LmsName As String
        Private m_LMSDescription As String
        Private m_LMSService As String
        Private m_LMSUrl As String
        ''' <summary>
        ''' This is a String, not a Boolean: it holds the raw allowChange attribute text, or Nothing
        ''' when that attribute is absent. Callers have to interpret the text themselves.
        ''' </summary>
        Private m_UrlAllowChange As String
        Private m_UserName As String
        ''' <summary>
        ''' GetUserInfo does not fill this, so a descriptor from saved settings carries no password.
        ''' </summary>
        Private m_Password As String
        Private m_InstitutionName As String
        Private m_ChkRemInfo As Boolean
        Private m_ChkEmailing As Boolean
        Private m_ChkOverriding As Boolean
        Private m_CourseName As String
        ''' <summary>
        ''' Despite the plural name, this holds the text of one SessionName element.
        ''' </summary>
        Private m_SessionNames As String
        Private m_ChkLDAP As Boolean
        ''' <summary>
        ''' This defaults to False. While repository FIPS mode is on, the parser drops every entry
        ''' whose FIPSCompliant element is missing or false.
        ''' </summary>
        Private m_FIPSCompliant As Boolean

        ''' <summary>
        ''' The Lms Name
        ''' </summary>
        ''' <value>The Lms Name.</value>
        ''' <returns>The Lms Name.</returns>
        Public Property LmsName As String
            Get
                Return m_LmsName
            End Get
            Set(value As String)
                m_LmsName = value
            End Set
        End Property

        ''' <summary>
        ''' A short Description for LMS
        ''' </summary>
        ''' <value>The Description for LMS.</value>
        ''' <returns>The Description for LMS.</returns>
        Public Property LMSDescription As String
            Get
                Return m_LMSDescription
            End Get
            Set(value As String)
                m_LMSDescription = value
            End Set
        End Property


        ''' <summary>
        ''' Gets or sets the LMS service (scripting or API based)
        ''' </summary>
        ''' <value>The lms service.</value>
        ''' <returns>The lms service.</returns>
        Public Property LMSService As String
            Get
                Return m_LMSService
            End Get
            Set(value As String)
                m_LMSService = value
            End Set
        End Property


        ''' <summary>
        ''' The base Url for LMS
        ''' </summary>
        ''' <value>The base Url for LMS.</value>
        ''' <returns>The base Url for LMS.</returns>
        Public Property LMSUrl As String
            Get
                ' Values from the parser and from GetUserInfo pass through AdjustServerName, so
                ' they are lower-case, use https unless HTTP calls are allowed, and lose one
                ' trailing slash.
                Return m_LMSUrl
            End Get
            Set(value As String)
                m_LMSUrl = value
            End Set
        End Property


        ''' <summary>
        ''' Indicates whether or not the user is able to alter the URL for the server
        ''' </summary>
        ''' <value>Value indicating if the user can modify the URL</value>
        ''' <returns>False if user cannot modify Url, true if Url is alterable</returns>
        Public Property UrlAllowChange As String
            Get
                Return m_UrlAllowChange
            End Get
            Set(value As String)
                m_UrlAllowChange = value
            End Set
        End Property


        ''' <summary>
        ''' The Login Name for the user
        ''' </summary>
        ''' <value>Login name of the user.</value>
        ''' <returns>login Name of user.</returns>
        Public Property UserName As String
            Get
                Return m_UserName
            End Get
            Set(value As String)
                m_UserName = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the Password.
        ''' </summary>
        ''' <value>The Password.</value>
        ''' <returns>The Password.</returns>
        Public Property Password As String
            Get
                Return m_Password
            End Get
            Set(value As String)
                m_Password = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the Institution Name.
        ''' </summary>
        ''' <value>The Name of the Institution.</value>
        ''' <returns>The Name of the Institution.</returns>
        Public Property InstitutionName As String
            Get
                Return m_InstitutionName
            End Get
            Set(value As String)
                m_InstitutionName = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the Remember Information
        ''' </summary>
        ''' <value>The Remember.</value>
        ''' <returns>The Remember.</returns>
        Public Property ChkRemInfo As Boolean
            Get
                Return m_ChkRemInfo
            End Get
            Set(value As Boolean)
                m_ChkRemInfo = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the Emaling.
        ''' </summary>
        ''' <value>The Emaling.</value>
        ''' <returns>The Emaling.</returns>
        Public Property ChkEmailing As Boolean
            Get
                Return m_ChkEmailing
            End Get
            Set(value As Boolean)
                m_ChkEmailing = value
            End Set
        End Property


        ''' <summary>
        ''' Gets or sets the Overriding.
        ''' </summary>
        ''' <value>The Overriding.</value>
        ''' <returns>The Overriding.</returns>
        Public Property ChkOverriding As Boolean
            Get
                Return m_ChkOverriding
            End Get
            Set(value As Boolean)
                m_ChkOverriding = value
            End Set
        End Property

        ''' <summary>
        ''' The Course Name.
        ''' </summary>
        ''' <value>The Course Name.</value>
        ''' <returns>The Course Name.</returns>
        Public Property CourseName As String
            Get
                Return m_CourseName
            End Get
            Set(value As String)
                m_CourseName = value
            End Set
        End Property

        ''' <summary>
        ''' The Session Names.
        ''' </summary>
        ''' <value>The Session Names.</value>
        ''' <returns>The Session Names.</returns>
        Public Property SessionNames As String
            Get
                Return m_SessionNames
            End Get
            Set(value As String)
                m_SessionNames = value
            End Set
        End Property


        ''' <summary>
        ''' Gets or sets the ChkLDAP.
        ''' </summary>
        ''' <value>The ChkLDAP.</value>
        ''' <returns>The ChkLDAP.</returns>
        Public Property ChkLDAP As Boolean
            Get
                Return m_ChkLDAP
            End Get
            Set(value As Boolean)
                m_ChkLDAP = value
            End Set
        End Property

        Public Property FIPSCompliant As Boolean
            Get
                Return m_FIPSCompliant
            End Get
            Set(value As Boolean)
                m_FIPSCompliant = value
            End Set
        End Property
    End Class
End Namespace
