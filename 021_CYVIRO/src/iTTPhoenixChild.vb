' Defines child forms that raise events asking a host to show another form, report a status, or
' close them. The host calls back to request closing, push state changes, signal a re-show and
' display help.
Imports System.Windows.Forms

Public Interface iTTPhoenixChild
#Region "Events"
    Event ShowSubForm(ByVal oNewForm As iTTPhoenixChild)
    Event ShowAltForm(ByVal oNewForm As iTTPhoenixChild)
    Event StatusChange(ByVal StateType As eTTStateType, ByVal StateText As String)
    Event CloseMe()
#End Region

#Region "Enums"
    ''' <summary>
    ''' Values are grouped by thousands: the 0–2 range covers save state, and each later thousand
    ''' holds one logged-in/logged-out pair.
    ''' </summary>
    Enum eTTStateType
        Saved = 0
        Unsaved = 1
        Unsavable = 2

        LMSLoggedOut = 1000
        LMSLoggedIn = 1001

        BelviTroLoggedOut = 2000
        BelviTroLoggedIn = 2001

        ''' <summary>
        ''' Here logged-in is the lower value, the reverse of the LMS and BelviTro pairs.
        ''' </summary>
        RWPollLoggedIn = 3000
        RWPollLoggedOut = 3001
    End Enum
#End Region

#Region "Methods"
    Function RequestClose() As Boolean
    Sub StateChange(ByVal StateChange As eTTStateType)
    Sub ShowingAgain()
    Sub DisplayHelp()
#End Region

#Region "Properties"
    ReadOnly Property HasHelpLink As Boolean
    ReadOnly Property HelpLink As String
    ReadOnly Property HelpLinkText As String
#End Region
End Interface
