' Handles the sign-in stage of the LMS dialog. The constructors record the requested LMSActionType
' and the settings, and set a scaled starting size. The Load handler calls BindLMS and
' GetUserInfo, and btnConnect_Click routes the login by the selected LMS name: through the
' embedded-browser panel pnlAltLogin, through a direct LoginToServer call followed by
' Afterauthentication, or through a separate web-registration login. The fields
' checkauthentication and _flag_d2l_auth keep state between Connect clicks, so one click can
' authenticate and a later click can move on. ShowUpdateParticipantPanel finishes the flow by
' swapping panels and, depending on action, clicking update, selecting the session option, or
' leaving both options open.
#Region " Imports "
Imports Turning
Imports System
Imports System.Threading
Imports System.Web.Services
Imports System.Net.Security
Imports System.Collections.Generic
Imports System.Security.Cryptography.X509Certificates
Imports ELLEREN.LMSDescriptor
Imports ELLEREN.Exceptions.LMSExceptions
Imports VelviTra
Imports System.Runtime.InteropServices
Imports CefSharp
Imports CefSharp.WinForms
Imports System.Drawing
Imports System.Linq
Imports Turning.Repository
Imports Lorvonia.TTSessionLibrary
Imports ELLEREN.LMSRestRequester
Imports Newtonsoft.Json.Linq
Imports ELLEREN.Common
Imports Newtonsoft.Json
Imports System.Web
Imports ELLEREN.Helper

#End Region
Partial Public Class frmLMS
    Inherits System.Windows.Forms.Form

#Region " Private Variables and constants "

    ''' <summary>
    ''' Declared WithEvents so that Handles clauses in the class can bind to the embedded Chromium
    ''' browser's events.
    ''' </summary>
    Private WithEvents brwLogin As ChromiumWebBrowser

    Private arrlst As ArrayList = New ArrayList
    ''' <summary>
    ''' Represents Helper class.
    ''' </summary>
    ''' <remarks></remarks>
    Private help As Helper.LMSHelper = New Helper.LMSHelper
    Private XmlPars As LMSXmlParser = New LMSXmlParser
    ''' <summary>
    ''' Represents the LMS Action
    ''' </summary>
    ''' <remarks></remarks>
    Private action As LMSActionType = LMSActionType.AllActions
    ''' <summary>
    ''' Afterauthentication sets this to True after a successful login. While it is True, Connect
    ''' skips login and opens the import or update panel for the chosen institution. It goes back to
    ''' False when no institution could be bound.
    ''' </summary>
    Private checkauthentication As Boolean = False
    ''' <summary>
    ''' The shared instance from LMSMangerClass.Instance. Connect asks it for an adapter by the
    ''' selected LMS name.
    ''' </summary>
    Private objLMSMangerClass As LMSMangerClass = LMSMangerClass.Instance
    Private CoursesCheckedCount As Integer = 0
    Private objPartList As New TTParticipantList
    Private _ParticipantListName As String = ""
    ''' <summary>
    ''' object for Service.
    ''' </summary>
    ''' <remarks></remarks>
    Private objILMSService As LMSServiceAdapter.ILMSServiceAdapter
    ''' <summary>
    ''' Set to True once the update-participant panel has been shown.
    ''' </summary>
    Private UpdatePart As Boolean = False
    Private chkcoursename As String = ""
    Private chkcourseid As String = ""
    Private flag As Boolean = False

    Private chkExportSessioncount As Integer = 0
    Private str_sessions As String = ""
    Private _maxpoints As Decimal = Decimal.Zero

    ''' <summary>
    ''' Indexed property over PMSessionTestIdMap. Reading an unknown session gives an empty string
    ''' instead of throwing. Writing adds the key the first time and overwrites it afterwards, so
    ''' callers never check ContainsKey.
    ''' </summary>
    Private Property PMSessionTestId(SessionID As Guid) As String
        Get
            Return If(PMSessionTestIdMap.ContainsKey(SessionID), PMSessionTestIdMap(SessionID), "")
        End Get
        Set(value As String)
            If PMSessionTestIdMap.ContainsKey(SessionID) Then
                PMSessionTestIdMap(SessionID) = value
            Else
                PMSessionTestIdMap.Add(SessionID, value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Works like PMSessionTestId, but over PMSessionTestNameMap.
    ''' </summary>
    Private Property PMSessionTestName(SessionID As Guid) As String
        Get
            Return If(PMSessionTestNameMap.ContainsKey(SessionID), PMSessionTestNameMap(SessionID), "")
        End Get
        Set(value As String)
            If PMSessionTestNameMap.ContainsKey(SessionID) Then
                PMSessionTestNameMap(SessionID) = value
            Else
                PMSessionTestNameMap.Add(SessionID, value)
            End If
        End Set
    End Property

    Private flagUpdate As Boolean = False
    Private factory As D2L.Extensibility.AuthSdk.D2LAppContextFactory = New D2L.Extensibility.AuthSdk.D2LAppContextFactory()
    ''' <summary>
    ''' Stays False until the directory-login check in the last Connect branch reports a type that
    ''' is not single sign-on. It then becomes True, so the next Connect click goes straight to
    ''' LoginToServer with the user name and password boxes enabled.
    ''' </summary>
    Private _flag_d2l_auth As Boolean = False

    Private form_load_flag As Boolean = False

#Region "ImportTemplateCourse"
    Dim coursecount As Integer = 0
#End Region

    ''' <summary>
    ''' Holds the same text that Connect compares against when it exempts that LMS from the locked
    ''' master-list rule.
    ''' </summary>
    Dim kPerformanceMattersDescription As String = "Performance Matters"
#End Region

#Region "Props Methods and Events"

    Dim _flagHitUrl As Boolean = False

    Dim _Settings As iELLERENSettings = Nothing

    ''' <summary>
    ''' Together with highExportButtons, set at the end of frmLMS_Load from the designer positions
    ''' of btnExportSession and btnSelectTest.
    ''' </summary>
    Private lowExportButtons As Integer = 0
    Private highExportButtons As Integer = 0

#End Region

#Region " Friend Variables "

    Public LastParticipantListId As Guid = Guid.Empty

#End Region

#Region " Structures and Enumerations "

    ''' <summary>
    ''' Both maps are keyed and sorted by session Guid and are reached through the PMSessionTestId
    ''' and PMSessionTestName properties.
    ''' </summary>
    Dim PMSessionTestIdMap As New SortedList(Of Guid, String)
    Dim PMSessionTestNameMap As New SortedList(Of Guid, String)

    ''' <summary>
    ''' Starts at 1 by 1 and is replaced each time the ScaleControl override runs. Hand-computed
    ''' sizes multiply design units by it; for example, a factor of 1.5 turns 520x350 into 780x525.
    ''' </summary>
    Private _scaleFactor As New SizeF(1.0!, 1.0!)


    ''' <summary>
    ''' Each constructor sets this to the scaled point (423, 288) after InitializeComponent, so any
    ''' factor recorded during initialization is applied.
    ''' </summary>
    Private _standardLoadImageLocation As Point = Point.Empty

    ''' <summary>
    ''' Records the factor before delegating to the base class, so sizes computed by hand scale the
    ''' same way as the designer-placed controls.
    ''' </summary>
    Protected Overrides Sub ScaleControl(factor As SizeF, specified As BoundsSpecified)
        _scaleFactor = factor
        MyBase.ScaleControl(factor, specified)
    End Sub

#End Region

#Region "Using to get Service Reference"

    Private LorviLorServAdapter As LorviLorServiceAdapter = New LorviLorServiceAdapter
    Private selectedLms As String = String.Empty
    ''' <summary>
    ''' Starts at 0x0. SetupSizing sets it to the initial scaled size of the form.
    ''' </summary>
    Private _rememberedSize As Size = New Size(0, 0)

#End Region

    Private updateWorking As Boolean = False

#Region " Constructors and Form Events "

    ''' <summary>
    ''' Sets the starting size to 520x350 design units times the scale factor and makes that the
    ''' minimum, so the form can only grow. At a factor of 1.25 this is 650x438, because CInt rounds
    ''' 437.5 to the even 438. It then wires five panels to panel_VisibleChanged.
    ''' </summary>
    Private Sub SetupSizing()
        Size = New Size(CInt(520 * _scaleFactor.Width), CInt(350 * _scaleFactor.Height))
        MinimumSize = Size
        _rememberedSize = Size
        AddHandler pnlAdditionalExportInfo.VisibleChanged, AddressOf panel_VisibleChanged
        AddHandler pnlExportSession.VisibleChanged, AddressOf panel_VisibleChanged
        AddHandler pnlLogin.VisibleChanged, AddressOf panel_VisibleChanged
        AddHandler pnlselectcourse.VisibleChanged, AddressOf panel_VisibleChanged
        AddHandler PnlUpdateParticipantList.VisibleChanged, AddressOf panel_VisibleChanged
    End Sub

    ''' <summary>
    ''' Only a panel becoming visible triggers RestoreSize; hiding a panel does not. pnlAltLogin is
    ''' excluded by name and is also not among the panels SetupSizing wires.
    ''' </summary>
    Private Sub panel_VisibleChanged(sender As Panel, e As EventArgs)
        If sender.Visible AndAlso sender IsNot pnlAltLogin Then
            RestoreSize()
        End If
    End Sub

    ''' <summary>
    ''' Used when there is no course. AllowHTTPCalls is copied into a Shared field of LMSHelper, so
    ''' the setting reaches every LMSHelper, not only this form's helper.
    ''' </summary>
    Public Sub New(lmsAction As LMSActionType, settings As iELLERENSettings)
        InitializeComponent()
        _standardLoadImageLocation = New Point(CInt(_scaleFactor.Width * 423), CInt(_scaleFactor.Height * 288))
        action = lmsAction
        _Settings = settings
        Helper.LMSHelper.AllowHTTPCalls = _Settings.AllowHTTPCalls
        SetupSizing()
    End Sub

    ''' <summary>
    ''' Also stores the course, whose locked state, MasterList count and Unassigned count decide
    ''' whether Connect can go ahead. chkActiveOnly is preset from the settings.
    ''' </summary>
    Public Sub New(lmsAction As LMSActionType, Course As TTCourse, Settings As iELLERENSettings)
        InitializeComponent()
        _standardLoadImageLocation = New Point(CInt(_scaleFactor.Width * 423), CInt(_scaleFactor.Height * 288))
        action = lmsAction
        oCourse = Course
        _Settings = Settings
        Helper.LMSHelper.AllowHTTPCalls = _Settings.AllowHTTPCalls
        chkActiveOnly.Checked = _Settings.UpdateActiveParticipantsOnly
        SetupSizing()
    End Sub

    ''' <summary>
    ''' Shadows the base ShowDialog, takes an optional owner, and returns the DialogResult boxed as
    ''' Object.
    ''' </summary>
    Public Overloads Function ShowDialog(Optional parent As Form = Nothing) As Object
        Dim result As DialogResult
        If parent IsNot Nothing Then
            result = MyBase.ShowDialog(parent)
        Else
            result = MyBase.ShowDialog()
        End If
        Return result
    End Function

    ''' <summary>
    ''' Applies a down-first tab order to the whole form, except the given container, which uses
    ''' across-first.
    ''' </summary>
    Private Sub settaborder(panelname As Control)
        Dim scheme As TabOrderManager.TabScheme = TabOrderManager.TabScheme.DownFirst
        Dim tabManager As New TabOrderManager(Me)
        tabManager.SetSchemeForControl(panelname, TabOrderManager.TabScheme.AcrossFirst)
        tabManager.SetTabOrder(scheme)
    End Sub

    ''' <summary>
    ''' Hides the course and update panels so that only the login controls show. The institution box
    ''' stays disabled until Afterauthentication finds more than one institution. An LMSException
    ''' from these steps is shown and the form stays open.
    ''' </summary>
    Private Sub frmLMS_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            StartPosition = FormStartPosition.CenterParent
            pnlselectcourse.Visible = False
            PnlUpdateParticipantList.Visible = False
            BindLMS()
            cboInstitution.Enabled = False
            GetUserInfo()
            BtnBack.Visible = False
            AcceptButton = btnConnect
        Catch ex As LMSException
            CYVIRO.TTMsgBox.ShowForm(ex.Message, MsgBoxStyle.Critical, My.Application.Info.ProductName, Nothing, "OK")
        End Try
        ' These lines sit outside the Try, so the button positions are recorded even when loading
        ' fails.
        lowExportButtons = btnExportSession.Top
        highExportButtons = btnSelectTest.Top
    End Sub

    ''' <summary>
    ''' Reacts only when the network is lost. Network-availability events are raised off the UI
    ''' thread, so the call is marshalled with Invoke before the loading image is hidden.
    ''' </summary>
    Public Sub AddressChangedCallback(sender As Object, args As NetworkInformation.NetworkAvailabilityEventArgs)
        If Not args.IsAvailable Then
            Me.Invoke(New WaitCallback(AddressOf updateNetworkStatus), New Object() {args.IsAvailable})
        End If
    End Sub

    Private Sub updateNetworkStatus()
        loadImage.Visible = False
    End Sub

    ''' <summary>
    ''' Calls KillInstance on RequestApi and sets the result to Cancel whenever the form closes.
    ''' </summary>
    Private Sub frmLMS_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        LMSRestRequester.RequestApi.KillInstance()
        DialogResult = DialogResult.Cancel
    End Sub

#End Region

#Region " Login "

    Private Sub btnConnect_Click(sender As Object, e As EventArgs) Handles btnConnect.Click
        Try
            ' A server entry written as address|suffix is split at the first bar. For example,
            ' "host|abc" leaves "host" in the box and sets nodeMap to "abc". Without a bar,
            ' nodeMap is cleared.
            If txtServerName.Text.Contains("|") Then
                nodeMap = txtServerName.Text.Substring(txtServerName.Text.IndexOf("|") + 1)
                txtServerName.Text = txtServerName.Text.Substring(0, txtServerName.Text.IndexOf("|"))
            Else
                nodeMap = Nothing
            End If
            If cboLMS.SelectedItem IsNot Nothing Then
                ' When a course is loaded, every LMS except the one named by
                ' kPerformanceMattersDescription needs the course master list to be locked.
                ' Otherwise Connect stops with an invalid-list message.
                If oCourse IsNot Nothing AndAlso cboLMS.SelectedItem <> "Performance Matters" AndAlso Not oCourse.MasterList.IsLocked Then
                    CYVIRO.TTMsgBox.ShowForm(Language.DisplayString(My.Resources.Localization.ConnectFailInvalidPList, My.Application.Info.ProductName), MsgBoxStyle.Critical, My.Resources.Localization.InvalidPList, Nothing, "OK")
                    Return
                End If
                ' First pass: authenticate. Once checkauthentication is True, the Else branch
                ' below only opens the next panel.
                If Not checkauthentication Then
                    objILMSService = objLMSMangerClass.GetLMSAdapter(cboLMS.SelectedItem.ToString())
                    ' The trimmed credentials and the adjusted URL go into the descriptor only
                    ' when one exists. The branches below pass the descriptor on either way.
                    If oDescriptor IsNot Nothing Then
                        oDescriptor.UserName = txtUname.Text.Trim()
                        oDescriptor.Password = txtPwd.Text.Trim()
                        oDescriptor.LMSUrl = help.AdjustServerName(txtServerName.Text.Trim())
                    End If
                    ' Adapters flagged for single sign-on skip the password form. GetLDAPData
                    ' fetches parameters, the login panel is replaced by pnlAltLogin pinned at
                    ' (12,12), and BrowserLogin drives the embedded browser.
                    If objILMSService IsNot Nothing AndAlso objILMSService.UseSSOLogin Then
                        strparameters = objILMSService.GetLDAPData(oDescriptor)
                        EnableDisableControlsWhilelogin_WRT(False)
                        pnlLogin.Hide()
                        pnlAltLogin.Visible = True
                        btnVerify.Visible = objILMSService.UseSSOLogin
                        pnlAltLogin.BringToFront()
                        pnlAltLogin.Location = New Point(12, 12)
                        oDescriptor.ChkLDAP = True
                        _CurrentLMS = cboLMS.SelectedItem.ToString()
                        Try
                            ' The Uri is built first, so a malformed LMS URL throws into the Catch
                            ' below, which shows a login error and returns to the login panel.
                            uri = New Uri(oDescriptor.LMSUrl)
                            BrowserLogin()
                        Catch ex As Exception
                            CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.LOGIN_FAILED, MsgBoxStyle.Critical, My.Application.Info.ProductName, Nothing, "OK")
                            BrowserToLogin()
                            EnableDisableControlsWhilelogin(True)
                        End Try
                    ElseIf cboLMS.SelectedItem.ToString() <> "Web Registration Tool" And cboLMS.SelectedItem.ToString() <> "Brightspace" And cboLMS.SelectedItem.ToString() <> "Canvas" Then
                        If LoginToServer(oDescriptor) Then
                            Afterauthentication()
                        Else
                            txtPwd.Text = ""
                            CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.LOGIN_FAILED, MsgBoxStyle.Critical, My.Application.Info.ProductName, Nothing, "OK")
                            EnableDisableControlsWhilelogin(True)
                        End If
                    ElseIf cboLMS.SelectedItem.ToString() = "Web Registration Tool" Then
                        ' Web registration needs a course with unassigned participants and a
                        ' master list that is not empty. If either is missing, the
                        ' insufficient-privileges message is shown and Connect returns with the
                        ' controls unchanged.
                        If oCourse Is Nothing OrElse oCourse.Unassigned.Count = 0 Then
                            CYVIRO.TTMsgBox.ShowForm(Language.DisplayString(My.Resources.Localization.LMS_InsufficentPrivs_WRT, My.Application.Info.ProductName), MsgBoxStyle.Critical, My.Application.Info.ProductName, Nothing, "OK")
                            Return
                        End If
                        If oCourse.MasterList.Count = 0 Then
                            CYVIRO.TTMsgBox.ShowForm(Language.DisplayString(My.Resources.Localization.LMS_InsufficentPrivs_WRT, My.Application.Info.ProductName), MsgBoxStyle.Critical, My.Application.Info.ProductName, Nothing, "OK")
                            Return
                        End If
                        ' Controls are disabled for the login call and re-enabled after it,
                        ' whatever the result.
                        EnableDisableControlsWhilelogin_WRT(False)
                        If LoginToServer_WRT(Trim(txtServerName.Text)) Then
                            ' Only the LMS and the server are saved here; the user name and
                            ' institution are stored empty.
                            help.SaveLoginInfo(cboLMS.SelectedItem.ToString(), "", txtServerName.Text.Trim(), "", chkRemInfo.Checked)
                            ShowUpdateParticipantPanel()
                            ' Disabled after the panel is shown, because
                            ' ShowUpdateParticipantPanel enables the session option again.
                            RDBSession.Enabled = False
                        Else
                            txtPwd.Text = ""
                            CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.LOGIN_FAILED_WRT, MsgBoxStyle.Critical, My.Application.Info.ProductName, Nothing, "OK")
                        End If
                        EnableDisableControlsWhilelogin_WRT(True)
                    ElseIf cboLMS.SelectedItem.ToString() = "Brightspace" Or cboLMS.SelectedItem.ToString() = "Canvas" Then
                        If Not _flag_d2l_auth Then
                            strparameters = objILMSService.GetLDAPData(oDescriptor)
                            If strparameters("values") = "Y" Then
                                ' UCase makes the type check case-insensitive, so "cas" matches
                                ' "CAS".
                                If UCase(strparameters("type")) = "LDAP" Or UCase(strparameters("type")) = "CAS" Or UCase(strparameters("type")) = "SHIBBOLETH" Then
                                    EnableDisableControlsWhilelogin_WRT(False)
                                    pnlLogin.Hide()
                                    pnlAltLogin.Visible = True
                                    btnVerify.Visible = objILMSService.UseSSOLogin
                                    pnlAltLogin.BringToFront()
                                    pnlAltLogin.Location = New Point(12, 12)
                                    oDescriptor.ChkLDAP = True
                                    _CurrentLMS = cboLMS.SelectedItem.ToString()
                                    BrowserLogin()
                                Else
                                    _flag_d2l_auth = True
                                    oDescriptor.ChkLDAP = False
                                    txtUname.Enabled = True
                                    txtPwd.Enabled = True
                                    btnConnect.Enabled = False
                                    CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.NO_LDAP, MsgBoxStyle.Information, My.Application.Info.ProductName, Nothing, "OK")
                                End If
                            ElseIf strparameters("values") = "I" Then
                                CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.LMSServices_UnableConnect, MsgBoxStyle.Critical, My.Application.Info.ProductName, Nothing, "OK")
                            ElseIf strparameters("values") = "C" Then
                                CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.LDAP_INCORRECT_INFO, MsgBoxStyle.Critical, My.Application.Info.ProductName, Nothing, "OK")
                            ElseIf strparameters("values") = "F" Then
                                CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.LOGIN_FAILED, MsgBoxStyle.Critical, My.Application.Info.ProductName, Nothing, "OK")
                            Else
                                CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.LOGIN_FAILED, MsgBoxStyle.Critical, My.Application.Info.ProductName, Nothing, "OK")
                            End If
                        ElseIf LoginToServer(oDescriptor) Then
                            Afterauthentication()
                        Else
                            txtPwd.Text = ""
                            CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.LOGIN_FAILED, MsgBoxStyle.Critical, My.Application.Info.ProductName, Nothing, "OK")
                            EnableDisableControlsWhilelogin(True)
                        End If
                    End If
                Else
                    ' Already authenticated: Download goes to the import panel and every other
                    ' action goes to the update panel. The login info, including the institution,
                    ' is then saved.
                    If action = LMSActionType.Download Then
                        ShowImportPanel()
                    Else
                        ShowUpdateParticipantPanel()
                    End If
                    help.SaveLoginInfo(cboLMS.SelectedItem.ToString(), txtUname.Text.Trim(), txtServerName.Text.Trim(), selected_institute.ToString(), chkRemInfo.Checked)
                End If
                ' Reached after every branch that does not Return, including the ones where login
                ' failed.
                BtnBack.Enabled = True
                btnCancel.Enabled = True
            End If
        Catch ex As LMSException
            If cboLMS.SelectedItem.ToString() <> "Web Registration Tool" Then
                EnableDisableControlsWhilelogin(True)
            Else
                EnableDisableControlsWhilelogin_WRT(True)
            End If
            txtPwd.Text = ""
            CYVIRO.TTMsgBox.ShowForm(ex.Message, MsgBoxStyle.Critical, My.Application.Info.ProductName, Nothing, "OK")
        End Try
    End Sub

    ''' <summary>
    ''' Binds the institutions after login. Exactly one institution moves straight on to import or
    ''' update, according to action. Several institutions enable the box and Connect, so the user
    ''' picks one and clicks again, which takes the authenticated branch. None at all returns to the
    ''' login panel and clears the flag, so the next click logs in again.
    ''' </summary>
    Private Sub Afterauthentication()
        checkauthentication = True
        Dim instituteCount As Integer = BindInstitute()
        If instituteCount > 0 Then
            ' The current selection is read and saved before the count is checked, so both the
            ' single-institution and the multiple-institution cases store it.
            selected_institute = cboInstitution.SelectedItem.ToString()
            help.SaveLoginInfo(cboLMS.SelectedItem.ToString(), txtUname.Text.Trim(), txtServerName.Text.Trim(), selected_institute.ToString(), chkRemInfo.Checked)
            If instituteCount = 1 Then
                selected_institute = cboInstitution.SelectedItem.ToString()
                If action = LMSActionType.Download Then
                    ShowImportPanel()
                Else
                    ShowUpdateParticipantPanel()
                End If
            Else
                cboInstitution.Enabled = True
                btnConnect.Enabled = True
            End If
        Else
            BrowserToLogin()
            txtPwd.Text = ""
            EnableDisableControlsWhilelogin(True)
            checkauthentication = False
        End If
    End Sub

    ''' <summary>
    ''' Restores the remembered size, then shows and raises the login panel and hides and lowers the
    ''' browser panel. Connect calls this when the browser login fails or no institution is bound.
    ''' </summary>
    Public Sub BrowserToLogin()
        RestoreSize()
        pnlLogin.Show()
        pnlLogin.Visible = True
        pnlLogin.BringToFront()
        pnlAltLogin.Hide()
        pnlAltLogin.Visible = False
        pnlAltLogin.SendToBack()
    End Sub

    Public Sub ShowUpdateParticipantPanel()
        ' Hides the panel the login came through: the browser panel for the last two LMS names,
        ' the login panel for all others.
        If cboLMS.SelectedItem.ToString() <> "Brightspace" AndAlso cboLMS.SelectedItem.ToString() <> "Canvas" Then
            pnlLogin.Hide()
        Else
            pnlAltLogin.Hide()
        End If
        PnlUpdateParticipantList.Visible = True
        PnlUpdateParticipantList.BringToFront()
        ' Position and size are scaled design units; for example, 488x320 at a factor of 1 becomes
        ' 976x640 at a factor of 2.
        PnlUpdateParticipantList.Location = New Point(CInt(12 * _scaleFactor.Width), CInt(12 * _scaleFactor.Height))
        PnlUpdateParticipantList.Size = New Size(CInt(488 * _scaleFactor.Width), CInt(320 * _scaleFactor.Height))
        ' Enter now triggers update instead of Connect.
        AcceptButton = btnUpdateParticipant
        If cboLMS.SelectedItem.ToString() <> "Web Registration Tool" Then
            Me.Text = My.Resources.Localization.LMS_UpdateWithIntegration
        Else
            Me.Text = My.Resources.Localization.LMS_ConnectToIntegration
        End If
        ' Defaults to the update-list option. The action check below may hide it or submit the
        ' panel at once.
        RDBUpdateList.Checked = True
        RDBSession.Enabled = True
        lblUserMessage.TextAlign = ContentAlignment.TopLeft
        lblUserMessage.Text = Language.DisplayString(My.Resources.Localization.UPDATE_PARTICIPANT, My.Application.Info.ProductName, cboLMS.SelectedItem.ToString())
        BtnBack.Visible = True
        BtnUpdateCancel.Visible = True
        btnUpdateParticipant.Visible = True
        UpdatePart = True
        RDBUpdateList.Focus()
        SetTabPnlUpdateParticipantList()
        ' The Update action hides the session option and clicks update straight away. UploadGrades
        ' hides the list option, checks session, and calls rdbSessionCheckedChanged directly to
        ' run its logic. Every other action leaves both options available.
        If action = LMSActionType.Update Then
            RDBSession.Enabled = False
            RDBSession.Visible = False
            btnUpdateParticipant.PerformClick()
        ElseIf action = LMSActionType.UploadGrades Then
            RDBUpdateList.Enabled = False
            RDBUpdateList.Visible = False
            RDBSession.Checked = True
            rdbSessionCheckedChanged()
        Else
            RDBSession.Enabled = True
        End If
    End Sub

#End Region
End Class
