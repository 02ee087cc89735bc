' Defines the common contract an LMS back end implements, covering login options, SSO pages, token
' and cookie handling, and data retrieval. Every data method takes the LMS descriptor. The
' arguments narrow step by step, from institutions to courses to participants and finally to
' session export.
Imports Lorvonia.TTSessionLibrary
Imports ELLEREN.LMSDescriptor

Namespace LMSServiceAdapter
Public Interface ILMSServiceAdapter

    ReadOnly Property UseSSOLogin() As Boolean
    ReadOnly Property SSOLoginPage() As String
    ReadOnly Property SSOAuthenticatedPage() As String
    ''' <summary>
    ''' The Boolean result reports whether the token was accepted. The rule for acceptance is left
    ''' to each implementation.
    ''' </summary>
    Function SetUserToken(token As String) As Boolean
    Sub AddCookie(cookie As System.Net.Cookie)
    ReadOnly Property UseLorviLorRegistration() As Boolean
    ReadOnly Property UseJsonData() As Boolean
    Function login(lmsType As LMSDescriptor.LMSDescriptor) As Boolean
    Function getInstitutions(lmsType As LMSDescriptor.LMSDescriptor) As List(Of LMS.API.ILMSInstitution)
    Function GetCourse(lmsType As LMSDescriptor.LMSDescriptor, institution As String) As List(Of ILMSCourse)
    ''' <summary>
    ''' Needs both the institution and the course identifiers, unlike GetCourse, which needs only
    ''' the institution.
    ''' </summary>
    Function getParticipantList(lmsType As LMSDescriptor.LMSDescriptor, institution As String, courseid As String, coursename As String) As TTParticipantList
    Function ExportSessionData(lmsType As LMSDescriptor.LMSDescriptor, strxmlsessiondata As String) As String
    Function GetLDAPData(ByVal lmsType As LMSDescriptor.LMSDescriptor) As Hashtable

End Interface
End Namespace
