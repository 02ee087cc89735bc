' The add-in's shared state and helpers: the host application, ribbon and add-in instance, shape lookup, culture and text.
Imports System.Globalization
Imports System.Threading
Imports Microsoft.Office.Core
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

Public Module Common

    Public g_oTPRibbon As IRibbonUI
    Public g_oAddInInstance As COMAddIn
    Public PowerPointCulture As CultureInfo
    Public m_bRightToLeft As Boolean
    ''' <summary>The culture numbers from the main program are written in.</summary>
    Public ReadOnly DefaultCulture As CultureInfo = CultureInfo.InvariantCulture
    Friend Const VOWELS As String = "AEIOU"
    Friend Const CONSONANTS As String = "BCDFGHJKLMNPQRSTVWXYZ"
    Private _savedCulture As CultureInfo

    ''' <summary>The host application; ControlModule handles its events.</summary>
    Public Property PPApp As PowerPoint.Application
        Get
            Return ControlModule.PPAppEvents
        End Get
        Set(value As PowerPoint.Application)
            ControlModule.PPAppEvents = value
        End Set
    End Property

    ''' <summary>The settings pane of the active document window (made on first use).</summary>
    Public ReadOnly Property questionSettingsPane As PPTAddinTaskPane
        Get
            If PPApp Is Nothing OrElse PPApp.ActiveWindow Is Nothing Then Return questionSettingsPanes.Values.FirstOrDefault()
            Dim ctp = ControlModule.customTaskPane
            Return If(ctp Is Nothing, Nothing, TryCast(ctp.ContentControl, PPTAddinTaskPane))
        End Get
    End Property

    Public Sub Initialize()
        TTLog.Initialize()
        PowerPointCulture = CultureInfo.CurrentUICulture
        m_bRightToLeft = PowerPointCulture.TextInfo.IsRightToLeft
    End Sub

    ''' <summary>The shape of that name on the slide, or Nothing.</summary>
    Public Function GetShape(ByVal oSlide As PowerPoint.Slide, ByVal sName As String) As PowerPoint.Shape
        If oSlide Is Nothing Then Return Nothing
        For Each oShape As PowerPoint.Shape In oSlide.Shapes
            If oShape.Name = sName Then Return oShape
        Next
        Return Nothing
    End Function

    ''' <summary>The item of that name inside a group shape, or Nothing.</summary>
    Public Function GetGroupShape(ByVal oGroup As PowerPoint.Shape, ByVal sName As String) As PowerPoint.Shape
        If oGroup Is Nothing OrElse oGroup.Type <> MsoShapeType.msoGroup Then Return Nothing
        For i As Integer = 1 To oGroup.GroupItems.Count
            If oGroup.GroupItems.Item(i).Name = sName Then Return oGroup.GroupItems.Item(i)
        Next
        Return Nothing
    End Function

    ''' <summary>Lets go of the host's COM objects; plain objects need no release.</summary>
    Public Sub ReleaseCOMObjects(ByVal o As Object)
        If o IsNot Nothing AndAlso Runtime.InteropServices.Marshal.IsComObject(o) Then Runtime.InteropServices.Marshal.ReleaseComObject(o)
    End Sub

    ''' <summary>Redraws a slide of the running show (after a picture on it changed), waiting the given seconds first.</summary>
    Public Sub ShowSlide(ByVal iIndex As Integer, ByVal fSeconds As Single)
        If PPApp.SlideShowWindows.Count = 0 Then Return
        Dim oClock = Stopwatch.StartNew()
        While oClock.Elapsed.TotalSeconds < fSeconds
            System.Windows.Forms.Application.DoEvents()
            Thread.Sleep(10)
        End While
        Dim oView = PPApp.SlideShowWindows(1).View
        If oView.Slide IsNot Nothing AndAlso oView.Slide.SlideIndex = iIndex Then
            Dim iClick As Integer = oView.GetClickIndex()
            oView.GotoSlide(iIndex, MsoTriState.msoFalse)
            oView.GotoClick(iClick)
        End If
    End Sub

    ''' <summary>A localized text with {0}, {1}... filled in.</summary>
    Public Function DisplayString(ByVal sFormat As String, ByVal ParamArray oParams() As Object) As String
        Return String.Format(If(sFormat, ""), oParams)
    End Function

    Public Function MyFormatNumber(ByVal dValue As Double, ByVal iDigits As Integer) As Double
        Return Math.Round(dValue, iDigits)
    End Function

    ''' <summary>Switches the thread to the culture (en-US when Nothing) so numbers read and written to the host parse alike;
    ''' True when it changed, and RestoreCulture then puts the old one back.</summary>
    Public Function SetCulture(ByVal oCulture As CultureInfo) As Boolean
        If oCulture Is Nothing Then oCulture = New CultureInfo("en-US")
        If Thread.CurrentThread.CurrentCulture.Name = oCulture.Name Then Return False
        If _savedCulture Is Nothing Then _savedCulture = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = oCulture
        Return True
    End Function

    Public Sub RestoreCulture()
        If _savedCulture Is Nothing Then Return
        Thread.CurrentThread.CurrentCulture = _savedCulture
        _savedCulture = Nothing
    End Sub

    ''' <summary>The ten bullet labels of a bullet style, each with its period ("A.", "ii.", "1.").</summary>
    Public Function GetBullets(ByVal eStyle As Lorvonia.TTSessionLibrary.TTBulletStyle) As String()
        Dim oQuestion As New Lorvonia.TTSessionLibrary.MultiChoiceQuestion(Nothing) With {.BulletStyle = eStyle}
        Return Enumerable.Range(0, 10).Select(Function(i) oQuestion.GetBullet(i) & ".").ToArray
    End Function

    ''' <summary>Scales a form by the screen's scale factor.</summary>
    Public Sub AdjustForm(ByVal oForm As System.Windows.Forms.Control, ByVal oFactor As SizeF)
        If oFactor.Width <> 1.0F OrElse oFactor.Height <> 1.0F Then oForm.Scale(oFactor)
    End Sub

End Module
