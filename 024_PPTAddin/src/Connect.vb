' Connects a PowerPoint COM add-in to its host and supplies its ribbon. Office constructs Connect
' and calls OnConnection, which records the application and add-in objects, settles conflicts with
' older installed add-ins, and then runs OnStartupComplete itself. That method initializes
' ControlModule, rebuilds the right-click items, and waits up to ten seconds for the named-pipe
' server before loading settings, course info and content. The ribbon gets its XML from
' GetCustomUI and hands over its IRibbonUI in OnLoad. After that it calls the callbacks here,
' which read shared state in Common and ControlModule and pass clicks on to slide-insertion,
' interface and pipe-message helpers. A one-second timer re-invalidates two dropdowns until the
' ribbon has queried both, and OnBeginShutdown releases the shared references.
Imports Microsoft.Office.Core
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports System.IO
Imports System.Threading
Imports Extensibility

Imports Microsoft.Office.Interop.PowerPoint
Imports Turning.TTNamedPipe
Imports System.Windows.Forms
Imports System.Drawing

#Region "Read Me"
' Use the Connect class as the main entry point for your add-in. When users select your add-in 
'  from the list of available add-ins, Microsoft Office PowerPoint creates an instance of this class.
'
#End Region
''' <summary>
''' The Guid and ProgId attributes identify this class to COM when it is registered. The Guid
''' differs from each of the five GUIDs that OnConnection treats as older assemblies, so the
''' conflict check never matches the running add-in itself.
''' </summary>
<GuidAttribute("E42B2F92-73E7-46A3-B49B-63B451A7DD1F"), ProgIdAttribute("_DraleZa6.Connect")>
Public Class Connect
    Implements IDTExtensibility2 ' This interface enables your add-in to interact with Microsoft Office.
    Implements IRibbonExtensibility ' This interface enables modification of the user interface.
    Implements ICustomTaskPaneConsumer ' This interface enables the task pane to be wired up.

    'Variables for determining if callbacks are invoked
    Dim bInvalidSource As Boolean = True
    ''' <summary>
    ''' These two flags start True and are cleared only by GetPollingSourceItemCount and
    ''' GetParticipantItemCount, which the ribbon calls when it fills each dropdown.
    ''' tmrInvalidateDropdowns_Tick keeps invalidating both dropdowns until both flags are False, so
    ''' the lists are filled at least once even if the first ribbon pass happened before the data
    ''' was ready.
    ''' </summary>
    Dim bInvalidPList As Boolean = True

    'Objects for working with the user interface
    Private WithEvents tmrInvalidateDropdowns As System.Windows.Forms.Timer

    ' These variables should contain references to your add-in and application instance. 
    '  Do not remove the 'applicationObject' variable or change its data type.
    '  It is passed to your add-in in the IDTExtensibility2.OnConnection method.

    Private applicationObject As Object

    ''' <summary>
    ''' Office runs the constructor before OnConnection, so Common.Initialize runs before any
    ''' application object is available and must not depend on PPApp.
    ''' </summary>
    Sub New()
        ' Visual styles are enabled here, ahead of any form the add-in shows, so dialogs such as
        ' the add-in conflict form get themed controls.
        System.Windows.Forms.Application.EnableVisualStyles()
        Common.Initialize()
    End Sub

    ''' <summary>
    ''' The ribbon's onLoad callback. It keeps the IRibbonUI in Common.g_oTPRibbon, which every
    ''' InvalidateControl call in this class uses, so those calls need OnLoad to have run first. The
    ''' timer tick checks for Nothing for this reason.
    ''' </summary>
    Sub OnLoad(ribbonUI As IRibbonUI)

        'Load the addin ribbon components
        TTLog.LogMessage(TTLog.LogEventType.ActionEvent, Nothing, Nothing)

        Common.g_oTPRibbon = ribbonUI

        ' "DraleZa.Tab" must match the tab id used in the ribbon XML and in
        ' callbackGetVisible.
        If ControlModule.g_oSettings.SelectDraleZaTab = True Then
            ' Activating the tab only makes it current. Whether the tab shows at all is still
            ' decided by callbackGetVisible, which ties it to ControlModule.ServerFound.
            Common.g_oTPRibbon.ActivateTab("DraleZa.Tab")
        End If

    End Sub

    ''' <summary>
    ''' Implements the OnConnection method of the IDTExtensibility2 interface. 
    '''  Receives notification when the add-in is loaded
    ''' </summary>
    ''' <param name="application"></param>
    ''' <param name="connectMode"></param>
    ''' <param name="addInInst"></param>
    ''' <param name="custom"></param>
    ''' <remarks></remarks>
    Sub OnConnection(ByVal application As Object, ByVal connectMode As Extensibility.ext_ConnectMode, ByVal addInInst As Object, ByRef custom As System.Array) Implements IDTExtensibility2.OnConnection

        ' OnConnection sets up the shared application state, resolves conflicts with older
        ' add-ins, and then runs the startup sequence directly rather than waiting for Office to
        ' call OnStartupComplete.
        TTLog.LogMessage(TTLog.LogEventType.ActionEvent, "Started", Nothing)

        ' Reset on each pass of the loop below, so a match on one add-in does not carry over to
        ' the next.
        Dim bIsOldAssembly As Boolean = False

        ' Exceptions in this block are swallowed, so any assignment after a failing line is simply
        ' skipped and the loop below runs with whatever was set.
        Try
            Common.PPApp = CType(application, Microsoft.Office.Interop.PowerPoint.Application)
            ' The UI language ID from LanguageSettings becomes a CultureInfo, so localized text
            ' follows PowerPoint's display language rather than the Windows locale.
            Common.PowerPointCulture = New System.Globalization.CultureInfo(Common.PPApp.LanguageSettings.LanguageID(MsoAppLanguageID.msoLanguageIDUI))
            ' Val reads the leading number of the version string and CInt rounds it, so a version
            ' string of "16.0" gives 16. The ControlModule comparisons with POWERPOINT2003 and
            ' POWERPOINT2010 use this integer.
            ControlModule.PowerPointVersion = CInt(Val(Common.PPApp.Version))
            applicationObject = application
            ' A Nothing g_oAddInInstance is the shared signal that the add-in has withdrawn.
            ' GetCustomUI then returns empty XML, and OnStartupComplete returns early.
            Common.g_oAddInInstance = CType(addInInst, COMAddIn)
        Catch ex As Exception
        End Try


        'Check to see if we have been previously enabled 
        For i As Integer = 1 To Common.PPApp.COMAddIns.Count

            bIsOldAssembly = False

            ' Each installed add-in is matched by exact GUID string, including the braces, against
            ' the five GUIDs treated as older assemblies. COMAddIns is a one-based Office
            ' collection, which is why the loop starts at 1.
            Select Case Common.PPApp.COMAddIns(i).Guid
                Case "{E42B2F92-73E7-46A3-B49B-63B451A7DD1A}"
                    bIsOldAssembly = True
                Case "{E42B2F92-73E7-46A3-B49B-63B451A7DD1B}"
                    bIsOldAssembly = True
                Case "{E42B2F92-73E7-46A3-B49B-63B451A7DD1C}"
                    bIsOldAssembly = True
                Case "{E42B2F92-73E7-46A3-B49B-63B451A7DD1D}"
                    bIsOldAssembly = True
                Case "{E42B2F92-73E7-46A3-B49B-63B451A7DD1E}"
                    bIsOldAssembly = True

            End Select

            ' Only an older add-in that is currently connected triggers the prompt. One that is
            ' installed but disabled is ignored.
            If bIsOldAssembly = True Then
                'is old version
                If Common.PPApp.COMAddIns(i).Connect = True Then

                    ' The dialog is modal, so connection pauses until the user chooses a version.
                    ' The choice is then read from the form's _tpLaunchVersion field.
                    Dim frmAddinConflict As New frmAddinConflict
                    frmAddinConflict.ShowDialog()

                    Select Case frmAddinConflict._tpLaunchVersion

                        ' Choosing the new version disconnects the older add-in and lets the loop
                        ' continue, so any further older add-ins are prompted for as well.
                        Case frmAddinConflict.TpVersion.NEWTP
                            'User chooose new draleza launch version remove old
                            'reference

                            Common.PPApp.COMAddIns(i).Connect = False
                        ' Choosing the old version clears both shared references and returns
                        ' before OnStartupComplete. As a result the ribbon XML comes back empty
                        ' and OnBeginShutdown exits at its PPApp check.
                        Case frmAddinConflict.TpVersion.OLDTP
                            'User chooose old draleza version old references stay 
                            'add-in exits
                            Common.g_oAddInInstance = Nothing
                            Common.PPApp = Nothing
                            Return

                    End Select
                End If
            End If
        Next

        ' Called directly here. Its static guard makes a later call from Office log an error and
        ' return without repeating initialization.
        OnStartupComplete(Nothing)



        TTLog.LogMessage(TTLog.LogEventType.ActionEvent, "Ended", Nothing)

    End Sub

    ''' <summary>
    ''' Runs the startup sequence at most once per process. It initializes ControlModule, sets up
    ''' the right-click items, and waits for the pipe server before loading settings, course info
    ''' and session content.
    ''' </summary>
    Sub OnStartupComplete(ByRef custom As Array) Implements IDTExtensibility2.OnStartupComplete


        ' Static, so the flag lives for the whole process and is shared by the direct call from
        ' OnConnection and any later call from Office.
        Static bAlreadyRan As Boolean = False

        TTLog.LogMessage(TTLog.LogEventType.ActionEvent, "Started OnStartupComplete", Nothing)

        If bAlreadyRan = True Then
            TTLog.LogMessage(TTLog.LogEventType.ErrorEvent, "** ALREADY RAN **", Nothing)
            Exit Sub
        Else
            bAlreadyRan = True
        End If

        ' Stops here when OnConnection withdrew the add-in or when it is not connected, so nothing
        ' below runs for a rejected or disabled add-in.
        If g_oAddInInstance Is Nothing OrElse g_oAddInInstance.Connect = False Then
            Return
        End If

        Try
            'OnStartupComplete doesn't fire if PowerPoint didn't have any files open. In that case, we need to fire it on our own since Initialize showed the progress form
            If ControlModule.Initialize() Then

                ' The progress form is closed only after a successful Initialize. On failure, the
                ' else branch clears the shared references instead.
                ControlModule.CloseProgressForm()

                'Setup right-click menus
                TPRightClick.DeleteRightClickItems(True)
                ' The existing right-click items are deleted first, with True, and then rebuilt,
                ' so a restart does not leave duplicate entries.
                TPRightClick.BuildRightClickItems()

                'Pipe messages will be ignored if they come too early. Wait for pipe connection
                Dim dStartTime As DateTime = Now
                TTLog.LogMessage(TTLog.LogEventType.ActionEvent, "Waiting for DraleZa", Nothing)
                ' This polls every 200 ms for up to 10 seconds, about 50 checks. ServerFound is
                ' set by the pipe's ServerConnected event, which DoEvents lets run here. If it is
                ' still False after 10 seconds, the whole block below is skipped, including the
                ' dropdown timer.
                While ServerFound = False AndAlso Now.Subtract(dStartTime).TotalSeconds < 10
                    Thread.Sleep(200)
                    System.Windows.Forms.Application.DoEvents()
                End While

                ' Everything that needs the server is inside this block. If the wait ran out, the
                ' session content is not loaded and the dropdown timer is never created.
                If ServerFound = True Then

                    TTLog.LogMessage(TTLog.LogEventType.ActionEvent, "Connected to DraleZa", Nothing)

                    ' Settings come first so that the course fetch, license warning and content
                    ' load that follow can use them.
                    RequestSettings()

                    FetchCourseInfo()

                    ' Show the Perpetual License warning if applicable
                    ShowLicenseWarning()

                    'If the content hasn't already been loaded, then load it now
                    ControlModule.FetchStartingContent()


                    ' FetchStartingContent may already have loaded content. OpenContent or its
                    ' delayed timer runs only when LoadedContent is still False.
                    If LoadedContent = False Then
                        If ControlModule.PowerPointVersion < POWERPOINT2010 Then
                            'PowerPoint 2007 and 2010 have problems with thread marshalling.
                            'giving PowerPoint a moment to load its dependencies is important.
                            'This class's timer will then start the rest of the session loading.
                            TTLog.LogMessage(TTLog.LogEventType.ActionEvent, "Starting OpenContent timer", Nothing)
                            StartOpenContentTimer()
                        Else
                            'PowerPoint 2013 or later should not have this issue. Load the content now
                            ControlModule.OpenContent()
                        End If
                    End If



                    ' The timer is created after the ribbon has loaded its XML. It ticks once a
                    ' second, and each tick invalidates the participant and polling-source
                    ' dropdowns until both count callbacks have run.
                    Me.tmrInvalidateDropdowns = New System.Windows.Forms.Timer

                    Me.tmrInvalidateDropdowns.Interval = 1000

                    Me.tmrInvalidateDropdowns.Start()

                End If

            Else
                'Most likely a timeout waiting for the pipe proxy
                TTLog.LogMessage(TTLog.LogEventType.ActionEvent, "Timeout waiting for DraleZa", Nothing)
                ' Clearing the instance and application here makes GetCustomUI and OnBeginShutdown
                ' treat the add-in as inactive.
                g_oAddInInstance = Nothing
                PPApp = Nothing
            End If
        Catch ex As Exception
            TTLog.LogMessage(TTLog.LogEventType.ErrorEvent, "OnStartupComplete Exception", ex)
            ' Any exception during startup is logged and also shown to the user in a dialog, and
            ' then startup ends without retrying.
            CYVIRO.TTExceptionForm.Display(ex, "Connect.OnStartupComplete")
        End Try

        TTLog.LogMessage(TTLog.LogEventType.ActionEvent, "Ended OnStartupComplete", Nothing)
    End Sub


    ''' <summary>
    ''' Define the XML to be used for the ribbon
    ''' </summary>
    ''' <param name="RibbonID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCustomUI(ByVal RibbonID As String) As String Implements IRibbonExtensibility.GetCustomUI

        ' Office asks for the ribbon XML once per ribbon ID. An empty string gives no custom
        ' ribbon, which is what happens when OnConnection withdrew the add-in.
        TTLog.LogMessage(TTLog.LogEventType.ActionEvent, Nothing, Nothing)

        If g_oAddInInstance IsNot Nothing Then
            Return TPRibbon.CreateRibbonXML()
        Else
            Return ""
        End If


    End Function


    ''' <summary>
    ''' Implements the OnDisconnection method of the IDTExtensibility2 interface. This method is called when the PowerPointApplication is being unloaded.
    ''' </summary>
    ''' <param name="RemoveMode">This is for different COM add-in unload scenarios.  It is not applicable for PowerPoint.</param>
    ''' <param name="custom"></param>
    ''' <remarks></remarks>
    Sub OnDisconnection(ByVal RemoveMode As Extensibility.ext_DisconnectMode, ByRef custom As System.Array) Implements IDTExtensibility2.OnDisconnection
        ' Nothing is cleaned up here. Teardown happens in OnBeginShutdown.
        TTLog.LogMessage(TTLog.LogEventType.ActionEvent, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Implements the OnBeginShutdown method of the IDTExtensibility2 interface. This method is called when the PowerPoint application is exiting.
    ''' </summary>
    ''' <param name="custom"></param>
    ''' <remarks></remarks>
    Sub OnBeginShutdown(ByRef custom As System.Array) Implements IDTExtensibility2.OnBeginShutdown

        ' Runs the teardown in order: stop the timer, hand the foreground to the server's
        ' messaging window, remove right-click items, terminate the control module, and drop the
        ' shared references.
        TTLog.LogMessage(TTLog.LogEventType.ActionEvent, "Started", Nothing)

        Try

            ' PPApp is Nothing when OnConnection rejected the add-in or startup timed out. Nothing
            ' was set up in either case, so there is nothing to tear down.
            If PPApp Is Nothing Then
                Return
            End If

            'Destroy all dock windows and objects
            If Me.tmrInvalidateDropdowns IsNot Nothing Then
                ' The timer is stopped and disposed before Terminate, so a tick cannot invalidate
                ' ribbon controls while references are being released.
                Me.tmrInvalidateDropdowns.Stop()
                Me.tmrInvalidateDropdowns.Dispose()
                Me.tmrInvalidateDropdowns = Nothing
            End If

            Dim MyMessage As TTMessage
            Dim Returndata As TTMessage
            ' ControlModule.PrepPolledPresentations adds presentation details to the request
            ' before it is sent. GetData waits for a reply with a 2000 timeout and returns Nothing
            ' if no reply arrives, and in that case the window step is skipped.
            MyMessage = g_oPipeClient.CreateMessage(Messages.ClientMessages.RetrieveMessagingWindowHandle)
            ControlModule.PrepPolledPresentations(MyMessage)
            Returndata = g_oPipeClient.GetData(MyMessage, 2000)
            If Returndata IsNot Nothing Then
                ' The reply's "Handle" value is a window handle as text. It is parsed with CInt
                ' and wrapped in an IntPtr, so that window can be brought to the front as
                ' PowerPoint closes.
                If Returndata.Value("Handle") <> "" Then
                    frmTPActivity.SetForegroundWindow(New IntPtr(CInt(Returndata.Value("Handle"))))
                End If

            End If

            ' False here, where startup passed True. The same routine is called at startup and
            ' shutdown with a different flag.
            TPRightClick.DeleteRightClickItems(False)

            ' Terminate DraleZa library, save settings, etc.
            ControlModule.Terminate()

            ' The current show and edit slide references are cleared after Terminate, so nothing
            ' still points at slide objects that are closing.
            TPSlides.g_oCurrentShowTPSlide = Nothing
            TPSlides.g_oCurrentEditTPSlide = Nothing

            'Get rid of references to things
            Common.g_oAddInInstance = Nothing
            Common.g_oTPRibbon = Nothing
            applicationObject = Nothing
        Catch ex As Exception
            ' Any exception in teardown is shown in a dialog and ends the sequence, so the
            ' references after the failing step may stay set.
            CYVIRO.TTExceptionForm.Display(ex, "Connect.OnBeginShutdown")
        End Try


        TTLog.LogMessage(TTLog.LogEventType.ActionEvent, "Ended", Nothing)

    End Sub


    Sub OnAddInsUpdate(ByRef custom As System.Array) Implements IDTExtensibility2.OnAddInsUpdate
        ' Nothing here reacts to add-in list changes, and the event is only logged.
        TTLog.LogMessage(TTLog.LogEventType.ActionEvent, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Store the CustomTaskPaneFactory CTPFactoryInst object because this will be used later
    '''  to create the custom task pane in the Connect class
    ''' </summary>
    ''' <param name="CTPFactoryInst"></param>
    ''' <remarks></remarks>
    Sub CTPFactoryAvailable(ByVal CTPFactoryInst As Microsoft.Office.Core.ICTPFactory) Implements ICustomTaskPaneConsumer.CTPFactoryAvailable
        TTLog.LogMessage(TTLog.LogEventType.ActionEvent, Nothing, Nothing)
        ' The factory is kept in ControlModule.myCTPFactoryInst, which is where the task pane used
        ' by controlTaskpane and callbackGetPressed would be created from.
        ControlModule.myCTPFactoryInst = CTPFactoryInst

    End Sub

    'Caller further down checks for nothing
    Public Shared Function GetResourceText(ByVal resourceName As String) As String
        ' Returns the text of the first embedded resource whose full name ends with resourceName.
        ' For example, "Ribbon.xml" matches "PPTAddin.Ribbon.xml". Because the match is a suffix
        ' match, a short name can also match an unintended resource that happens to end with the
        ' same text. Nothing is returned when no resource matches.
        Dim asm As Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim resourceNames() As String = asm.GetManifestResourceNames()
        For Each res As String In resourceNames
            If res.EndsWith(resourceName) Then
                Dim sr As New StreamReader(asm.GetManifestResourceStream(res))
                If sr IsNot Nothing Then
                    Return sr.ReadToEnd()
                End If
            End If
        Next
        Return Nothing
    End Function
    
    'Caller further down checks for nothing.
    Public Shared Function GetResourceBitmap(ByVal resourceName As String) As System.Drawing.Bitmap
        ' Unlike GetResourceText, this needs an exact name: "R_New.png" must exist as
        ' "PPTAddin.R_New.png". The file extension decides how the stream is decoded, and Nothing
        ' is returned when there is no match.
        Dim asm As Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim resourceNames() As String = asm.GetManifestResourceNames()
        Dim resBitmap As Bitmap = Nothing
        For Each res As String In resourceNames
            If res = "PPTAddin." & resourceName Then
                Dim resStream As Stream = asm.GetManifestResourceStream(res)
                ' Exit For leaves resBitmap as Nothing, which callers have to handle.
                If resStream Is Nothing Then Exit For
                Select Case Path.GetExtension(resourceName).ToLower
                    Case ".ico"
                        ' Icons are read through Icon and converted to a bitmap, which keeps their
                        ' own transparency, so MakeTransparent is not applied to them.
                        resBitmap = New Icon(resStream).ToBitmap
                    Case ".jpg"
                    Case ".bmp"
                        resBitmap = New Bitmap(resStream)
                        resBitmap.MakeTransparent()
                    Case Else
                        ' A .png such as "R_New.png" lands here. It is loaded as a Bitmap and then
                        ' MakeTransparent applies the default transparent colour.
                        resBitmap = New Bitmap(resStream)
                        resBitmap.MakeTransparent()
                End Select
                ' The stream is closed once decoding is done. Only one resource is handled, so the
                ' loop ends right after.
                resStream.Close()
                Exit For
            End If
        Next
        Return resBitmap
    End Function

#Region "Ribbon Image Callback Functions [REQUIRED TO RETURN AN IMAGE FOR RIBBON CONTROLS]"
    ''' <summary>
    ''' Returns the picture for each ribbon control ID in the form COM expects. Group IDs reuse the
    ''' image of a button in the same group. Any ID not listed, a missing resource, or an exception
    ''' gives Nothing, and the ribbon then shows no image for that control.
    ''' </summary>
    Public Function callbackGetImage(ByVal control As IRibbonControl) As stdole.IPictureDisp

        Dim myImage As stdole.IPictureDisp = Nothing
        Try

            Select Case control.Id
                Case "Content.Group"
                    myImage = ImageConverter.convert(GetResourceBitmap("R_New.png"))
                Case "NewContent"
                    myImage = ImageConverter.convert(GetResourceBitmap("R_New.png"))
                Case "Objects"
                    myImage = ImageConverter.convert(GetResourceBitmap("R_Objects.png"))
                Case "Compete"
                    myImage = ImageConverter.convert(GetResourceBitmap("R_Compete.png"))
                Case "ConvertToPicture"
                    myImage = ImageConverter.convert(GetResourceBitmap("R_Convert.png"))
                Case "Import"
                    myImage = ImageConverter.convert(GetResourceBitmap("R_Import.png"))
                Case "Tools"
                    myImage = ImageConverter.convert(GetResourceBitmap("R_Tools.png"))
                Case "TaskPane"
                    myImage = ImageConverter.convert(GetResourceBitmap("R_SlidePane.png"))
                Case "Continue"
                    myImage = ImageConverter.convert(GetResourceBitmap("R_Continue.png"))
                Case "Reset"
                    myImage = ImageConverter.convert(GetResourceBitmap("R_Reset.png"))
                Case "Sessions.Group"
                    myImage = ImageConverter.convert(GetResourceBitmap("R_Save.png"))
                Case "Save"
                    myImage = ImageConverter.convert(GetResourceBitmap("R_Save.png"))
                Case "Participants.Group"
                    myImage = ImageConverter.convert(GetResourceBitmap("R_Manage.png"))
                Case "Manage"
                    myImage = ImageConverter.convert(GetResourceBitmap("R_Manage.png"))
                Case "LoadList"
                    myImage = ImageConverter.convert(GetResourceBitmap("R_LoadList.png"))
                Case "ParticipantMonitor"
                    myImage = ImageConverter.convert(GetResourceBitmap("R_ParticipantMonitor.png"))
                Case "RTR"
                    myImage = ImageConverter.convert(GetResourceBitmap("R_RTR.png"))
                Case "Reports"
                    myImage = ImageConverter.convert(GetResourceBitmap("R_Reports.png"))
                Case "Polling.Group"
                    ' The receiver images depend on HasHardware, so the image changes only when
                    ' the ribbon re-queries this control after that state changes.
                    If HasHardware = True Then
                        myImage = ImageConverter.convert(GetResourceBitmap("R_ReceiverConnected.png"))
                    Else
                        myImage = ImageConverter.convert(GetResourceBitmap("R_ReceiverDisconnected.png"))
                    End If
                Case "Receiver"
                    If HasHardware = True Then
                        myImage = ImageConverter.convert(GetResourceBitmap("R_ReceiverConnected.png"))
                    Else
                        myImage = ImageConverter.convert(GetResourceBitmap("R_ReceiverDisconnected.png"))
                    End If
                Case "ResponseWare"
                    ' A non-empty RWWSessionID is treated as connected and picks the connected
                    ' image.
                    If RWWSessionID <> "" Then
                        myImage = ImageConverter.convert(GetResourceBitmap("R_RWConnected.png"))
                    Else
                        myImage = ImageConverter.convert(GetResourceBitmap("R_RWDisconnected.png"))
                    End If
                Case "Preferences.Group"
                    myImage = ImageConverter.convert(GetResourceBitmap("R_Help.png"))
                Case "Help"
                    myImage = ImageConverter.convert(GetResourceBitmap("R_Help.png"))
                Case "Settings"
                    myImage = ImageConverter.convert(GetResourceBitmap("R_Settings.png"))
                Case "MessagingButton"
                    myImage = ImageConverter.convert(GetResourceBitmap("R_Messaging.png"))
            End Select

        Catch ex As Exception
        End Try
        Return myImage

    End Function
#End Region

#Region "Ribbon Callback Functions"

    ''' <summary>
    ''' Decides visibility for the few control IDs that need it and makes every other control
    ''' visible.
    ''' </summary>
    Public Function callbackGetVisible(ByVal control As IRibbonControl)

        Dim bVisible As Boolean

        Select Case control.Id

            Case "EditCurrentList"
                ' The list-editing button is hidden for the "auto" and "anonymous" list types.
                ' controlCreateNewList and OnParticipantChange invalidate it so this check runs
                ' again after a list change.
                If ControlModule.ParticpantListType = "auto" OrElse ControlModule.ParticpantListType = "anonymous" Then
                    bVisible = False
                Else
                    bVisible = True
                End If
            Case "SaveAndUploadButton"
                bVisible = ControlModule.AllowUploadGrade
            Case "DraleZa.Tab"
                ' The whole custom tab stays hidden until the pipe server has been found, so a
                ' failed startup shows no tab.
                bVisible = ControlModule.ServerFound
            Case Else
                bVisible = True
        End Select


        Return bVisible

    End Function

    ''' <summary>
    ''' Shared enabled check that several getEnabled functions fall back on. AuthorOnly disables
    ''' every control that uses it, and upload also needs grade upload enabled and live polling in
    ''' use.
    ''' </summary>
    Public Function callbackGetEnabled(ByVal control As IRibbonControl)

        If AuthorOnly = True Then
            Return False
        ElseIf control.Id = "SaveAndUploadButton" Then
            'Disbled in settings OR using simulated mode
            If EnableUploadGrade = False OrElse UsingSimulated = True Then
                Return False
            Else
                Return True
            End If
        Else
            Return True
        End If

    End Function

    Public Function callbackGetTooltip(ByVal control As IRibbonControl) As String

        ' Uses the same condition as callbackGetEnabled, so the tooltip explains why the upload
        ' button is disabled whenever it is.
        If control.Id = "SaveAndUploadButton" Then
            If EnableUploadGrade = False OrElse UsingSimulated = True Then
                Return My.Resources.Localization.SaveAndUploadDisabledText
            Else
                Return My.Resources.Localization.SaveAndUploadEnabledText
            End If
        Else
            Return String.Empty
        End If

    End Function

    ''' <summary>
    ''' Only the task pane toggle has a real state, and it follows the pane's actual visibility.
    ''' Every other ID reports pressed.
    ''' </summary>
    Public Function callbackGetPressed(ByVal control As IRibbonControl)

        Select Case control.Id
            Case "TaskPane"
                'This lets the taskpane checkbox in the ribbon sync with the close button on the taskpane
                If customTaskPane IsNot Nothing AndAlso customTaskPane.Visible = True Then
                    Return True
                Else
                    Return False
                End If
        End Select

        Return True

    End Function

    ''' <summary>
    ''' Shows or hides the task pane to match the toggle. When no pane exists yet, the click changes
    ''' nothing.
    ''' </summary>
    Public Sub controlTaskpane(ByVal control As IRibbonControl, ByVal isPressed As Boolean)


        If customTaskPane IsNot Nothing Then

            customTaskPane.Visible = isPressed

            'We need to invalidate the entire control, not just getPressed()
            Common.g_oTPRibbon.InvalidateControl(control.Id)

        End If

    End Sub


    ''' <summary>
    ''' "Save" menu item handler
    ''' </summary>
    ''' <param name="control"></param>
    ''' <remarks></remarks>
    Public Sub controlSave(ByVal control As IRibbonControl)

        ' Save, save-and-upload and save-as differ only in the two flags passed to SaveSession:
        ' (False, False), (False, True) and (True, False).
        ControlModule.SaveSession(False, False)

    End Sub


    Public Sub controlSaveAndUpload(ByVal control As IRibbonControl)

        ControlModule.SaveSession(False, True)

    End Sub

    ''' <summary>
    ''' "Save As" menu item handler
    ''' </summary>
    ''' <param name="control"></param>
    ''' <remarks></remarks>
    Public Sub controlSaveAs(ByVal control As IRibbonControl)

        ControlModule.SaveSession(True, False)

    End Sub

    ''' <summary>
    ''' "Reset Session" menu item handler
    ''' </summary>
    ''' <param name="control"></param>
    ''' <remarks></remarks>
    Public Sub controlResetSession(ByVal control As IRibbonControl)

        ControlModule.ResetSession()

    End Sub

    ''' <summary>
    ''' "Reset Slides" menu item handler
    ''' </summary>
    ''' <param name="control"></param>
    ''' <remarks></remarks>
    Public Sub controlResetSlides(ByVal control As IRibbonControl)

        ControlModule.ResetSlides()

    End Sub

    ''' <summary>
    ''' "Reports" menu item handler
    ''' </summary>
    ''' <param name="control"></param>
    ''' <remarks></remarks>
    Public Sub controlReports(ByVal control As IRibbonControl)

        PowerPointInterface.DisplayReports()

    End Sub

    ''' <summary>
    ''' "Continue..." menu item handler
    ''' </summary>
    ''' <param name="control"></param>
    ''' <remarks></remarks>
    Public Sub controlContinue(ByVal control As IRibbonControl)

        PowerPointInterface.ContinueSession()

    End Sub

    ''' <summary>
    ''' Each insert handler below first calls PPStartNewUndoEntry, except controlWordScramble and
    ''' controlTeamLeaderBoard, which call their Insert method directly.
    ''' </summary>
    Public Sub controlMultipleChoice(ByVal control As IRibbonControl)
        PowerPointConvienceMethods.PPStartNewUndoEntry()

        TPSlides.InsertMultipleChoice(1, "", Nothing, False)
    End Sub

    Public Sub controlShortAnswer(ByVal control As IRibbonControl)
        PowerPointConvienceMethods.PPStartNewUndoEntry()

        TPSlides.InsertShortAnswer(False)
    End Sub

    Public Sub controlWordCloud(ByVal control As IRibbonControl)
        PowerPointConvienceMethods.PPStartNewUndoEntry()

        TPSlides.InsertWordCloud(False)
    End Sub

    Public Sub controlHotSpot(ByVal control As IRibbonControl)
        PowerPointConvienceMethods.PPStartNewUndoEntry()

        TPSlides.InsertHotSpot(False, Nothing)
    End Sub

    Public Sub controlNumericResponse(ByVal control As IRibbonControl)
        PowerPointConvienceMethods.PPStartNewUndoEntry()

        TPSlides.InsertNumericResponse(False)
    End Sub

    Public Sub controlTrueFalse(ByVal control As IRibbonControl)
        PowerPointConvienceMethods.PPStartNewUndoEntry()

        TPSlides.InsertTrueFalse(False)
    End Sub

    Public Sub controlMatching(ByVal control As IRibbonControl)
        PowerPointConvienceMethods.PPStartNewUndoEntry()

        TPSlides.InsertMatching()
    End Sub

    Public Sub controlPriorityRanking(ByVal control As IRibbonControl)
        PowerPointConvienceMethods.PPStartNewUndoEntry()

        TPSlides.InsertPriorityRanking(False)
    End Sub

    Public Sub controlDemographicAssignment(ByVal control As IRibbonControl)

        PowerPointConvienceMethods.PPStartNewUndoEntry()

        ' The demographic and team handlers call the same method and differ only in the second
        ' argument, False here and True in controlTeamAssignment.
        TPSlides.InsertDemographicAssignment(1, False, False)
    End Sub

    Public Sub controlTeamAssignment(ByVal control As IRibbonControl)

        PowerPointConvienceMethods.PPStartNewUndoEntry()

        TPSlides.InsertDemographicAssignment(1, True, False)
    End Sub

    Public Sub controlEssay(ByVal control As IRibbonControl)

        PowerPointConvienceMethods.PPStartNewUndoEntry()

        TPSlides.InsertEssay(False)
    End Sub

    Public Sub controlAnalogy(ByVal control As IRibbonControl)
        PowerPointConvienceMethods.PPStartNewUndoEntry()

        TPSlides.InsertAnalogy(False)
    End Sub

    Public Sub controlLikert(ByVal control As IRibbonControl)
        PowerPointConvienceMethods.PPStartNewUndoEntry()

        TPSlides.InsertLikert(False)
    End Sub

    'controlWordScramble handles LCL.
    Public Sub controlWordScramble(ByVal control As IRibbonControl)

        TPSlides.InsertWordScramble(False)
    End Sub

    Public Sub controlPartLeaderBoard(ByVal control As IRibbonControl)
        PowerPointConvienceMethods.PPStartNewUndoEntry()

        TPSlides.InsertPartLeaderBoard(False)
    End Sub

    'controlTeamLeaderBoard handles LCL.
    Public Sub controlTeamLeaderBoard(ByVal control As IRibbonControl)
        TPSlides.InsertTeamLeaderBoard(False)
    End Sub

    Public Sub controlTeamMVPBoard(ByVal control As IRibbonControl)
        PowerPointConvienceMethods.PPStartNewUndoEntry()

        TPSlides.InsertTeamMVPBoard(False)
    End Sub

    Public Sub controlFastestResponders(ByVal control As IRibbonControl)
        PowerPointConvienceMethods.PPStartNewUndoEntry()

        TPSlides.InsertFastestResponders(False)
    End Sub

    Public Sub controlRacingBoard(ByVal control As IRibbonControl)
        PowerPointConvienceMethods.PPStartNewUndoEntry()

        TPSlides.InsertRacingBoard(False)
    End Sub

    Public Sub controlConvertToPicture(ByVal control As IRibbonControl)
        PowerPointConvienceMethods.PPStartNewUndoEntry()

        TPSlides.ConvertToPictureSlide()
    End Sub

    Public Sub controlM2M(ByVal control As IRibbonControl)
        PowerPointConvienceMethods.PPStartNewUndoEntry()

        TPSlides.InsertM2M(False)
    End Sub

    Public Sub controlStandards(ByVal control As IRibbonControl)

        PowerPointInterface.DisplayStandards()
    End Sub

    Public Sub controlWager(ByVal control As IRibbonControl)
        PowerPointConvienceMethods.PPStartNewUndoEntry()

        TPSlides.InsertWager(False)
    End Sub

    ' Polling Menu Item
    Public Sub controlResponseCounter(ByVal control As IRibbonControl)
        ' The slide-object handlers below pass a type enum to a TPSlideObjects insert routine and
        ' do not start an undo entry first.
        TPSlideObjects.InsertResponseCounters(TPResponseCounter.TpResponseCounterType.OVAL, Nothing)
    End Sub
    Public Sub controlMean(ByVal control As IRibbonControl)
        TPSlideObjects.InsertStats(TPStats.TpStatsType.Mean, Nothing)
    End Sub
    Public Sub controlMedian(ByVal control As IRibbonControl)
        TPSlideObjects.InsertStats(TPStats.TpStatsType.Median, Nothing)
    End Sub
    Public Sub controlVariance(ByVal control As IRibbonControl)
        TPSlideObjects.InsertStats(TPStats.TpStatsType.Variance, Nothing)
    End Sub
    Public Sub controlStandardDeviation(ByVal control As IRibbonControl)
        TPSlideObjects.InsertStats(TPStats.TpStatsType.STANDARD_DEVIATION, Nothing)
    End Sub
    Public Sub controlTable(ByVal control As IRibbonControl)
        TPSlideObjects.InsertGrid(TPPollingSlide.TpGridType.RESPONSE_TABLE, Nothing)
    End Sub
    Public Sub controlResponse(ByVal control As IRibbonControl)
        TPSlideObjects.InsertGrid(TPPollingSlide.TpGridType.RESPONSE_GRID, Nothing)
    End Sub
    Public Sub controlNonresponse(ByVal control As IRibbonControl)
        TPSlideObjects.InsertGrid(TPPollingSlide.TpGridType.NON_RESPONSE_GRID, Nothing)
    End Sub
    Public Sub controlBevel(ByVal control As IRibbonControl)
        TPSlideObjects.InsertPrompt(TPPrompts.TpPromptType.Bevel, Nothing)
    End Sub
    Public Sub controlExplosion(ByVal control As IRibbonControl)
        TPSlideObjects.InsertPrompt(TPPrompts.TpPromptType.Explosion, Nothing)
    End Sub
    Public Sub controlSpeech(ByVal control As IRibbonControl)
        TPSlideObjects.InsertPrompt(TPPrompts.TpPromptType.Speech, Nothing)
    End Sub
    Public Sub controlMarquis(ByVal control As IRibbonControl)
        TPSlideObjects.InsertPrompt(TPPrompts.TpPromptType.MARQUIS, Nothing)
    End Sub

    Public Sub controlSquare(ByVal control As IRibbonControl)
        TPSlideObjects.InsertCountdownTimer(TPCountdownTimer.TpCountdownType.Square, Nothing)
    End Sub
    Public Sub controlLetter(ByVal control As IRibbonControl)
        TPSlideObjects.InsertCountdownTimer(TPCountdownTimer.TpCountdownType.Letter, Nothing)
    End Sub
    Public Sub controlClock(ByVal control As IRibbonControl)
        TPSlideObjects.InsertCountdownTimer(TPCountdownTimer.TpCountdownType.Clock, Nothing)
    End Sub
    Public Sub controlGemstone(ByVal control As IRibbonControl)
        TPSlideObjects.InsertCountdownTimer(TPCountdownTimer.TpCountdownType.Gemstone, Nothing)
    End Sub
    Public Sub controlFlexible(ByVal control As IRibbonControl)
        TPSlideObjects.InsertCountdownTimer(TPCountdownTimer.TpCountdownType.Flexible, Nothing)
    End Sub

    Public Sub controlVertical(ByVal control As IRibbonControl)
        ' The chart handlers differ only in the ITPChart.TpChartType value they pass, and
        ' InsertChart takes no second argument, unlike the other object inserts.
        TPSlideObjects.InsertChart(ITPChart.TpChartType.VERTICAL)
    End Sub
    Public Sub controlHorizontal(ByVal control As IRibbonControl)
        TPSlideObjects.InsertChart(ITPChart.TpChartType.HORIZONTAL)
    End Sub
    Public Sub controlPie(ByVal control As IRibbonControl)
        TPSlideObjects.InsertChart(ITPChart.TpChartType.PIE)
    End Sub
    Public Sub controlDistributedPie(ByVal control As IRibbonControl)
        TPSlideObjects.InsertChart(ITPChart.TpChartType.DISTRIBUTEDPIE)
    End Sub
    Public Sub controlOffset(ByVal control As IRibbonControl)
        TPSlideObjects.InsertChart(ITPChart.TpChartType.OFFSET)
    End Sub
    Public Sub controlDoughnut(ByVal control As IRibbonControl)
        TPSlideObjects.InsertChart(ITPChart.TpChartType.DOUGHNUT)
    End Sub
    Public Sub controlResponsesOnly(ByVal control As IRibbonControl)
        TPSlideObjects.InsertChart(ITPChart.TpChartType.RESPONSESONLY)
    End Sub

    Public Sub controlThreeDColumnChart(ByVal control As IRibbonControl)
        TPSlideObjects.InsertChart(ITPChart.TpChartType.THREE_D_COLUMN)
    End Sub
    Public Sub controlTwoDColumnChart(ByVal control As IRibbonControl)
        TPSlideObjects.InsertChart(ITPChart.TpChartType.TWO_D_COLUMN)
    End Sub
    Public Sub controlThreeDPieChart(ByVal control As IRibbonControl)
        TPSlideObjects.InsertChart(ITPChart.TpChartType.THREE_D_PIE)
    End Sub
    Public Sub controlTwoDPieChart(ByVal control As IRibbonControl)
        TPSlideObjects.InsertChart(ITPChart.TpChartType.TWO_D_PIE)
    End Sub
    Public Sub controlThreeDDoughnutChart(ByVal control As IRibbonControl)
        TPSlideObjects.InsertChart(ITPChart.TpChartType.THREE_D_DOUGHNUT)
    End Sub
    Public Sub controlTwoDDoughnutChart(ByVal control As IRibbonControl)
        TPSlideObjects.InsertChart(ITPChart.TpChartType.TWO_D_DOUGHNUT)
    End Sub
    Public Sub controlTwoDBarChart(ByVal control As IRibbonControl)
        TPSlideObjects.InsertChart(ITPChart.TpChartType.TWO_D_BAR)
    End Sub

    Public Sub controlRectangle(ByVal control As IRibbonControl)
        TPSlideObjects.InsertCorrectAnswerIndicator(TPCorrectAnswerIndicator.TpCorrectAnswerIndicatorType.Rectangle, Nothing)
    End Sub
    Public Sub controlCheckmark(ByVal control As IRibbonControl)
        TPSlideObjects.InsertCorrectAnswerIndicator(TPCorrectAnswerIndicator.TpCorrectAnswerIndicatorType.Checkmark, Nothing)
    End Sub
    Public Sub controlSmiley(ByVal control As IRibbonControl)
        TPSlideObjects.InsertCorrectAnswerIndicator(TPCorrectAnswerIndicator.TpCorrectAnswerIndicatorType.Smiley, Nothing)
    End Sub
    Public Sub controlStar(ByVal control As IRibbonControl)
        TPSlideObjects.InsertCorrectAnswerIndicator(TPCorrectAnswerIndicator.TpCorrectAnswerIndicatorType.Star, Nothing)
    End Sub
    Public Sub controlArrow(ByVal control As IRibbonControl)
        TPSlideObjects.InsertCorrectAnswerIndicator(TPCorrectAnswerIndicator.TpCorrectAnswerIndicatorType.Arrow, Nothing)
    End Sub
    Public Sub controlBlinkingRectangle(ByVal control As IRibbonControl)
        TPSlideObjects.InsertCorrectAnswerIndicator(TPCorrectAnswerIndicator.TpCorrectAnswerIndicatorType.BLINKING_RECTANGLE, Nothing)
    End Sub
    Public Sub controlCustom(ByVal control As IRibbonControl)
        TPSlideObjects.InsertCorrectAnswerIndicator(TPCorrectAnswerIndicator.TpCorrectAnswerIndicatorType.Custom, Nothing)
    End Sub

    Public Sub controlConditionalBranching(ByVal control As IRibbonControl)
        PowerPointInterface.DisplayConditionalBranching()
    End Sub

    Public Sub controlDemoCompare(ByVal control As IRibbonControl)
        PowerPointInterface.DisplayDemoComparison()
    End Sub

    Public Sub controlInsertResultSlide(ByVal control As IRibbonControl)
        PowerPointInterface.DisplayInsertResultSlide()
    End Sub

    Public Sub controlComparativeLinks(ByVal control As IRibbonControl)
        PowerPointInterface.DisplayComparativeLinks()
    End Sub

    Public Sub controlRankingWizard(ByVal control As IRibbonControl)
        PowerPointInterface.DisplayRankingWizard()
    End Sub

    Public Sub controlImport(control As IRibbonControl)
        ' Import is handed straight to frmImport.BrowseForQuestionList, with no undo entry and no
        ' ribbon invalidation.
        frmImport.BrowseForQuestionList()
    End Sub

    Public Sub controlParticipantList(ByVal control As IRibbonControl)
    End Sub

#Region "Polling Source callback"
    ''' <summary>
    ''' The polling-source dropdown always has exactly two items, with index 0 for live and 1 for
    ''' simulated. Clearing bInvalidSource tells the refresh timer that the ribbon has filled this
    ''' list.
    ''' </summary>
    Public Function GetPollingSourceItemCount(ByVal control As IRibbonControl) As Integer
        bInvalidSource = False
        Return 2
    End Function

    Public Function GetPollingSourceItemLabel(ByVal control As IRibbonControl, ByRef index As Integer) As String

        If index = 0 Then
            Return My.Resources.Localization.LivePollingText
        Else
            Return My.Resources.Localization.SimulatedPollingText
        End If

    End Function

    Public Function GetPollingSourceItemID(ByVal control As IRibbonControl, ByRef index As Integer) As String
        ' The items have no IDs, so OnPollingSourceChange works from selectedIndex and never from
        ' selectedId.
        Return Nothing
    End Function

    Public Function GetPollingSourceSelectedItemIndex(ByVal control As IRibbonControl) As Integer
        'Which index of the list to show as the current selection
        If UsingSimulated Then
            Return 1
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Switches between live and simulated polling. When the session already holds data and the
    ''' mode really changes, the user must confirm a reset first. Cancelling invalidates the
    ''' dropdown so it goes back to the current mode.
    ''' </summary>
    Public Sub OnPollingSourceChange(ByVal control As IRibbonControl, selectedId As String, selectedIndex As Integer)

        If HasData = True Then
            ' Going from simulated to live resets after confirmation without checking the result.
            ' Going from live to simulated, below, gives up if ResetSession returns False.
            If UsingSimulated = True AndAlso selectedIndex = 0 Then
                If CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.LivePollingResetWarning, MsgBoxStyle.OkCancel, "", Nothing, My.Resources.Localization.ResetText) = System.Windows.Forms.DialogResult.OK Then
                    ResetSession()
                Else
                    Common.g_oTPRibbon.InvalidateControl("PollingSource")
                    Exit Sub
                End If
            ElseIf UsingSimulated = False AndAlso selectedIndex = 1 Then
                If CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.SimulatedPollingResetWarning, MsgBoxStyle.OkCancel, "", Nothing, My.Resources.Localization.ResetText) = System.Windows.Forms.DialogResult.OK Then
                    If ResetSession() = False Then
                        Common.g_oTPRibbon.InvalidateControl("PollingSource")
                        Exit Sub
                    End If
                Else
                    Common.g_oTPRibbon.InvalidateControl("PollingSource")
                    Exit Sub
                End If
            End If
        End If

        ' The server is only told the new mode, with no reply awaited. UsingSimulated, which the
        ' ribbon callbacks read, is not changed by this method.
        If selectedIndex = 0 Then
            g_oPipeClient.SendMessage(g_oPipeClient.CreateMessage(Messages.ClientMessages.UseLivePolling))
        Else
            g_oPipeClient.SendMessage(g_oPipeClient.CreateMessage(Messages.ClientMessages.UseSimulatedPolling))
        End If

        'Update the save and upload button enable state
        Common.g_oTPRibbon.InvalidateControl("SaveAndUploadButton")

    End Sub
#End Region

    Public Sub controlLoadList(ByVal control As IRibbonControl)

        PowerPointInterface.DisplayLoadList()

    End Sub

    Public Sub controlCreateNewList(ByVal control As IRibbonControl)

        ControlModule.CreateNewParticipantList()
        ' A new list may have a different list type, so the button whose visibility depends on
        ' that type is invalidated.
        Common.g_oTPRibbon.InvalidateControl("EditCurrentList")
    End Sub

    Public Sub controlEditCurrentList(ByVal control As IRibbonControl)

        PowerPointInterface.DisplayEditList()
    End Sub

    Public Sub controlRTR(ByVal control As IRibbonControl)

        Dim RTRMessage As TTMessage

        RTRMessage = g_oPipeClient.CreateMessage(Messages.ClientMessages.DisplayRTR)

        ' The returned value from ShowPhoenixForm is not used here, unlike in OnParticipantChange.
        frmTPActivity.ShowPhoenixForm(RTRMessage, True)

        Return

    End Sub

#Region "Control Enabled Functions"

    ''' <summary>
    ''' RTR is enabled only when polling is closed, the list is neither "auto" nor "anonymous", and
    ''' live polling is in use. After those checks it falls back to callbackGetEnabled, so
    ''' AuthorOnly still applies.
    ''' </summary>
    Public Function getEnabledRTR(ByVal control As IRibbonControl) As Boolean

        If IsPollingClosed = False Then
            'Disallow until questions are finished
            Return False
        ElseIf ControlModule.ParticpantListType = "auto" OrElse ControlModule.ParticpantListType = "anonymous" Then
            Return False
        ElseIf UsingSimulated = True Then
            Return False
        Else
            Return callbackGetEnabled(control)
        End If

    End Function

    Public Function getEnabledReset(ByVal control As IRibbonControl) As Boolean
        ' Reset and Settings depend only on IsPollingClosed and skip callbackGetEnabled, so they
        ' stay enabled even when AuthorOnly is set.
        Return IsPollingClosed
    End Function

    Public Function getEnabledParticipantList(ByVal control As IRibbonControl) As Boolean
        ' These getters combine closed polling with the shared check. Because of that, all of them
        ' are disabled while polling is open and when AuthorOnly is set.
        Return IsPollingClosed AndAlso callbackGetEnabled(control)
    End Function

    Public Function getEnabledPollingSource(ByVal control As IRibbonControl) As Boolean
        Return IsPollingClosed AndAlso callbackGetEnabled(control)
    End Function

    Public Function getEnabledLoadList(ByVal control As IRibbonControl) As Boolean
        Return IsPollingClosed AndAlso callbackGetEnabled(control)
    End Function

    Public Function getEnabledManage(ByVal control As IRibbonControl) As Boolean
        Return IsPollingClosed AndAlso callbackGetEnabled(control)
    End Function

    Public Function getEnabledReceiver(ByVal control As IRibbonControl) As Boolean
        Return IsPollingClosed AndAlso callbackGetEnabled(control)
    End Function

    ''' <summary>
    ''' Enables a control unless everything it would act on is marked read-only by the slide tag
    ''' "IsReadOnly" set to "TRUE", compared case-insensitively.
    ''' </summary>
    Public Function getEnabledReadOnly(ByVal control As IRibbonControl) As Boolean


        'Tab DraleZa - in group Show

        Dim ppWin As DocumentWindow = Nothing

        Try
            ppWin = PPApp.ActiveWindow
        Catch ex As Exception
            'Probably just stop the program from crashing if the presentation is currently closing.
        End Try

        ' With slides selected, the control is enabled if any selected slide is not tagged
        ' read-only. For example, two selected slides tagged "True" and "true" both become "TRUE",
        ' the loop finishes, and the function returns False.
        If ppWin IsNot Nothing AndAlso ppWin.Selection.Type = PpSelectionType.ppSelectionSlides AndAlso ppWin.Selection.SlideRange.Count > 0 Then

            'Return true if one of the items might not be read only

            For j As Integer = 1 To PPApp.ActiveWindow.Selection.SlideRange.Count
                If PPApp.ActiveWindow.Selection.SlideRange.Item(j).Tags.Item("IsReadOnly").ToUpper() <> "TRUE" Then
                    Return True
                End If
            Next
        Else
            ' Without a slide selection, the slide currently being edited decides. When there is
            ' none, the control is enabled.
            If TPSlides.g_oCurrentEditTPSlide Is Nothing Then
                Return True
            End If
            If TPSlides.g_oCurrentEditTPSlide.PowerPointSlide.Tags.Item("IsReadOnly").ToUpper() = "TRUE" Then
                Return False
            Else
                Return True
            End If
        End If

        Return False

    End Function

    Public Function getEnabledContinue(ByVal control As IRibbonControl) As Boolean
        Return IsPollingClosed AndAlso callbackGetEnabled(control)
    End Function

    Public Function getEnabledSettings(ByVal control As IRibbonControl) As Boolean
        Return IsPollingClosed
    End Function

#End Region

    Public Sub controlParticipantMonitor(ByVal control As IRibbonControl)
        Dim message As TTMessage
        message = g_oPipeClient.CreateMessage(Messages.ClientMessages.SetupForParticipantMonitor)
        ' Sends the request to the server and does not wait for a reply.
        g_oPipeClient.SendMessage(message)
    End Sub

#Region "Participant List Callback"
    Public Function GetParticipantItemCount(ByVal control As IRibbonControl) As Integer
        bInvalidPList = False
        ' Clearing bInvalidPList tells the refresh timer that the ribbon has queried the
        ' participant dropdown. The count is the number of list labels, and the label and ID
        ' getters index into that same collection.
        Return GetParticipantLists.Count
    End Function

    Public Function GetParticipantItemLabel(ByVal control As IRibbonControl, ByRef index As Integer) As String
        ' The label and ID for a given index come from two separate collections, so those
        ' collections must stay the same length and in the same order.
        Return GetParticipantLists(index)
    End Function

    Public Function GetParticipantItemID(ByVal control As IRibbonControl, ByRef index As Integer) As String
        Return GetParticipantListIds(index)
    End Function

    Public Function GetParticipantSelectedItemIndex(ByVal control As IRibbonControl) As Integer
        ' The current selection is the position of ParticpantListType among the list IDs, so the
        ' list type string doubles as the selected list's ID.
        Return GetParticipantListIds.IndexOf(ParticpantListType)
    End Function

    ''' <summary>
    ''' Changes the participant list through the server. When data exists and the change moves into
    ''' or out of anonymous mode, the user must confirm a session reset first. Cancelling, or a
    ''' failed reset, invalidates the dropdown so it goes back to the current list.
    ''' </summary>
    Public Sub OnParticipantChange(ByVal control As IRibbonControl, selectedId As String, selectedIndex As Integer)

        If HasData = True Then


            ' LCase makes both comparisons case-insensitive. Switching between two non-anonymous
            ' lists never asks for a reset.
            If LCase(ParticpantListType) = "anonymous" AndAlso LCase(selectedId) <> "anonymous" Then

                If CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.AnonymousPollingResetWarning, MsgBoxStyle.OkCancel, "", Nothing, My.Resources.Localization.ResetText) = System.Windows.Forms.DialogResult.Cancel Then
                    Common.g_oTPRibbon.InvalidateControl("ParticipantList")
                    Exit Sub
                Else
                    If ResetSession() = False Then
                        Common.g_oTPRibbon.InvalidateControl("ParticipantList")
                        Exit Sub
                    End If
                End If

            ElseIf LCase(selectedId) = "anonymous" AndAlso LCase(ParticpantListType) <> "anonymous" Then


                ' This warning passes "OK" as its button text, while the opposite direction uses
                ' the localized ResetText.
                If CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.NonAnonymousPollingResetWarning, MsgBoxStyle.OkCancel, "", Nothing, "OK") = System.Windows.Forms.DialogResult.Cancel Then
                    Common.g_oTPRibbon.InvalidateControl("ParticipantList")
                    Exit Sub
                Else
                    If ResetSession() = False Then
                        Common.g_oTPRibbon.InvalidateControl("ParticipantList")
                        Exit Sub
                    End If
                End If
            End If

        End If

        Dim MyMessage As TTMessage

        MyMessage = g_oPipeClient.CreateMessage(Messages.ClientMessages.ShowChangePList)
        ' The selected list ID goes to the server in the "id" field. The result of the shown form
        ' is passed to UpdateCourses.
        MyMessage.Value("id") = selectedId
        UpdateCourses(frmTPActivity.ShowPhoenixForm(MyMessage, True))

        ' The new list type may change whether EditCurrentList is visible, so that button is
        ' invalidated.
        Common.g_oTPRibbon.InvalidateControl("EditCurrentList")

    End Sub

#End Region


    'controlReceiver handles LCL.
    Public Sub controlReceiver(ByVal control As IRibbonControl)
        PowerPointInterface.DisplayReceivers()
    End Sub

    'controlResponseWare handles LCL.
    Public Sub controlResponseWare(ByVal control As IRibbonControl)
        PowerPointInterface.DisplayResponseWare()
    End Sub

    'controlSettings handles LCL.
    Public Sub controlSettings(ByVal control As IRibbonControl)
        PowerPointInterface.DisplaySettings()
    End Sub

    Public Sub controlUserGuide(control As IRibbonControl)
        PowerPointInterface.DisplayHelp()
    End Sub

    Public Sub controlOnlineTutorials(control As IRibbonControl)
        PowerPointInterface.DisplayOnlineTutorials()
    End Sub

    Public Sub controlPowerPointContextHelp(control As IRibbonControl)
        PowerPointInterface.DisplayPowerPointContextHelp()
    End Sub

    Public Sub controlAbout(ByVal control As IRibbonControl)
        PowerPointInterface.DisplayAbout()
    End Sub

    Public Sub controlFeedback(control As IRibbonControl)

        Try
            ' Process.Start opens the address through the shell, which normally launches the
            ' default browser.
            System.Diagnostics.Process.Start("https://feedback.example/ideas")
        Catch
            'Ignore if the browser doesn't launch
        End Try
    End Sub

    Public Sub controlLog(ByVal control As IRibbonControl)

        ' Opens the log folder through TTLog and sends nothing over the pipe.
        TTLog.OpenLogFolder()

    End Sub

    Sub controlMessaging(ByVal control As IRibbonControl)
        ' Launch the DraleZa Activity Center window.

        Dim ActivityCenterMessage As TTMessage

        ' Sent without waiting for a reply, so the window opens on the server side without any
        ' feedback here.
        ActivityCenterMessage = g_oPipeClient.CreateMessage(Messages.ClientMessages.DisplayActivityCenter)
        g_oPipeClient.SendMessage(ActivityCenterMessage)

    End Sub

#End Region


    ''' <summary>
    ''' Runs once a second after a successful startup. Once both dropdown count callbacks have run,
    ''' the timer stops itself, so it does no work for the rest of the session.
    ''' </summary>
    Private Sub tmrInvalidateDropdowns_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrInvalidateDropdowns.Tick

        TTLog.LogMessage(TTLog.LogEventType.ActionEvent, Nothing, Nothing)

        If bInvalidPList = False AndAlso bInvalidSource = False Then
            Me.tmrInvalidateDropdowns.Stop()
            Exit Sub
        End If

        ' The POWERPOINT2003 version check and the null check come first. A ribbon invalidation is
        ' only attempted once OnLoad has stored the ribbon object.
        If ControlModule.PowerPointVersion > POWERPOINT2003 AndAlso Common.g_oTPRibbon IsNot Nothing Then

            Try
                ' Each invalidation has its own Try, so a failure on the participant list still
                ' lets the polling source be invalidated, and the next tick tries again.
                Common.g_oTPRibbon.InvalidateControl("ParticipantList")
            Catch ex As Exception

            End Try

            Try
                Common.g_oTPRibbon.InvalidateControl("PollingSource")
            Catch ex As Exception

            End Try

        End If

    End Sub


    ''' <summary>
    ''' Subclassing AxHost gives access to its protected shared GetIPictureDispFromPicture. That
    ''' call turns an Image into the IPictureDisp that ribbon image callbacks have to return.
    ''' </summary>
    Friend Class ImageConverter
        Inherits System.Windows.Forms.AxHost

        Sub New()
            ' AxHost has no parameterless constructor, so a class ID must be passed. Nothing is
            ' passed because convert is shared and needs no instance.
            MyBase.New(Nothing)
        End Sub


        Public Shared Function convert(ByVal image As System.Drawing.Image) As stdole.IPictureDisp
            ' A Nothing image, from a missing resource, goes into the conversion as is.
            ' callbackGetImage catches any exception and returns Nothing.
            Return CType(System.Windows.Forms.AxHost.GetIPictureDispFromPicture(image), stdole.IPictureDisp)
        End Function
    End Class


End Class
