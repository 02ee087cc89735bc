' Helpers the import classes call as Common.X: XML values, participant field keys, display templates.
Imports System.Xml
Imports Lorvonia.TTSessionLibrary

Module Common
    ' Participant header keys, each at the index of its TTStandardHeaders value (as the session library keeps them).
    Private ReadOnly FieldName() As String = {"", "firstname", "lastname", "votingweight", "initialpoints", "userid", "deviceid", "email", "turningid", "lmsid", "activelicense", "licenseexpiration"}

    Public Function GetAttrValue(oNode As XmlAttribute) As String
        If oNode Is Nothing Then Return Nothing
        Return oNode.Value
    End Function

    Public Function ReadBoolean(sValue As String) As Boolean
        Return sValue IsNot Nothing AndAlso UCase(sValue.Trim()) = "TRUE"
    End Function

    Public Function GetDouble(sValue As String) As Double
        Return Val(sValue)
    End Function

    Public Function LookupFieldName(sField As String) As TTStandardHeaders
        For i As Integer = 1 To UBound(FieldName)
            If FieldName(i) = sField Then Return CType(i, TTStandardHeaders)
        Next
        Return TTStandardHeaders.Custom
    End Function

    Public Function GetFieldText(iField As TTStandardHeaders) As String
        Return FieldName(iField)
    End Function

    ''' <summary>Hands each participant's name, user id and email to the responder of its device.</summary>
    Public Sub MoveUserInfoToResponder(oList As TTParticipantList)
        If oList Is Nothing Then Return
        For Each oPart As TTParticipant In oList.Participants
            If oPart.Responder IsNot Nothing Then oPart.Responder.AddUserData(oPart.FirstName, oPart.LastName, oPart.Userinfo, oPart.Email)
        Next
    End Sub

    ''' <summary>Fills the 1-based "{1}", "{2}" placeholders of a localized message.</summary>
    Public Function DisplayString(message As String, ParamArray params() As String) As String
        For i As Integer = 0 To params.Length - 1
            message = message.Replace("{" & CStr(i + 1) & "}", params(i))
        Next
        Return message
    End Function
End Module
