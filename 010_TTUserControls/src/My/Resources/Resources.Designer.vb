Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Class Localization
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Friend Sub New()
            MyBase.New
        End Sub
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("TTUserControls.Localization", GetType(Localization).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to X is absent.
        '''</summary>
        Friend Shared ReadOnly Property AbsentX() As String
            Get
                Return ResourceManager.GetString("AbsentX", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Participant enters responses after polling has closed..
        '''</summary>
        Friend Shared ReadOnly Property AfterPolling() As String
            Get
                Return ResourceManager.GetString("AfterPolling", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Attendance.
        '''</summary>
        Friend Shared ReadOnly Property Attendance() As String
            Get
                Return ResourceManager.GetString("Attendance", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Attendance HTML File|*.htm|Attendance Text File|*.txt.
        '''</summary>
        Friend Shared ReadOnly Property AttendanceHTML() As String
            Get
                Return ResourceManager.GetString("AttendanceHTML", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to AutoList.
        '''</summary>
        Friend Shared ReadOnly Property AutoList() As String
            Get
                Return ResourceManager.GetString("AutoList", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Convert.
        '''</summary>
        Friend Shared ReadOnly Property Convert() As String
            Get
                Return ResourceManager.GetString("Convert", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Convert To Demographic.
        '''</summary>
        Friend Shared ReadOnly Property ConvertToDemographic() As String
            Get
                Return ResourceManager.GetString("ConvertToDemographic", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Are you sure you want to convert the current question to a Demographic question? There is no “undoing” this conversion..
        '''</summary>
        Friend Shared ReadOnly Property ConvertToDemoPrompt() As String
            Get
                Return ResourceManager.GetString("ConvertToDemoPrompt", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to After conversion, you cannot undo this action, and the Question, Answers, and Retained Responses might be lost.&lt;br&gt;&lt;br&gt;Are you sure you want to convert the current multiple choice question to an open-&lt;wbr /&gt;end question?.
        '''</summary>
        Friend Shared ReadOnly Property ConvertToDemoWarning() As String
            Get
                Return ResourceManager.GetString("ConvertToDemoWarning", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Check mark to indicate the correct answer.
        '''</summary>
        Friend Shared ReadOnly Property CorrectAnswerIndicator() As String
            Get
                Return ResourceManager.GetString("CorrectAnswerIndicator", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Device ID column count.
        '''</summary>
        Friend Shared ReadOnly Property DeviceIdColumnCount() As String
            Get
                Return ResourceManager.GetString("DeviceIdColumnCount", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Participant enters responses during polling..
        '''</summary>
        Friend Shared ReadOnly Property DuringPolling() As String
            Get
                Return ResourceManager.GetString("DuringPolling", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Device ID.
        '''</summary>
        Friend Shared ReadOnly Property FieldDevID() As String
            Get
                Return ResourceManager.GetString("FieldDevID", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to FirstName.
        '''</summary>
        Friend Shared ReadOnly Property FieldFName() As String
            Get
                Return ResourceManager.GetString("FieldFName", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to LastName.
        '''</summary>
        Friend Shared ReadOnly Property FieldLName() As String
            Get
                Return ResourceManager.GetString("FieldLName", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to User.
        '''</summary>
        Friend Shared ReadOnly Property FieldName() As String
            Get
                Return ResourceManager.GetString("FieldName", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to User Data.
        '''</summary>
        Friend Shared ReadOnly Property FieldUserData() As String
            Get
                Return ResourceManager.GetString("FieldUserData", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to 5 participants.
        '''</summary>
        Friend Shared ReadOnly Property FiveParticipants() As String
            Get
                Return ResourceManager.GetString("FiveParticipants", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to IR Only.
        '''</summary>
        Friend Shared ReadOnly Property IROnly() As String
            Get
                Return ResourceManager.GetString("IROnly", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Before registration.
        '''</summary>
        Friend Shared ReadOnly Property LoadBeforeRegister() As String
            Get
                Return ResourceManager.GetString("LoadBeforeRegister", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Messaging.
        '''</summary>
        Friend Shared ReadOnly Property Messaging() As String
            Get
                Return ResourceManager.GetString("Messaging", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Mobile.
        '''</summary>
        Friend Shared ReadOnly Property Mobile() As String
            Get
                Return ResourceManager.GetString("Mobile", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Narrative.
        '''</summary>
        Friend Shared ReadOnly Property Narrative() As String
            Get
                Return ResourceManager.GetString("Narrative", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No response source.
        '''</summary>
        Friend Shared ReadOnly Property NoResponseSource() As String
            Get
                Return ResourceManager.GetString("NoResponseSource", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No response sources.
        '''</summary>
        Friend Shared ReadOnly Property NoResponseSources() As String
            Get
                Return ResourceManager.GetString("NoResponseSources", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Anonymous.
        '''</summary>
        Friend Shared ReadOnly Property plwiz_Anon() As String
            Get
                Return ResourceManager.GetString("plwiz_Anon", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Polling Test.
        '''</summary>
        Friend Shared ReadOnly Property PollingTestTitle() As String
            Get
                Return ResourceManager.GetString("PollingTestTitle", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to X is present.
        '''</summary>
        Friend Shared ReadOnly Property PresentX() As String
            Get
                Return ResourceManager.GetString("PresentX", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Registration is closed.
        '''</summary>
        Friend Shared ReadOnly Property RegistrationClosed() As String
            Get
                Return ResourceManager.GetString("RegistrationClosed", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Click a label below to either register or un-register someone.  Changes will take place automatically.  You can also use the commands under the Tablet PC menu or the speech commands to un-register a user..
        '''</summary>
        Friend Shared ReadOnly Property RegistrationOpen() As String
            Get
                Return ResourceManager.GetString("RegistrationOpen", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Student Registration.
        '''</summary>
        Friend Shared ReadOnly Property RegToolHeader() As String
            Get
                Return ResourceManager.GetString("RegToolHeader", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Response devices.
        '''</summary>
        Friend Shared ReadOnly Property ResponseDevices() As String
            Get
                Return ResourceManager.GetString("ResponseDevices", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Participant responding.
        '''</summary>
        Friend Shared ReadOnly Property ResponseGridNonResponse() As String
            Get
                Return ResourceManager.GetString("ResponseGridNonResponse", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Participant has responded.
        '''</summary>
        Friend Shared ReadOnly Property ResponseGridResponse() As String
            Get
                Return ResourceManager.GetString("ResponseGridResponse", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Response table.
        '''</summary>
        Friend Shared ReadOnly Property ResponseGridTable() As String
            Get
                Return ResourceManager.GetString("ResponseGridTable", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Show Correct Answer.
        '''</summary>
        Friend Shared ReadOnly Property ShowCorrectAnswer() As String
            Get
                Return ResourceManager.GetString("ShowCorrectAnswer", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Show Correct Keyword.
        '''</summary>
        Friend Shared ReadOnly Property ShowCorrectKeyword() As String
            Get
                Return ResourceManager.GetString("ShowCorrectKeyword", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to 10 participants.
        '''</summary>
        Friend Shared ReadOnly Property TenParticipants() As String
            Get
                Return ResourceManager.GetString("TenParticipants", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Backward.
        '''</summary>
        Friend Shared ReadOnly Property TT_RegBack() As String
            Get
                Return ResourceManager.GetString("TT_RegBack", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Forward.
        '''</summary>
        Friend Shared ReadOnly Property TT_RegForward() As String
            Get
                Return ResourceManager.GetString("TT_RegForward", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Username.
        '''</summary>
        Friend Shared ReadOnly Property Username() As String
            Get
                Return ResourceManager.GetString("Username", resourceCulture)
            End Get
        End Property
    End Class
End Namespace

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("TTUserControls.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Backward1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Backward1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property CollapsedArrow() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CollapsedArrow", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property correct() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("correct", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Correct.
        '''</summary>
        Friend ReadOnly Property CorrectText() As String
            Get
                Return ResourceManager.GetString("CorrectText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to -1.
        '''</summary>
        Friend ReadOnly Property DefaultAnswerText() As String
            Get
                Return ResourceManager.GetString("DefaultAnswerText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property ExpandedArrow() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ExpandedArrow", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Forward1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Forward1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property incorrect() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("incorrect", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Incorrect.
        '''</summary>
        Friend ReadOnly Property IncorrectText() As String
            Get
                Return ResourceManager.GetString("IncorrectText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No Value.
        '''</summary>
        Friend ReadOnly Property NoValueText() As String
            Get
                Return ResourceManager.GetString("NoValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property pause() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("pause", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property poll4() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("poll4", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
